' A dialog for editing one timetable event's time, description and ordered command list. Load
' fills the controls from the event and copies its command list, so adding, removing, editing and
' reordering only change the copy. Clicking OK writes the time, the description and the copy back
' to the event. While the layout has power, the editing controls are disabled, OK is hidden and
' the title is marked read-only. UpdateButtons recomputes which controls are enabled after each
' selection change or list edit.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

Public Class TimeTableEventProperties
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' Only this constructor sets mEvent; with the parameterless one, Load exits at once and leaves
	''' the controls empty.
	''' </summary>
	Public Sub New(ByVal [event] As TimeTableEvent)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
        mEvent = [event]
	End Sub

    Private mEvent As TimeTableEvent
    ''' <summary>
    ''' Set only in Load, so it is Nothing until the form has loaded.
    ''' </summary>
    Private mCommandListClone As CommandList

    Private Sub BindControls()
        mCommands.DataSource = mCommandListClone
    End Sub

    ''' <summary>
    ''' Edit stays enabled while powered, so commands can still be opened; adding, removing and
    ''' moving are locked.
    ''' </summary>
    Private Sub UpdateButtons()
        Dim haveItemSelected As Boolean = (mCommands.SelectedIndex >= 0)
        Dim hasPower As Boolean = [Global].Layout.HasPower
        mTime.Enabled = Not hasPower
        mDescription.Enabled = Not hasPower
        mAddCommand.Enabled = Not hasPower
        mRemoveCommand.Enabled = haveItemSelected And Not hasPower
        mEditCommand.Enabled = haveItemSelected
        mMoveCommandUp.Enabled = (CanMoveCommandUp() And Not hasPower)
        mMoveCommandDown.Enabled = (CanMoveCommandDown() And Not hasPower)
    End Sub

    Private Function CanMoveCommandUp() As Boolean
        Return (mCommands.SelectedIndex > 0)
    End Function

    Private Function CanMoveCommandDown() As Boolean
        ' With three items, index 2 fails because 2 < 2 is false; with no selection, -1 fails the
        ' first test.
        Return (mCommands.SelectedIndex >= 0 And mCommands.SelectedIndex < (mCommands.Items.Count - 1))
    End Function

    Private Sub OnAddCommand()
        Dim command As New Command
        Dim commandProps As New CommandProperties(command)
        If commandProps.ShowDialog() = DialogResult.OK Then
            ' The list box is unbound, the copy is extended and rebound, then the new last item is
            ' selected.
            mCommands.DataSource = Nothing
            mCommandListClone.Add(command)
            BindControls()
            mCommands.SelectedIndex = mCommands.Items.Count - 1
            UpdateButtons()
        End If
    End Sub

	Private Sub OnRemoveCommand()
		If mCommands.SelectedIndex >= 0 Then
			mCommandListClone.RemoveAt(mCommands.SelectedIndex)
			UpdateButtons()
		End If
	End Sub

	Private Sub OnEditCommand()
		Dim index As Integer = mCommands.SelectedIndex
		If index >= 0 Then
			mCommandListClone.Item(index).OnProperties()
			'Refresh listbox
			mCommandListClone.Item(index) = mCommandListClone.Item(index)
		End If
	End Sub

	Private Sub OnMoveCommandUp()
		If CanMoveCommandUp() Then
			Dim itemIndex As Integer = mCommands.SelectedIndex
			mCommandListClone.MoveUp(itemIndex)
			BindControls()
            ' After MoveUp the item sits one slot higher, so the selection follows it; index 2
            ' becomes 1.
            mCommands.SelectedIndex = itemIndex - 1
			UpdateButtons()
        End If
    End Sub

	Private Sub OnMoveCommandDown()
		If CanMoveCommandDown() Then
			Dim itemIndex As Integer = mCommands.SelectedIndex
            mCommandListClone.MoveDown(itemIndex)
            BindControls()
            ' Mirrors the move up: an item moved down from index 1 is reselected at index 2.
            mCommands.SelectedIndex = itemIndex + 1
            UpdateButtons()
        End If
    End Sub

    Private Sub mAddCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mAddCommand.Click
        OnAddCommand()
    End Sub

    Private Sub mRemoveCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mRemoveCommand.Click
        OnRemoveCommand()
    End Sub

    Private Sub mEditCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mEditCommand.Click
        OnEditCommand()
    End Sub

    Private Sub mOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mOK.Click
        ' Only the picker's time of day is kept, as a TimeSpan string; 14:30 becomes "14:30:00".
        ' Nothing reaches the event unless OK is clicked.
        mEvent.Time = (mTime.Value.TimeOfDay).ToString
        mEvent.Description = mDescription.Text
        mEvent.CommandList = mCommandListClone
	End Sub

	Private Sub TimeTableEventProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If mEvent Is Nothing Then Exit Sub
		Dim hasPower As Boolean = [Global].Layout.HasPower
		mOK.Visible = Not hasPower

		Dim windowTitle As String = "Event Properties"
		If hasPower Then
			windowTitle &= " [Read Only]"
		End If
		Me.Text = windowTitle

		' The stored string is parsed as a TimeSpan and added to 1 Jan 1900 to give the picker a
		' full date; "07:15:00" shows as 07:15.
		mTime.Value = (New DateTime(1900, 1, 1)).Add(TimeSpan.Parse(mEvent.Time))

		mDescription.Text = mEvent.Description

		' The copy must exist before BindControls, which uses it as the list box's data source.
		mCommandListClone = CType(mEvent.CommandList.Clone(), CommandList)

		BindControls()
		UpdateButtons()
	End Sub

	Private Sub mCommands_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCommands.DoubleClick
		OnEditCommand()
	End Sub

	Private Sub mMoveCommandUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMoveCommandUp.Click
		OnMoveCommandUp()
	End Sub

	Private Sub mMoveCommandDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMoveCommandDown.Click
		OnMoveCommandDown()
	End Sub

	''' <summary>
	''' Keeps the move, remove and edit buttons in step with the current selection.
	''' </summary>
	Private Sub mCommands_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mCommands.SelectedIndexChanged
        UpdateButtons()
    End Sub

End Class

''' <summary>
''' Dialog for viewing and editing the single Command given to the constructor. Load fills the
''' device list and copies the command's device, address, function and data into the controls.
''' Choosing a device refills the function list and selects its first entry, and choosing a function
''' decides whether the data box is usable. While the layout has power the form is read-only, with
''' every input disabled and OK hidden. OK writes the controls back into the same Command object and
''' stores data only when the chosen function takes it.
''' </summary>
Public Class CommandProperties

    Private mCommand As Command

    Public Sub New(ByVal command As Command)
        MyBase.New()
        InitializeComponent()
        mCommand = command
    End Sub

    Private Sub CommandProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hasPower As Boolean = [Global].Layout.HasPower

        ButtonOK.Visible = Not hasPower
        Dim str As String = "Command Properties"
        If hasPower Then
            str = str & " [Read Only]"
        End If
        Me.Text = str

        ' Load the device dropdown list.
        ComboBoxDevice.Items.Clear()
        ComboBoxDevice.Items.Add("Locomotive")
        ComboBoxDevice.Items.Add("Sensor")
        ComboBoxDevice.Items.Add("Accessory")
        ComboBoxDevice.Items.Add("Turnout")
        ComboBoxDevice.Items.Add("Clock")

        ' Start the user interface with the selected command.
        ComboBoxDevice.SelectedItem = mCommand.Device
        NumericUpDownAddress.Value = mCommand.Address
        ' Function and data are set after the device because selecting the device fires the device
        ' handler, which refills the function list, selects its first entry and lets the function
        ' handler overwrite the data box with "0" or blank.
        ComboBoxFunction.SelectedItem = mCommand.Function
        TextBoxData.Text = mCommand.Data

        ComboBoxDevice.Enabled = Not hasPower
        NumericUpDownAddress.Enabled = Not hasPower
        ComboBoxFunction.Enabled = Not hasPower
        ' Even without power, the data box stays disabled for functions that take no data.
        TextBoxData.Enabled = Not hasPower And DataBoxEnabled()
    End Sub

    ''' <summary>
    ''' True only for Locomotive with Forward, Reverse, AccelTime, Lights or F1 to F4, and for Clock
    ''' with Delay. For example, Locomotive with Stop or Wait returns False.
    ''' </summary>
    Private Function DataBoxEnabled() As Boolean
        If (ComboBoxDevice.SelectedItem = "Locomotive") And _
                ((ComboBoxFunction.SelectedItem = "Forward") Or _
                (ComboBoxFunction.SelectedItem = "Reverse") Or _
                (ComboBoxFunction.SelectedItem = "AccelTime") Or _
                (ComboBoxFunction.SelectedItem = "Lights") Or _
                (ComboBoxFunction.SelectedItem = "F1") Or _
                (ComboBoxFunction.SelectedItem = "F2") Or _
                (ComboBoxFunction.SelectedItem = "F3") Or _
                (ComboBoxFunction.SelectedItem = "F4")) Then
            Return True
        ElseIf (ComboBoxDevice.SelectedItem = "Clock") And (ComboBoxFunction.SelectedItem = "Delay") Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Edit the selected command.
        mCommand.Device = ComboBoxDevice.SelectedItem
        mCommand.Address = NumericUpDownAddress.Value
        mCommand.Function = ComboBoxFunction.SelectedItem

        ' Functions that take no data get Nothing, so a value left over from an earlier function
        ' is not kept on the command.
        If DataBoxEnabled() Then
            mCommand.Data = TextBoxData.Text
        Else
            mCommand.Data = Nothing
        End If
    End Sub

    Private Sub ComboBoxDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDevice.SelectedIndexChanged

        ' Load the dropdown list with all possible functions for the selected device.
        ComboBoxFunction.Items.Clear()
        ' Each device gets its own function set, and Sensor offers only Wait.
        If ComboBoxDevice.SelectedItem = "Locomotive" Then
            ComboBoxFunction.Items.Add("Stop")
            ComboBoxFunction.Items.Add("Forward")
            ComboBoxFunction.Items.Add("Reverse")
            ComboBoxFunction.Items.Add("AccelTime")
            ComboBoxFunction.Items.Add("Lights")
            ComboBoxFunction.Items.Add("F1")
            ComboBoxFunction.Items.Add("F2")
            ComboBoxFunction.Items.Add("F3")
            ComboBoxFunction.Items.Add("F4")
            ComboBoxFunction.Items.Add("Wait")
        End If
        If ComboBoxDevice.SelectedItem = "Sensor" Then
            ComboBoxFunction.Items.Add("Wait")
        End If
        If ComboBoxDevice.SelectedItem = "Accessory" Then
            ComboBoxFunction.Items.Add("On")
            ComboBoxFunction.Items.Add("Off")
        End If
        If ComboBoxDevice.SelectedItem = "Turnout" Then
            ComboBoxFunction.Items.Add("Straight")
            ComboBoxFunction.Items.Add("Curved")
        End If
        If ComboBoxDevice.SelectedItem = "Clock" Then
            ComboBoxFunction.Items.Add("Reset")
            ComboBoxFunction.Items.Add("Delay")
        End If

        ' Selecting the first function fires the function handler, so the data box is reset every
        ' time the device changes.
        ComboBoxFunction.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxFunction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFunction.SelectedIndexChanged
        ' When the function is changed, if the data box needs to be disabled, set it to blank.
        Dim hasPower As Boolean = [Global].Layout.HasPower

        ' A function that takes data starts at "0" and stays disabled while the layout has power.
        If DataBoxEnabled() Then
            TextBoxData.Text = "0"
            TextBoxData.Enabled = Not hasPower
        Else
            TextBoxData.Text = Nothing
            TextBoxData.Enabled = False
        End If
    End Sub
End Class

' Shows and edits a locomotive's device address, default acceleration time, fill color and
' direction flag. On load, values are copied into the controls, clamped to ranges the controls
' accept. The color is kept in a field that the color dialog and the panel painting share. The
' locomotive is changed only when OK is clicked.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Public Class LocomotiveProperties
    Inherits Form
    Private mLocomotive As Locomotive
    ''' <summary>
    ''' Working copy of the fill color, written to the locomotive only on OK.
    ''' </summary>
    Private mColor As Color

    Public Sub New(ByVal locomotive As Locomotive)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mLocomotive = locomotive
    End Sub

    Private Sub LocomotiveProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim address As Integer

        'Get the address
        address = mLocomotive.Device.Address

        'Set value into control
        If address < NumericUpDownAddress.Minimum Then
            ' Clamping stops the assignment to Value from throwing when the stored address is
            ' outside the spinner's range; with Minimum 1 and address 0, the spinner shows 1.
            address = NumericUpDownAddress.Minimum
        End If
        If (address > NumericUpDownAddress.Maximum) Then
            address = NumericUpDownAddress.Maximum
        End If
        NumericUpDownAddress.Value = address

        'Get the accel time
        Dim accelTime As Double
        accelTime = mLocomotive.Device.DefaultAccelTime
        If accelTime < 0 Then
            accelTime = 0
        End If
        ' A negative time is shown as 0, so the text passes validation without edits.
        mAccelTime.Text = accelTime.ToString()

        'Get the fill color
        mColor = mLocomotive.FillColor

        'Get the action
        mFlipDirection.Checked = mLocomotive.HomePolarity < 0
    End Sub

    ''' <summary>
    ''' The accel text is converted from String to Double on assignment; Validating is what rejects
    ''' text that would fail here.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        'Set the address
        mLocomotive.Device.Address = NumericUpDownAddress.Value

        'Set the accel time
        mLocomotive.Device.DefaultAccelTime = mAccelTime.Text

        'Set the fill color
        mLocomotive.FillColor = mColor

        'Set the home polarity
        If mFlipDirection.Checked Then
            mLocomotive.HomePolarity = -1
        Else
            mLocomotive.HomePolarity = +1
        End If
    End Sub

    Private Sub mAccelTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mAccelTime.Validating
        Try
            Dim value As Double
            ' For non-numeric text, this implicit conversion throws and control goes to the Catch
            ' block.
            value = mAccelTime.Text
            If value < 0.0 Then
                ' Cancelling keeps focus in the box, and the text is selected so it can be
                ' retyped.
                e.Cancel = True
                mAccelTime.Select(0, mAccelTime.Text.Length)
                mErrorProvider.SetError(mAccelTime, "Value must be greater than zero.")
            End If
        Catch ex As Exception
            'The conversion from string to double failed
            e.Cancel = True
            mAccelTime.Select(0, mAccelTime.Text.Length)
            mErrorProvider.SetError(mAccelTime, "Value must be a valid number.")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only if Validating did not cancel, so the error icon clears once the text is accepted.
    ''' </summary>
    Private Sub mAccelTime_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mAccelTime.Validated
        'Clear the errors
        mErrorProvider.SetError(mAccelTime, "")
    End Sub

    Private Sub Color_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonColor.Click, PanelColor.DoubleClick
        Dim colorDialog As ColorDialog
        colorDialog = New ColorDialog()

        'Get color from device
        colorDialog.Color = mColor

        'Show dialog
        If colorDialog.ShowDialog() = DialogResult.OK Then
            'Save selected color
            mColor = colorDialog.Color

            'Update panel
            PanelColor.Invalidate()
        End If
        colorDialog.Dispose()
    End Sub

    Private Sub PanelColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelColor.Paint
        Using b As New SolidBrush(mColor)
            ' Only the clip area is filled; the Invalidate call in Color_Click causes this
            ' repaint.
            e.Graphics.FillRectangle(b, e.ClipRectangle)
        End Using
    End Sub
End Class

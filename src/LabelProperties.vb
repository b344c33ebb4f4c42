' Edits a Label in place: the constructor keeps the label, and Load copies its Text into the text
' box fully selected and checks the radio button for its Anchor, showing any value but "Center" or
' "Right" as Left. Only the OK click writes back, setting Text and then Anchor to "Left" unless
' Center or Right is checked.
Partial Public Class LabelProperties

    Public Sub New(ByVal label As Label)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mLabel = label
    End Sub 'New

    Private mLabel As Label

    Private Sub LabelProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxText.Text = mLabel.Text
        TextBoxText.SelectionStart = 0
        TextBoxText.SelectionLength = mLabel.Text.Length
        Select Case mLabel.Anchor
            Case "Center"
                RadioButtonAnchorCenter.Checked = True
            Case "Right"
                RadioButtonAnchorRight.Checked = True
            Case Else
                RadioButtonAnchorLeft.Checked = True
        End Select
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        mLabel.Text = TextBoxText.Text
        mLabel.Anchor = "Left"
        If RadioButtonAnchorCenter.Checked Then mLabel.Anchor = "Center"
        If RadioButtonAnchorRight.Checked Then mLabel.Anchor = "Right"
    End Sub

End Class

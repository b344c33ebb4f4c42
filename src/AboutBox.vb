''' <summary>
''' Shows the application's name and version.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelName As New System.Windows.Forms.Label
    Friend WithEvents LabelVersion As New System.Windows.Forms.Label
    Friend WithEvents ButtonOK As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        LabelName.Location = New System.Drawing.Point(16, 16)
        LabelName.Size = New System.Drawing.Size(272, 16)
        LabelName.Text = "Train Trek Layout Simulation"
        LabelVersion.Location = New System.Drawing.Point(16, 40)
        LabelVersion.Size = New System.Drawing.Size(272, 16)
        ' Application.ProductVersion is read at run time, so the label shows whatever version the
        ' running assembly carries.
        LabelVersion.Text = "Version " & Application.ProductVersion
        ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        ButtonOK.Location = New System.Drawing.Point(216, 72)
        ButtonOK.Size = New System.Drawing.Size(72, 23)
        ButtonOK.Text = "OK"
        ' The same button serves as both AcceptButton and CancelButton, so Enter and Escape both
        ' close the dialog with DialogResult.OK; no Cancel result is ever returned.
        AcceptButton = ButtonOK
        CancelButton = ButtonOK
        ClientSize = New System.Drawing.Size(306, 112)
        ' The labels and button are created as fields but appear only once added to Controls here.
        Controls.AddRange(New System.Windows.Forms.Control() {LabelName, LabelVersion, ButtonOK})
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Text = "About Train Trek Layout Simulation"
    End Sub

End Class

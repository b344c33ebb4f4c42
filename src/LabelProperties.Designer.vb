Partial Public Class LabelProperties
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TextBoxText As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBoxAnchor As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonAnchorRight As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAnchorCenter As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAnchorLeft As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBoxText = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxAnchor = New System.Windows.Forms.GroupBox
        Me.RadioButtonAnchorRight = New System.Windows.Forms.RadioButton
        Me.RadioButtonAnchorCenter = New System.Windows.Forms.RadioButton
        Me.RadioButtonAnchorLeft = New System.Windows.Forms.RadioButton
        Me.GroupBoxAnchor.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxText
        '
        Me.TextBoxText.Location = New System.Drawing.Point(72, 24)
        Me.TextBoxText.Name = "TextBoxText"
        Me.TextBoxText.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxText.TabIndex = 1
        Me.TextBoxText.Text = "TextBox1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Text:"
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(136, 144)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.TabIndex = 3
        Me.ButtonOk.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(224, 144)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        '
        'GroupBoxAnchor
        '
        Me.GroupBoxAnchor.Controls.Add(Me.RadioButtonAnchorRight)
        Me.GroupBoxAnchor.Controls.Add(Me.RadioButtonAnchorCenter)
        Me.GroupBoxAnchor.Controls.Add(Me.RadioButtonAnchorLeft)
        Me.GroupBoxAnchor.Location = New System.Drawing.Point(16, 56)
        Me.GroupBoxAnchor.Name = "GroupBoxAnchor"
        Me.GroupBoxAnchor.Size = New System.Drawing.Size(280, 72)
        Me.GroupBoxAnchor.TabIndex = 2
        Me.GroupBoxAnchor.TabStop = False
        Me.GroupBoxAnchor.Text = "Anchor"
        '
        'RadioButtonAnchorRight
        '
        Me.RadioButtonAnchorRight.Location = New System.Drawing.Point(184, 32)
        Me.RadioButtonAnchorRight.Name = "RadioButtonAnchorRight"
        Me.RadioButtonAnchorRight.Size = New System.Drawing.Size(72, 24)
        Me.RadioButtonAnchorRight.TabIndex = 2
        Me.RadioButtonAnchorRight.Text = "&Right"
        '
        'RadioButtonAnchorCenter
        '
        Me.RadioButtonAnchorCenter.Location = New System.Drawing.Point(104, 32)
        Me.RadioButtonAnchorCenter.Name = "RadioButtonAnchorCenter"
        Me.RadioButtonAnchorCenter.Size = New System.Drawing.Size(72, 24)
        Me.RadioButtonAnchorCenter.TabIndex = 1
        Me.RadioButtonAnchorCenter.Text = "&Center"
        '
        'RadioButtonAnchorLeft
        '
        Me.RadioButtonAnchorLeft.Checked = True
        Me.RadioButtonAnchorLeft.Location = New System.Drawing.Point(24, 32)
        Me.RadioButtonAnchorLeft.Name = "RadioButtonAnchorLeft"
        Me.RadioButtonAnchorLeft.Size = New System.Drawing.Size(72, 24)
        Me.RadioButtonAnchorLeft.TabIndex = 0
        Me.RadioButtonAnchorLeft.TabStop = True
        Me.RadioButtonAnchorLeft.Text = "&Left"
        '
        'LabelProperties
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(314, 184)
        Me.Controls.Add(Me.GroupBoxAnchor)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LabelProperties"
        Me.ShowInTaskbar = False
        Me.Text = "Label Properties"
        Me.GroupBoxAnchor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

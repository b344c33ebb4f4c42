Partial Class BuildingProperties
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents NumericUpDownIndex As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelPreview As System.Windows.Forms.Panel
    Friend WithEvents PanelColor As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.NumericUpDownIndex = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.mErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PanelPreview = New System.Windows.Forms.Panel()
        Me.ButtonColor = New System.Windows.Forms.Button()
        Me.PanelColor = New System.Windows.Forms.Panel()
        CType(Me.NumericUpDownIndex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(104, 152)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(72, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(184, 152)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        '
        'NumericUpDownIndex
        '
        Me.NumericUpDownIndex.Location = New System.Drawing.Point(80, 32)
        Me.NumericUpDownIndex.Maximum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NumericUpDownIndex.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownIndex.Name = "NumericUpDownIndex"
        Me.NumericUpDownIndex.Size = New System.Drawing.Size(56, 20)
        Me.NumericUpDownIndex.TabIndex = 1
        Me.NumericUpDownIndex.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Index:"
        '
        'mErrorProvider
        '
        Me.mErrorProvider.ContainerControl = Me
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PanelColor)
        Me.GroupBox3.Controls.Add(Me.PanelPreview)
        Me.GroupBox3.Controls.Add(Me.ButtonColor)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.NumericUpDownIndex)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 120)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Display"
        '
        'PanelPreview
        '
        Me.PanelPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPreview.Location = New System.Drawing.Point(152, 32)
        Me.PanelPreview.Name = "PanelPreview"
        Me.PanelPreview.Size = New System.Drawing.Size(64, 64)
        Me.PanelPreview.TabIndex = 3
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(24, 72)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.TabIndex = 2
        Me.ButtonColor.Text = "Color..."
        '
        'PanelColor
        '
        Me.PanelColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelColor.Location = New System.Drawing.Point(112, 72)
        Me.PanelColor.Name = "PanelColor"
        Me.PanelColor.Size = New System.Drawing.Size(24, 24)
        Me.PanelColor.TabIndex = 4
        '
        'BuildingProperties
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(274, 192)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BuildingProperties"
        Me.ShowInTaskbar = False
        Me.Text = "Building Properties"
        CType(Me.NumericUpDownIndex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

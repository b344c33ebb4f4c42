<System.ComponentModel.DesignerCategoryAttribute("Form")> _
Partial Class LocomotiveProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDownAddress As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mAccelTime As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelColor As System.Windows.Forms.Panel
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents mFlipDirection As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.NumericUpDownAddress = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.mAccelTime = New System.Windows.Forms.TextBox
        Me.mErrorProvider = New System.Windows.Forms.ErrorProvider
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.PanelColor = New System.Windows.Forms.Panel
        Me.ButtonColor = New System.Windows.Forms.Button
        Me.mFlipDirection = New System.Windows.Forms.CheckBox
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(136, 256)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(72, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(216, 256)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.mFlipDirection)
        Me.GroupBox2.Controls.Add(Me.NumericUpDownAddress)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.mAccelTime)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 136)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Device"
        '
        'NumericUpDownAddress
        '
        Me.NumericUpDownAddress.Location = New System.Drawing.Point(96, 32)
        Me.NumericUpDownAddress.Maximum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NumericUpDownAddress.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownAddress.Name = "NumericUpDownAddress"
        Me.NumericUpDownAddress.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDownAddress.TabIndex = 1
        Me.NumericUpDownAddress.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Address:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(168, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Seconds"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 23)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Accel Time:"
        '
        'mAccelTime
        '
        Me.mAccelTime.Location = New System.Drawing.Point(96, 64)
        Me.mAccelTime.Name = "mAccelTime"
        Me.mAccelTime.Size = New System.Drawing.Size(64, 20)
        Me.mAccelTime.TabIndex = 1
        Me.mAccelTime.Text = "1.0"
        '
        'mErrorProvider
        '
        Me.mErrorProvider.ContainerControl = Me
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PanelColor)
        Me.GroupBox3.Controls.Add(Me.ButtonColor)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 72)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Display"
        '
        'PanelColor
        '
        Me.PanelColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelColor.Location = New System.Drawing.Point(112, 32)
        Me.PanelColor.Name = "PanelColor"
        Me.PanelColor.Size = New System.Drawing.Size(24, 24)
        Me.PanelColor.TabIndex = 1
        '
        'ButtonColor
        '
        Me.ButtonColor.Location = New System.Drawing.Point(24, 32)
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.TabIndex = 0
        Me.ButtonColor.Text = "Color..."
        '
        'mFlipDirection
        '
        Me.mFlipDirection.Location = New System.Drawing.Point(16, 96)
        Me.mFlipDirection.Name = "mFlipDirection"
        Me.mFlipDirection.TabIndex = 3
        Me.mFlipDirection.Text = "Flip Direction"
        '
        'LocomotiveProperties
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(306, 296)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocomotiveProperties"
        Me.ShowInTaskbar = False
        Me.Text = "Locomotive Properties"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.NumericUpDownAddress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class SystemProperties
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDownSerialPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownCharacterDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownCommandDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPowerOnDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSolenoidDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownRechargeDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.NumericUpDownSerialPort = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDownCharacterDelay = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.NumericUpDownCommandDelay = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumericUpDownPowerOnDelay = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.NumericUpDownSolenoidDelay = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.NumericUpDownRechargeDelay = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDownSerialPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCharacterDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCommandDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPowerOnDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownSolenoidDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownRechargeDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NumericUpDownSerialPort)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownCharacterDelay)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownCommandDelay)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownPowerOnDelay)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownSolenoidDelay)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.NumericUpDownRechargeDelay)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 208)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Serial Interface"
        '
        'NumericUpDownSerialPort
        '
        Me.NumericUpDownSerialPort.Location = New System.Drawing.Point(168, 24)
        Me.NumericUpDownSerialPort.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownSerialPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownSerialPort.Name = "NumericUpDownSerialPort"
        Me.NumericUpDownSerialPort.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownSerialPort.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "COM Port:"
        '
        'NumericUpDownCharacterDelay
        '
        Me.NumericUpDownCharacterDelay.Location = New System.Drawing.Point(168, 52)
        Me.NumericUpDownCharacterDelay.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownCharacterDelay.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownCharacterDelay.Name = "NumericUpDownCharacterDelay"
        Me.NumericUpDownCharacterDelay.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownCharacterDelay.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Character Delay (ms):"
        '
        'NumericUpDownCommandDelay
        '
        Me.NumericUpDownCommandDelay.Location = New System.Drawing.Point(168, 80)
        Me.NumericUpDownCommandDelay.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownCommandDelay.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownCommandDelay.Name = "NumericUpDownCommandDelay"
        Me.NumericUpDownCommandDelay.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownCommandDelay.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Command Delay (ms):"
        '
        'NumericUpDownPowerOnDelay
        '
        Me.NumericUpDownPowerOnDelay.Location = New System.Drawing.Point(168, 108)
        Me.NumericUpDownPowerOnDelay.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownPowerOnDelay.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownPowerOnDelay.Name = "NumericUpDownPowerOnDelay"
        Me.NumericUpDownPowerOnDelay.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownPowerOnDelay.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 110)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Power On Delay (ms):"
        '
        'NumericUpDownSolenoidDelay
        '
        Me.NumericUpDownSolenoidDelay.Location = New System.Drawing.Point(168, 136)
        Me.NumericUpDownSolenoidDelay.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownSolenoidDelay.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownSolenoidDelay.Name = "NumericUpDownSolenoidDelay"
        Me.NumericUpDownSolenoidDelay.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownSolenoidDelay.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 138)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Solenoid Delay (ms):"
        '
        'NumericUpDownRechargeDelay
        '
        Me.NumericUpDownRechargeDelay.Location = New System.Drawing.Point(168, 164)
        Me.NumericUpDownRechargeDelay.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownRechargeDelay.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownRechargeDelay.Name = "NumericUpDownRechargeDelay"
        Me.NumericUpDownRechargeDelay.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDownRechargeDelay.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 166)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Recharge Delay (ms):"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(136, 240)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(72, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(216, 240)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        '
        'SystemProperties
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(306, 280)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SystemProperties"
        Me.ShowInTaskbar = False
        Me.Text = "System Properties"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.NumericUpDownSerialPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCharacterDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCommandDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPowerOnDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownSolenoidDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownRechargeDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

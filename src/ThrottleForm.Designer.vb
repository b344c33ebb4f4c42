Partial Class ThrottleForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonDirection As System.Windows.Forms.Button
    Friend WithEvents LabelDirection As System.Windows.Forms.Label
    Friend WithEvents TrackBarVelocity As System.Windows.Forms.TrackBar
    Friend WithEvents NumericUpDownAddress As System.Windows.Forms.NumericUpDown
    Friend WithEvents mLights As System.Windows.Forms.CheckBox
    Friend WithEvents mControls As System.Windows.Forms.GroupBox
    Friend WithEvents mEmergencyStop As System.Windows.Forms.Button
    Friend WithEvents mCommandVelocity As System.Windows.Forms.ProgressBar
    Friend WithEvents mBrakes As System.Windows.Forms.CheckBox
    Friend WithEvents mInertia As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents mThrottleGuiTimer As System.Windows.Forms.Timer
    Friend WithEvents CheckBoxF1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxF2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxF3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxF4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ThrottleForm))
        Me.TrackBarVelocity = New System.Windows.Forms.TrackBar
        Me.NumericUpDownAddress = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonDirection = New System.Windows.Forms.Button
        Me.LabelDirection = New System.Windows.Forms.Label
        Me.mThrottleGuiTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mLights = New System.Windows.Forms.CheckBox
        Me.mControls = New System.Windows.Forms.GroupBox
        Me.CheckBoxF4 = New System.Windows.Forms.CheckBox
        Me.CheckBoxF3 = New System.Windows.Forms.CheckBox
        Me.CheckBoxF2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxF1 = New System.Windows.Forms.CheckBox
        Me.mBrakes = New System.Windows.Forms.CheckBox
        Me.mCommandVelocity = New System.Windows.Forms.ProgressBar
        Me.mEmergencyStop = New System.Windows.Forms.Button
        Me.mInertia = New System.Windows.Forms.CheckBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        CType(Me.TrackBarVelocity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TrackBarVelocity
        '
        Me.TrackBarVelocity.LargeChange = 7
        Me.TrackBarVelocity.Location = New System.Drawing.Point(8, 144)
        Me.TrackBarVelocity.Maximum = 14
        Me.TrackBarVelocity.Name = "TrackBarVelocity"
        Me.TrackBarVelocity.Size = New System.Drawing.Size(160, 42)
        Me.TrackBarVelocity.TabIndex = 7
        Me.TrackBarVelocity.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'NumericUpDownAddress
        '
        Me.NumericUpDownAddress.Location = New System.Drawing.Point(72, 16)
        Me.NumericUpDownAddress.Maximum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NumericUpDownAddress.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownAddress.Name = "NumericUpDownAddress"
        Me.NumericUpDownAddress.Size = New System.Drawing.Size(56, 20)
        Me.NumericUpDownAddress.TabIndex = 1
        Me.NumericUpDownAddress.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Address:"
        '
        'ButtonDirection
        '
        Me.ButtonDirection.Location = New System.Drawing.Point(96, 56)
        Me.ButtonDirection.Name = "ButtonDirection"
        Me.ButtonDirection.Size = New System.Drawing.Size(64, 23)
        Me.ButtonDirection.TabIndex = 4
        Me.ButtonDirection.Text = "Direction"
        '
        'LabelDirection
        '
        Me.LabelDirection.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelDirection.Location = New System.Drawing.Point(96, 24)
        Me.LabelDirection.Name = "LabelDirection"
        Me.LabelDirection.Size = New System.Drawing.Size(64, 16)
        Me.LabelDirection.TabIndex = 3
        Me.LabelDirection.Text = "Forward"
        Me.LabelDirection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mLights
        '
        Me.mLights.Location = New System.Drawing.Point(16, 24)
        Me.mLights.Name = "mLights"
        Me.mLights.Size = New System.Drawing.Size(64, 24)
        Me.mLights.TabIndex = 0
        Me.mLights.Text = "Lights"
        '
        'mControls
        '
        Me.mControls.Controls.Add(Me.GroupBox1)
        Me.mControls.Controls.Add(Me.mBrakes)
        Me.mControls.Controls.Add(Me.mCommandVelocity)
        Me.mControls.Controls.Add(Me.mEmergencyStop)
        Me.mControls.Controls.Add(Me.mInertia)
        Me.mControls.Controls.Add(Me.LabelDirection)
        Me.mControls.Controls.Add(Me.mLights)
        Me.mControls.Controls.Add(Me.ButtonDirection)
        Me.mControls.Controls.Add(Me.TrackBarVelocity)
        Me.mControls.Location = New System.Drawing.Point(16, 48)
        Me.mControls.Name = "mControls"
        Me.mControls.Size = New System.Drawing.Size(264, 192)
        Me.mControls.TabIndex = 2
        Me.mControls.TabStop = False
        Me.mControls.Text = "Controls"
        '
        'CheckBoxF4
        '
        Me.CheckBoxF4.Location = New System.Drawing.Point(16, 120)
        Me.CheckBoxF4.Name = "CheckBoxF4"
        Me.CheckBoxF4.Size = New System.Drawing.Size(48, 24)
        Me.CheckBoxF4.TabIndex = 3
        Me.CheckBoxF4.Text = "F4"
        '
        'CheckBoxF3
        '
        Me.CheckBoxF3.Location = New System.Drawing.Point(16, 88)
        Me.CheckBoxF3.Name = "CheckBoxF3"
        Me.CheckBoxF3.Size = New System.Drawing.Size(48, 24)
        Me.CheckBoxF3.TabIndex = 2
        Me.CheckBoxF3.Text = "F3"
        '
        'CheckBoxF2
        '
        Me.CheckBoxF2.Location = New System.Drawing.Point(16, 56)
        Me.CheckBoxF2.Name = "CheckBoxF2"
        Me.CheckBoxF2.Size = New System.Drawing.Size(48, 24)
        Me.CheckBoxF2.TabIndex = 1
        Me.CheckBoxF2.Text = "F2"
        '
        'CheckBoxF1
        '
        Me.CheckBoxF1.Location = New System.Drawing.Point(16, 24)
        Me.CheckBoxF1.Name = "CheckBoxF1"
        Me.CheckBoxF1.Size = New System.Drawing.Size(48, 24)
        Me.CheckBoxF1.TabIndex = 0
        Me.CheckBoxF1.Text = "F1"
        '
        'mBrakes
        '
        Me.mBrakes.Location = New System.Drawing.Point(16, 56)
        Me.mBrakes.Name = "mBrakes"
        Me.mBrakes.Size = New System.Drawing.Size(80, 24)
        Me.mBrakes.TabIndex = 1
        Me.mBrakes.Text = "Brakes"
        '
        'mCommandVelocity
        '
        Me.mCommandVelocity.Location = New System.Drawing.Point(16, 128)
        Me.mCommandVelocity.Maximum = 14
        Me.mCommandVelocity.Name = "mCommandVelocity"
        Me.mCommandVelocity.Size = New System.Drawing.Size(144, 16)
        Me.mCommandVelocity.TabIndex = 6
        '
        'mEmergencyStop
        '
        Me.mEmergencyStop.Location = New System.Drawing.Point(96, 88)
        Me.mEmergencyStop.Name = "mEmergencyStop"
        Me.mEmergencyStop.Size = New System.Drawing.Size(64, 24)
        Me.mEmergencyStop.TabIndex = 5
        Me.mEmergencyStop.Text = "E-STOP"
        '
        'mInertia
        '
        Me.mInertia.Location = New System.Drawing.Point(16, 88)
        Me.mInertia.Name = "mInertia"
        Me.mInertia.Size = New System.Drawing.Size(80, 24)
        Me.mInertia.TabIndex = 2
        Me.mInertia.Text = "Inertia"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxF2)
        Me.GroupBox1.Controls.Add(Me.CheckBoxF1)
        Me.GroupBox1.Controls.Add(Me.CheckBoxF4)
        Me.GroupBox1.Controls.Add(Me.CheckBoxF3)
        Me.GroupBox1.Location = New System.Drawing.Point(176, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(72, 160)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Functions"
        '
        'ThrottleForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 255)
        Me.Controls.Add(Me.mControls)
        Me.Controls.Add(Me.NumericUpDownAddress)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ThrottleForm"
        Me.ShowInTaskbar = False
        Me.Text = "Throttle"
        CType(Me.TrackBarVelocity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownAddress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

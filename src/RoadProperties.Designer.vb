Partial Public Class RoadProperties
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxRedCar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGreenCar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBlueCar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGrayCar As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonClearCars As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CheckBoxRedCar = New System.Windows.Forms.CheckBox
        Me.CheckBoxGreenCar = New System.Windows.Forms.CheckBox
        Me.CheckBoxBlueCar = New System.Windows.Forms.CheckBox
        Me.CheckBoxGrayCar = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonClearCars = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxRedCar
        '
        Me.CheckBoxRedCar.Location = New System.Drawing.Point(24, 24)
        Me.CheckBoxRedCar.Name = "CheckBoxRedCar"
        Me.CheckBoxRedCar.Size = New System.Drawing.Size(56, 24)
        Me.CheckBoxRedCar.TabIndex = 0
        Me.CheckBoxRedCar.Text = "Red"
        '
        'CheckBoxGreenCar
        '
        Me.CheckBoxGreenCar.Location = New System.Drawing.Point(24, 48)
        Me.CheckBoxGreenCar.Name = "CheckBoxGreenCar"
        Me.CheckBoxGreenCar.Size = New System.Drawing.Size(64, 24)
        Me.CheckBoxGreenCar.TabIndex = 1
        Me.CheckBoxGreenCar.Text = "Green"
        '
        'CheckBoxBlueCar
        '
        Me.CheckBoxBlueCar.Location = New System.Drawing.Point(24, 72)
        Me.CheckBoxBlueCar.Name = "CheckBoxBlueCar"
        Me.CheckBoxBlueCar.Size = New System.Drawing.Size(64, 24)
        Me.CheckBoxBlueCar.TabIndex = 2
        Me.CheckBoxBlueCar.Text = "Blue"
        '
        'CheckBoxGrayCar
        '
        Me.CheckBoxGrayCar.Location = New System.Drawing.Point(24, 96)
        Me.CheckBoxGrayCar.Name = "CheckBoxGrayCar"
        Me.CheckBoxGrayCar.Size = New System.Drawing.Size(56, 24)
        Me.CheckBoxGrayCar.TabIndex = 3
        Me.CheckBoxGrayCar.Text = "Gray"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonClearCars)
        Me.GroupBox1.Controls.Add(Me.CheckBoxGrayCar)
        Me.GroupBox1.Controls.Add(Me.CheckBoxBlueCar)
        Me.GroupBox1.Controls.Add(Me.CheckBoxGreenCar)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRedCar)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(224, 136)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cars"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(80, 168)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(168, 168)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonClearCars
        '
        Me.ButtonClearCars.Location = New System.Drawing.Point(120, 96)
        Me.ButtonClearCars.Name = "ButtonClearCars"
        Me.ButtonClearCars.TabIndex = 4
        Me.ButtonClearCars.Text = "Clear"
        '
        'RoadProperties
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(256, 208)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoadProperties"
        Me.ShowInTaskbar = False
        Me.Text = "Road Properties"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

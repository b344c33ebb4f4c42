Partial Public Class TrialScreen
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxActivationCode As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonConfirm As System.Windows.Forms.Button
    Friend WithEvents ButtonTry As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents LinkLabelEmailActivation As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelEmailInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelEvtelorDesign As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelTrialStart As System.Windows.Forms.Label
    Friend WithEvents LabelTrialExpires As System.Windows.Forms.Label
    Friend WithEvents LabelDaysLeft As System.Windows.Forms.Label
    Friend WithEvents TextBoxReferenceCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelActivationsLeft As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TrialScreen))
        Me.TextBoxActivationCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ButtonConfirm = New System.Windows.Forms.Button
        Me.ButtonTry = New System.Windows.Forms.Button
        Me.LinkLabelEmailActivation = New System.Windows.Forms.LinkLabel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxReferenceCode = New System.Windows.Forms.TextBox
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LabelActivationsLeft = New System.Windows.Forms.Label
        Me.LabelTrialStart = New System.Windows.Forms.Label
        Me.LabelTrialExpires = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.LabelDaysLeft = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.LinkLabelEmailInfo = New System.Windows.Forms.LinkLabel
        Me.LinkLabelEvtelorDesign = New System.Windows.Forms.LinkLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxActivationCode
        '
        Me.TextBoxActivationCode.Location = New System.Drawing.Point(128, 400)
        Me.TextBoxActivationCode.Name = "TextBoxActivationCode"
        Me.TextBoxActivationCode.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxActivationCode.TabIndex = 9
        Me.TextBoxActivationCode.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 400)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Activation Code:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 56)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Train Trek Layout Simulation is fully functional for a period of 10 days or first " & _
        "50 activations. To purchase Train Trek Layout Simulation please follow the next " & _
        "steps:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Reference Code:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(280, 56)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "2. Using our secure server procedure, purchase Train Trek Layout Simulation using" & _
        " major credit card or via mail. Secure Server purchasing is available via our we" & _
        "b site at: www.evtelor.com"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(24, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(280, 32)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "1. Email Evtelor Design the 'Reference Code' as it appears below. Email to: activa" & _
        "tion@evtelor.com "
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 288)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(280, 32)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "3. After processing your payment, we will send you an email with the 'Activation " & _
        "Code'."
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 336)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(280, 48)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "4. Enter the 'Activation Code' below. When a valid 'Activation Code' entered, Tra" & _
        "in Trek Layout Simulation will become permanent."
        '
        'ButtonConfirm
        '
        Me.ButtonConfirm.BackColor = System.Drawing.Color.MediumAquamarine
        Me.ButtonConfirm.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonConfirm.Location = New System.Drawing.Point(128, 448)
        Me.ButtonConfirm.Name = "ButtonConfirm"
        Me.ButtonConfirm.Size = New System.Drawing.Size(160, 24)
        Me.ButtonConfirm.TabIndex = 11
        Me.ButtonConfirm.Text = "Confirm Purchase"
        '
        'ButtonTry
        '
        Me.ButtonTry.BackColor = System.Drawing.Color.DodgerBlue
        Me.ButtonTry.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonTry.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonTry.ForeColor = System.Drawing.Color.White
        Me.ButtonTry.Location = New System.Drawing.Point(360, 320)
        Me.ButtonTry.Name = "ButtonTry"
        Me.ButtonTry.Size = New System.Drawing.Size(232, 48)
        Me.ButtonTry.TabIndex = 3
        Me.ButtonTry.Text = "Click Here to Try Train Trek Layout Simulation"
        '
        'LinkLabelEmailActivation
        '
        Me.LinkLabelEmailActivation.Location = New System.Drawing.Point(24, 144)
        Me.LinkLabelEmailActivation.Name = "LinkLabelEmailActivation"
        Me.LinkLabelEmailActivation.Size = New System.Drawing.Size(176, 16)
        Me.LinkLabelEmailActivation.TabIndex = 2
        Me.LinkLabelEmailActivation.TabStop = True
        Me.LinkLabelEmailActivation.Text = "mailto:activation@evtelor.com"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.TextBoxReferenceCode)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.LinkLabelEmailActivation)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TextBoxActivationCode)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ButtonConfirm)
        Me.GroupBox1.Controls.Add(Me.ButtonExit)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 496)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Purchasing Instructions"
        '
        'TextBoxReferenceCode
        '
        Me.TextBoxReferenceCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBoxReferenceCode.Location = New System.Drawing.Point(128, 176)
        Me.TextBoxReferenceCode.Name = "TextBoxReferenceCode"
        Me.TextBoxReferenceCode.ReadOnly = True
        Me.TextBoxReferenceCode.Size = New System.Drawing.Size(72, 20)
        Me.TextBoxReferenceCode.TabIndex = 12
        Me.TextBoxReferenceCode.Text = ""
        '
        'ButtonExit
        '
        Me.ButtonExit.BackColor = System.Drawing.Color.DarkSalmon
        Me.ButtonExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonExit.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExit.Location = New System.Drawing.Point(24, 448)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(64, 24)
        Me.ButtonExit.TabIndex = 10
        Me.ButtonExit.Text = "Exit"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.LabelActivationsLeft)
        Me.GroupBox2.Controls.Add(Me.LabelTrialStart)
        Me.GroupBox2.Controls.Add(Me.LabelTrialExpires)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.LabelDaysLeft)
        Me.GroupBox2.Location = New System.Drawing.Point(360, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(232, 128)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Trial Version Information"
        '
        'LabelActivationsLeft
        '
        Me.LabelActivationsLeft.Location = New System.Drawing.Point(128, 96)
        Me.LabelActivationsLeft.Name = "LabelActivationsLeft"
        Me.LabelActivationsLeft.Size = New System.Drawing.Size(72, 16)
        Me.LabelActivationsLeft.TabIndex = 1
        Me.LabelActivationsLeft.Text = "0"
        '
        'LabelTrialStart
        '
        Me.LabelTrialStart.Location = New System.Drawing.Point(128, 32)
        Me.LabelTrialStart.Name = "LabelTrialStart"
        Me.LabelTrialStart.Size = New System.Drawing.Size(72, 16)
        Me.LabelTrialStart.TabIndex = 3
        Me.LabelTrialStart.Text = "01/01/2000"
        '
        'LabelTrialExpires
        '
        Me.LabelTrialExpires.Location = New System.Drawing.Point(128, 48)
        Me.LabelTrialExpires.Name = "LabelTrialExpires"
        Me.LabelTrialExpires.Size = New System.Drawing.Size(72, 16)
        Me.LabelTrialExpires.TabIndex = 5
        Me.LabelTrialExpires.Text = "01/01/2000"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "Days Left:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Activations Left:"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Trial Start:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Trial Expires:"
        '
        'LabelDaysLeft
        '
        Me.LabelDaysLeft.Location = New System.Drawing.Point(128, 72)
        Me.LabelDaysLeft.Name = "LabelDaysLeft"
        Me.LabelDaysLeft.Size = New System.Drawing.Size(72, 16)
        Me.LabelDaysLeft.TabIndex = 7
        Me.LabelDaysLeft.Text = "0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Copyright (C) 2005 Evtelor Design, Inc."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Train Trek Layout Simulation"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(136, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "All Rights Reserved"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.LinkLabelEmailInfo)
        Me.GroupBox3.Controls.Add(Me.LinkLabelEvtelorDesign)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(360, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(232, 152)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "General Information"
        '
        'LinkLabelEmailInfo
        '
        Me.LinkLabelEmailInfo.Location = New System.Drawing.Point(16, 112)
        Me.LinkLabelEmailInfo.Name = "LinkLabelEmailInfo"
        Me.LinkLabelEmailInfo.Size = New System.Drawing.Size(176, 16)
        Me.LinkLabelEmailInfo.TabIndex = 4
        Me.LinkLabelEmailInfo.TabStop = True
        Me.LinkLabelEmailInfo.Text = "mailto:info@evtelor.com"
        '
        'LinkLabelEvtelorDesign
        '
        Me.LinkLabelEvtelorDesign.Location = New System.Drawing.Point(16, 88)
        Me.LinkLabelEvtelorDesign.Name = "LinkLabelEvtelorDesign"
        Me.LinkLabelEvtelorDesign.Size = New System.Drawing.Size(144, 16)
        Me.LinkLabelEvtelorDesign.TabIndex = 3
        Me.LinkLabelEvtelorDesign.TabStop = True
        Me.LinkLabelEvtelorDesign.Text = "http://www.evtelor.com"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(360, 384)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(232, 128)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'TrialScreen
        '
        Me.AcceptButton = Me.ButtonConfirm
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.ButtonExit
        Me.ClientSize = New System.Drawing.Size(610, 528)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonTry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "TrialScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Train Trek Layout Simulation - Trial Version"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

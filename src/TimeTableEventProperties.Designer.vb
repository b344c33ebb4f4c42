Partial Public Class TimeTableEventProperties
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mOK As System.Windows.Forms.Button
    Friend WithEvents mCancel As System.Windows.Forms.Button
    Friend WithEvents mEditCommand As System.Windows.Forms.Button
    Friend WithEvents mRemoveCommand As System.Windows.Forms.Button
    Friend WithEvents mCommands As System.Windows.Forms.ListBox
    Friend WithEvents mAddCommand As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents mDescription As System.Windows.Forms.TextBox
    Friend WithEvents mMoveCommandUp As System.Windows.Forms.Button
    Friend WithEvents mMoveCommandDown As System.Windows.Forms.Button
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.mOK = New System.Windows.Forms.Button()
		Me.mCancel = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.mEditCommand = New System.Windows.Forms.Button()
		Me.mRemoveCommand = New System.Windows.Forms.Button()
		Me.mCommands = New System.Windows.Forms.ListBox()
		Me.mAddCommand = New System.Windows.Forms.Button()
		Me.mTime = New System.Windows.Forms.DateTimePicker()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.mDescription = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me.TabPage2 = New System.Windows.Forms.TabPage()
		Me.mMoveCommandDown = New System.Windows.Forms.Button()
		Me.mMoveCommandUp = New System.Windows.Forms.Button()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.SuspendLayout()
		'
		'mOK
		'
		Me.mOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.mOK.Location = New System.Drawing.Point(208, 240)
		Me.mOK.Name = "mOK"
		Me.mOK.Size = New System.Drawing.Size(72, 23)
		Me.mOK.TabIndex = 1
		Me.mOK.Text = "OK"
		'
		'mCancel
		'
		Me.mCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.mCancel.Location = New System.Drawing.Point(288, 240)
		Me.mCancel.Name = "mCancel"
		Me.mCancel.Size = New System.Drawing.Size(72, 23)
		Me.mCancel.TabIndex = 2
		Me.mCancel.Text = "Cancel"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(248, 32)
		Me.Label2.TabIndex = 0
		Me.Label2.Text = "Sequentially execute the following commands when the event occurs:"
		'
		'mEditCommand
		'
		Me.mEditCommand.Enabled = False
		Me.mEditCommand.Location = New System.Drawing.Point(176, 160)
		Me.mEditCommand.Name = "mEditCommand"
		Me.mEditCommand.Size = New System.Drawing.Size(72, 23)
		Me.mEditCommand.TabIndex = 6
		Me.mEditCommand.Text = "&Properties"
		'
		'mRemoveCommand
		'
		Me.mRemoveCommand.Enabled = False
		Me.mRemoveCommand.Location = New System.Drawing.Point(96, 160)
		Me.mRemoveCommand.Name = "mRemoveCommand"
		Me.mRemoveCommand.Size = New System.Drawing.Size(72, 23)
		Me.mRemoveCommand.TabIndex = 5
		Me.mRemoveCommand.Text = "&Remove"
		'
		'mCommands
		'
		Me.mCommands.Location = New System.Drawing.Point(16, 56)
		Me.mCommands.Name = "mCommands"
		Me.mCommands.Size = New System.Drawing.Size(232, 95)
		Me.mCommands.TabIndex = 1
		'
		'mAddCommand
		'
		Me.mAddCommand.Location = New System.Drawing.Point(16, 160)
		Me.mAddCommand.Name = "mAddCommand"
		Me.mAddCommand.Size = New System.Drawing.Size(72, 23)
		Me.mAddCommand.TabIndex = 4
		Me.mAddCommand.Text = "&Add..."
		'
		'mTime
		'
		Me.mTime.CausesValidation = False
		Me.mTime.CustomFormat = "HH:mm:ss"
		Me.mTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.mTime.Location = New System.Drawing.Point(16, 40)
		Me.mTime.Name = "mTime"
		Me.mTime.ShowUpDown = True
		Me.mTime.Size = New System.Drawing.Size(80, 20)
		Me.mTime.TabIndex = 1
		Me.mTime.Value = New Date(2001, 1, 1, 0, 0, 0, 0)
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(192, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Time at which the event is to occur:"
		'
		'mDescription
		'
		Me.mDescription.Location = New System.Drawing.Point(16, 96)
		Me.mDescription.Name = "mDescription"
		Me.mDescription.Size = New System.Drawing.Size(320, 20)
		Me.mDescription.TabIndex = 3
		Me.mDescription.Text = ""
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 72)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(192, 16)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "Brief description of the event:"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Location = New System.Drawing.Point(8, 8)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(352, 224)
		Me.TabControl1.TabIndex = 0
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.mTime)
		Me.TabPage1.Controls.Add(Me.Label3)
		Me.TabPage1.Controls.Add(Me.mDescription)
		Me.TabPage1.Controls.Add(Me.Label1)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Size = New System.Drawing.Size(344, 198)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "General"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.mMoveCommandDown)
		Me.TabPage2.Controls.Add(Me.mMoveCommandUp)
		Me.TabPage2.Controls.Add(Me.Label2)
		Me.TabPage2.Controls.Add(Me.mEditCommand)
		Me.TabPage2.Controls.Add(Me.mRemoveCommand)
		Me.TabPage2.Controls.Add(Me.mCommands)
		Me.TabPage2.Controls.Add(Me.mAddCommand)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Size = New System.Drawing.Size(344, 198)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Commands"
		'
		'mMoveCommandDown
		'
		Me.mMoveCommandDown.Location = New System.Drawing.Point(256, 88)
		Me.mMoveCommandDown.Name = "mMoveCommandDown"
		Me.mMoveCommandDown.TabIndex = 3
		Me.mMoveCommandDown.Text = "Move &Down"
		'
		'mMoveCommandUp
		'
		Me.mMoveCommandUp.Location = New System.Drawing.Point(256, 56)
		Me.mMoveCommandUp.Name = "mMoveCommandUp"
		Me.mMoveCommandUp.TabIndex = 2
		Me.mMoveCommandUp.Text = "Move &Up"
		'
		'TimeTableEventProperties
		'
		Me.AcceptButton = Me.mOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.mCancel
		Me.ClientSize = New System.Drawing.Size(370, 272)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.mOK)
		Me.Controls.Add(Me.mCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "TimeTableEventProperties"
		Me.ShowInTaskbar = False
		Me.Text = "Event Properties"
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class

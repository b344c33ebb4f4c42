Partial Class LiveUpdate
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents ButtonBack As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Friend WithEvents Label7 As System.Windows.Forms.Label

    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ButtonFinish As System.Windows.Forms.Button

    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelSub As System.Windows.Forms.Panel
    Friend WithEvents PanelLocated As System.Windows.Forms.Panel
    Friend WithEvents PanelWelcome As System.Windows.Forms.Panel
    Friend WithEvents PanelSearching As System.Windows.Forms.Panel
    Friend WithEvents PanelFailed As System.Windows.Forms.Panel
    Friend WithEvents PanelComplete As System.Windows.Forms.Panel
    Friend WithEvents PanelNoUpdate As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ProgressBarDownload As System.Windows.Forms.ProgressBar
    Friend WithEvents PanelDownloading As System.Windows.Forms.Panel
    Friend WithEvents LabelDownloaded As System.Windows.Forms.Label
    Friend WithEvents PanelClosing As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents LabelLatestVersion As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.ButtonBack = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.PanelWelcome = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PanelSearching = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelLocated = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonFinish = New System.Windows.Forms.Button()
        Me.PanelFailed = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PanelComplete = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelSub = New System.Windows.Forms.Panel()
        Me.PanelNoUpdate = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelDownloading = New System.Windows.Forms.Panel()
        Me.LabelDownloaded = New System.Windows.Forms.Label()
        Me.ProgressBarDownload = New System.Windows.Forms.ProgressBar()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PanelClosing = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LabelLatestVersion = New System.Windows.Forms.Label()
        Me.PanelWelcome.SuspendLayout()
        Me.PanelSearching.SuspendLayout()
        Me.PanelLocated.SuspendLayout()
        Me.PanelFailed.SuspendLayout()
        Me.PanelComplete.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelNoUpdate.SuspendLayout()
        Me.PanelDownloading.SuspendLayout()
        Me.PanelClosing.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonNext
        '
        Me.ButtonNext.Location = New System.Drawing.Point(152, 160)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.TabIndex = 6
        Me.ButtonNext.Text = "&Next >"
        '
        'ButtonBack
        '
        Me.ButtonBack.Enabled = False
        Me.ButtonBack.Location = New System.Drawing.Point(72, 160)
        Me.ButtonBack.Name = "ButtonBack"
        Me.ButtonBack.TabIndex = 5
        Me.ButtonBack.Text = "< &Back"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(240, 160)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "Cancel"
        '
        'PanelWelcome
        '
        Me.PanelWelcome.BackColor = System.Drawing.SystemColors.Control
        Me.PanelWelcome.Controls.Add(Me.Label1)
        Me.PanelWelcome.Controls.Add(Me.Label2)
        Me.PanelWelcome.Controls.Add(Me.Label3)
        Me.PanelWelcome.Location = New System.Drawing.Point(352, 16)
        Me.PanelWelcome.Name = "PanelWelcome"
        Me.PanelWelcome.Size = New System.Drawing.Size(312, 128)
        Me.PanelWelcome.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Click ""Next"" to check for updates ..."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 40)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Live Update will use the internet to search for updates to your Train Trek Layout" & _
        " Simulation software."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Welcome to Live Update!"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(8, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 8)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'PanelSearching
        '
        Me.PanelSearching.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSearching.Controls.Add(Me.Label6)
        Me.PanelSearching.Controls.Add(Me.Label16)
        Me.PanelSearching.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelSearching.Location = New System.Drawing.Point(352, 152)
        Me.PanelSearching.Name = "PanelSearching"
        Me.PanelSearching.Size = New System.Drawing.Size(312, 128)
        Me.PanelSearching.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Searching ..."
        '
        'PanelLocated
        '
        Me.PanelLocated.BackColor = System.Drawing.SystemColors.Control
        Me.PanelLocated.Controls.Add(Me.LabelLatestVersion)
        Me.PanelLocated.Controls.Add(Me.Label8)
        Me.PanelLocated.Controls.Add(Me.Label9)
        Me.PanelLocated.Controls.Add(Me.Label4)
        Me.PanelLocated.Location = New System.Drawing.Point(352, 288)
        Me.PanelLocated.Name = "PanelLocated"
        Me.PanelLocated.Size = New System.Drawing.Size(312, 128)
        Me.PanelLocated.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(280, 32)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Live Update has located the following update to your Train Trek Layout Simulation" & _
        " software:"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(232, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Update located!"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Click ""Next"" to begin update ..."
        '
        'ButtonFinish
        '
        Me.ButtonFinish.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonFinish.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonFinish.Location = New System.Drawing.Point(168, 224)
        Me.ButtonFinish.Name = "ButtonFinish"
        Me.ButtonFinish.TabIndex = 8
        Me.ButtonFinish.Text = "&Finish"
        '
        'PanelFailed
        '
        Me.PanelFailed.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFailed.Controls.Add(Me.Label7)
        Me.PanelFailed.Controls.Add(Me.Label10)
        Me.PanelFailed.Location = New System.Drawing.Point(352, 424)
        Me.PanelFailed.Name = "PanelFailed"
        Me.PanelFailed.Size = New System.Drawing.Size(312, 128)
        Me.PanelFailed.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(280, 48)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Live Update could not update your Train Trek Layout Simulation software at this t" & _
        "ime. Please try again later or contact Fabrikam technical support."
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(232, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Update failed!"
        '
        'PanelComplete
        '
        Me.PanelComplete.BackColor = System.Drawing.SystemColors.Control
        Me.PanelComplete.Controls.Add(Me.Label11)
        Me.PanelComplete.Controls.Add(Me.Label12)
        Me.PanelComplete.Location = New System.Drawing.Point(672, 16)
        Me.PanelComplete.Name = "PanelComplete"
        Me.PanelComplete.Size = New System.Drawing.Size(312, 128)
        Me.PanelComplete.TabIndex = 4
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(280, 40)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Your Train Trek Layout Simulation software has been updated. You will need to res" & _
        "tart the program in order for the update to take effect."
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(232, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Update complete!"
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMain.Controls.Add(Me.ButtonCancel)
        Me.PanelMain.Controls.Add(Me.ButtonBack)
        Me.PanelMain.Controls.Add(Me.ButtonNext)
        Me.PanelMain.Controls.Add(Me.GroupBox1)
        Me.PanelMain.Controls.Add(Me.PanelSub)
        Me.PanelMain.Location = New System.Drawing.Point(16, 16)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(328, 192)
        Me.PanelMain.TabIndex = 10
        '
        'PanelSub
        '
        Me.PanelSub.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSub.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelSub.Location = New System.Drawing.Point(8, 8)
        Me.PanelSub.Name = "PanelSub"
        Me.PanelSub.Size = New System.Drawing.Size(312, 128)
        Me.PanelSub.TabIndex = 1
        Me.PanelSub.Visible = False
        '
        'PanelNoUpdate
        '
        Me.PanelNoUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.PanelNoUpdate.Controls.Add(Me.Label13)
        Me.PanelNoUpdate.Controls.Add(Me.Label5)
        Me.PanelNoUpdate.Location = New System.Drawing.Point(672, 152)
        Me.PanelNoUpdate.Name = "PanelNoUpdate"
        Me.PanelNoUpdate.Size = New System.Drawing.Size(312, 128)
        Me.PanelNoUpdate.TabIndex = 4
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 32)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(280, 32)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Your Train Trek Layout Simulation software does not require any update at this ti" & _
        "me."
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(232, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "No update required!"
        '
        'PanelDownloading
        '
        Me.PanelDownloading.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDownloading.Controls.Add(Me.LabelDownloaded)
        Me.PanelDownloading.Controls.Add(Me.ProgressBarDownload)
        Me.PanelDownloading.Controls.Add(Me.Label14)
        Me.PanelDownloading.Controls.Add(Me.Label17)
        Me.PanelDownloading.Location = New System.Drawing.Point(672, 288)
        Me.PanelDownloading.Name = "PanelDownloading"
        Me.PanelDownloading.Size = New System.Drawing.Size(312, 128)
        Me.PanelDownloading.TabIndex = 4
        '
        'LabelDownloaded
        '
        Me.LabelDownloaded.Location = New System.Drawing.Point(8, 96)
        Me.LabelDownloaded.Name = "LabelDownloaded"
        Me.LabelDownloaded.Size = New System.Drawing.Size(296, 16)
        Me.LabelDownloaded.TabIndex = 3
        Me.LabelDownloaded.Text = "0 of 0 bytes"
        '
        'ProgressBarDownload
        '
        Me.ProgressBarDownload.Location = New System.Drawing.Point(8, 72)
        Me.ProgressBarDownload.Name = "ProgressBarDownload"
        Me.ProgressBarDownload.Size = New System.Drawing.Size(296, 16)
        Me.ProgressBarDownload.TabIndex = 2
        Me.ProgressBarDownload.Value = 100
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(232, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Downloading ..."
        '
        'PanelClosing
        '
        Me.PanelClosing.BackColor = System.Drawing.SystemColors.Control
        Me.PanelClosing.Controls.Add(Me.Label15)
        Me.PanelClosing.Controls.Add(Me.Label18)
        Me.PanelClosing.Location = New System.Drawing.Point(672, 424)
        Me.PanelClosing.Name = "PanelClosing"
        Me.PanelClosing.Size = New System.Drawing.Size(312, 128)
        Me.PanelClosing.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(232, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Closing Live Update ..."
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 32)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(280, 32)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Live Update is checking for updates to your Train Trek Layout Simulation software" & _
        "."
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(280, 32)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Live Update is downloading an update to your Train Trek Layout Simulation softwar" & _
        "e."
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 32)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(280, 32)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Please wait while Live Update is being closed."
        '
        'LabelLatestVersion
        '
        Me.LabelLatestVersion.Location = New System.Drawing.Point(8, 72)
        Me.LabelLatestVersion.Name = "LabelLatestVersion"
        Me.LabelLatestVersion.Size = New System.Drawing.Size(296, 16)
        Me.LabelLatestVersion.TabIndex = 1
        Me.LabelLatestVersion.Text = "TrainTrekLS-0.0.0 (0 bytes)"
        '
        'LiveUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(1002, 567)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.ButtonFinish)
        Me.Controls.Add(Me.PanelSearching)
        Me.Controls.Add(Me.PanelLocated)
        Me.Controls.Add(Me.PanelFailed)
        Me.Controls.Add(Me.PanelComplete)
        Me.Controls.Add(Me.PanelWelcome)
        Me.Controls.Add(Me.PanelNoUpdate)
        Me.Controls.Add(Me.PanelDownloading)
        Me.Controls.Add(Me.PanelClosing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LiveUpdate"
        Me.ShowInTaskbar = False
        Me.Text = "Live Update"
        Me.PanelWelcome.ResumeLayout(False)
        Me.PanelSearching.ResumeLayout(False)
        Me.PanelLocated.ResumeLayout(False)
        Me.PanelFailed.ResumeLayout(False)
        Me.PanelComplete.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelNoUpdate.ResumeLayout(False)
        Me.PanelDownloading.ResumeLayout(False)
        Me.PanelClosing.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

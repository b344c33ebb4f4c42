' Dialog that takes a typed activation code and opens mail and web links through the shell.
' Confirming copies the text box into ActivationCode and, when ValidActivationCode returns True,
' closes with DialogResult.OK for the code that showed the form; otherwise it clears the entry and
' refocuses the box for another attempt. Each link handler starts a Process on a mailto or http
' target and discards any exception from the launch.
Partial Public Class TrialScreen
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub LinkLabelEmailActivation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEmailActivation.LinkClicked

        Try
            Dim myProcess As New Process()
            ' TrainTrekLS.ReferenceCode is concatenated into the subject line, so each activation
            ' mail carries it.
            myProcess.StartInfo.FileName = "mailto:activation@evtelor.com?subject=Train Trek Layout Simulation - Activation Code - Reference Code " & _
            TrainTrekLS.ReferenceCode
            ' The Open verb makes the shell hand the mailto target to the registered mail handler,
            ' since it names no executable.
            myProcess.StartInfo.Verb = "Open"
            myProcess.Start()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LinkLabelEmailInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEmailInfo.LinkClicked

        Try
            Dim myProcess As New Process()
            myProcess.StartInfo.FileName = "mailto:info@evtelor.com?subject=Train Trek Layout Simulation - Information"
            myProcess.StartInfo.Verb = "Open"
            myProcess.Start()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LinkLabelEvtelorDesign_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEvtelorDesign.LinkClicked

        Try
            Dim myProcess As New Process()
            myProcess.StartInfo.FileName = "http://www.evtelor.com"
            myProcess.StartInfo.Verb = "Open"
            myProcess.Start()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButtonConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConfirm.Click
        ' ActivationCode is assigned before ValidActivationCode is called.
        ActivationCode = TextBoxActivationCode.Text
        If ValidActivationCode() = True Then
            MessageBox.Show("Activation code accepted! Thank you for purchasing Train Trek Layout Simulation.", _
            "Train Trek Layout Simulation")
            ' Setting DialogResult before Close lets a ShowDialog caller read OK.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Invalid activation code! Contact activation@evtelor.com for valid activation code.", _
            "Train Trek Layout Simulation - Error")
            ' Clearing both the stored code and the box keeps a rejected value from lingering.
            ActivationCode = ""
            TextBoxActivationCode.Text = ""
            TextBoxActivationCode.Select()
        End If
    End Sub

    Private Sub TrialScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Focus starts in the code box so typing can begin at once.
        TextBoxActivationCode.Select()
    End Sub

    Private Sub ButtonTry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTry.Click

    End Sub

End Class

''' <summary>
''' Shows the splash form with the product version and closes it on a mouse press, a key press or a
''' tick of Timer1, whichever comes first; RunProgram waits on it modally before starting MainForm.
''' </summary>
Public Class SplashScreen

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Application.ProductVersion is read from the assembly's version attributes.
        VersionLabel.Text = "Version " & Application.ProductVersion
    End Sub


    Private Sub SplashScreen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Close()
    End Sub


    Private Sub SplashScreen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Close()
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Whichever closing event fires first ends the modal display, and later events have no effect.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Close()
    End Sub

    Private Sub VersionLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionLabel.Click

    End Sub
End Class

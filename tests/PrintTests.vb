<Collection("Program")>
Public Class PrintTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    ''' <summary>
    ''' The jobs the printer has taken, done or not (.ci/run sets up CUPS with its PDF printer).
    ''' </summary>
    Private Shared Function PrintJobs() As Integer
        Dim lpstat As Process = Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim jobs As String = lpstat.StandardOutput.ReadToEnd()
        lpstat.WaitForExit()
        Return jobs.Split(ChrW(10)).Count(Function(line) line.Length > 0)
    End Function

    ''' <summary>
    ''' File > Print, with OK in the print dialog; waits for the job to reach the printer.
    ''' </summary>
    Private Sub Print()
        Dim jobs As Integer = PrintJobs()
        P.CommandAsync("MenuItemFilePrint_Click", Nothing, EventArgs.Empty)
        Dim dialog As Form = ProgramFixture.WaitForForm(Function(f) f.GetType().Name = "DialogForm")
        P.Ui(Sub() CType(dialog.AcceptButton, Button).PerformClick())
        ProgramFixture.WaitUntil(Function() PrintJobs() = jobs + 1)
    End Sub

    <Fact>
    Public Sub PrintAndPreviewEachTakeTheSharedDocument()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(14, 10))
        Print()
        Dim jobs As Integer = PrintJobs()
        P.CommandAsync("MenuItemFilePrintPreview_Click", Nothing, EventArgs.Empty)
        Dim preview As PrintPreviewDialog = ProgramFixture.WaitFor(Of PrintPreviewDialog)()
        P.Pump(500)
        Dim page As Bitmap = P.Ui(Function()
                                      Dim control As PrintPreviewControl = preview.PrintPreviewControl
                                      Dim shot As New Bitmap(control.Width, control.Height)
                                      control.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                                      preview.Close()
                                      Return shot
                                  End Function)
        ' The page is white on the grey of the control, and the map is drawn inside its margins.
        Dim white As Integer = 0
        Dim drawn As Integer = 0
        For y As Integer = 0 To page.Height - 1 Step 4
            For x As Integer = 0 To page.Width - 1 Step 4
                Dim c As Color = page.GetPixel(x, y)
                If c.ToArgb() = Color.White.ToArgb() Then white += 1 Else If c.R <> c.G OrElse c.G <> c.B Then drawn += 1
            Next
        Next
        Assert.True(white > 0 AndAlso drawn > 0, white & " white, " & drawn & " drawn")
        Assert.Equal(jobs, PrintJobs())
        Print()
    End Sub
End Class

Imports System.Drawing.Printing

<Collection("Program")>
Public Class PrintTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub PreviewDrawsTheMapOnThePage()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(14, 10))
        Dim page As Bitmap = P.Ui(Function()
                                      Dim document As PrintDocument = P.Form.mPrintDocument
                                      Dim preview As New PreviewPrintController()
                                      document.PrintController = preview
                                      document.Print()
                                      document.PrintController = New StandardPrintController()
                                      Return New Bitmap(preview.GetPreviewPageInfo()(0).Image)
                                  End Function)
        ' The blank page is white; the map drawn inside its margins is not.
        Dim drawn As Integer = 0
        For y As Integer = 0 To page.Height - 1 Step 8
            For x As Integer = 0 To page.Width - 1 Step 8
                If page.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then drawn += 1
            Next
        Next
        Assert.True(drawn > 0)
    End Sub
End Class

Imports System.IO
Imports System.Net
Imports System.Threading

<Collection("Program")>
Public Class LiveUpdateTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    ''' <summary>
    ''' Serves one Version.xml through a proxy on a loopback port, as the update server does.
    ''' </summary>
    Private Function Serve(ByVal versionXml As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:18231/")
        listener.Start()
        Dim server As New Thread(Sub()
                                     Try
                                         Do
                                             Dim context As HttpListenerContext = listener.GetContext()
                                             Dim data As Byte() = Text.Encoding.UTF8.GetBytes(versionXml)
                                             If context.Request.Url.AbsolutePath <> "/liveupdate/ttls/Version.xml" Then context.Response.StatusCode = 404 Else context.Response.OutputStream.Write(data, 0, data.Length)
                                             context.Response.Close()
                                         Loop
                                     Catch ex As Exception
                                     End Try
                                 End Sub)
        server.IsBackground = True
        server.Start()
        Return listener
    End Function

    ''' <summary>
    ''' Opens the Live Update wizard, clicks Next and returns the text of the page it ends on.
    ''' </summary>
    Private Function Check() As String
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:18231/")
        Dim dialog As LiveUpdate = P.Ui(Function()
                                            Dim d As New LiveUpdate
                                            d.Show()
                                            d.ButtonNext.PerformClick()
                                            Return d
                                        End Function)
        Dim page As Control = Nothing
        ProgramFixture.WaitUntil(Function() P.Ui(Function()
                                                     For Each panel As Control In New Control() {dialog.PanelLocated, dialog.PanelNoUpdate, dialog.PanelFailed}
                                                         If panel.Visible Then page = panel
                                                     Next
                                                     Return page IsNot Nothing
                                                 End Function))
        Dim name As String = page.Name
        If page Is dialog.PanelLocated Then name &= " " & P.Ui(Function() dialog.LabelLatestVersion.Text)
        P.Ui(Sub() dialog.Close())
        Return name
    End Function

    <Fact>
    Public Sub CheckTellsANewerVersionFromTheSameOne()
        ' MainForm wrote the running version to Version.xml when it loaded.
        Dim current As String = File.ReadAllText("Version.xml")
        Dim newer As String = current.Replace("<BuildVersion>0<", "<BuildVersion>1<")
        Using listener As HttpListener = Serve(newer)
            Assert.StartsWith("PanelLocated TrainTrekLS-1.0.1.0 (", Check())
        End Using
        Using listener As HttpListener = Serve(current)
            Assert.Equal("PanelNoUpdate", Check())
        End Using
    End Sub

    <Fact>
    Public Sub CheckWithoutServerFails()
        Assert.Equal("PanelFailed", Check())
    End Sub
End Class

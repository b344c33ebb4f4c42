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
    ''' Serves one Version.xml, and the running program as the new exe, through a proxy on a
    ''' loopback port, as the update server does.
    ''' </summary>
    Private Function Serve(ByVal versionXml As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:18231/")
        listener.Start()
        Dim server As New Thread(Sub()
                                     Try
                                         Do
                                             Dim context As HttpListenerContext = listener.GetContext()
                                             Dim data As Byte() = Nothing
                                             Select Case context.Request.Url.AbsolutePath
                                                 Case "/liveupdate/ttls/Version.xml" : data = Text.Encoding.UTF8.GetBytes(versionXml)
                                                 Case "/liveupdate/ttls/TrainTrekLS.exe" : data = File.ReadAllBytes("TrainTrekLS.exe")
                                                 Case Else : context.Response.StatusCode = 404
                                             End Select
                                             If data IsNot Nothing Then
                                                 context.Response.ContentLength64 = data.Length
                                                 context.Response.OutputStream.Write(data, 0, data.Length)
                                             End If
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
    ''' Opens the Live Update wizard, clicks Next (and Next again on a located update when
    ''' download is set) and returns the text of the page it ends on.
    ''' </summary>
    Private Function Check(Optional ByVal download As Boolean = False) As String
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:18231/")
        Dim dialog As LiveUpdate = P.Ui(Function()
                                            Dim d As New LiveUpdate
                                            d.Show()
                                            d.ButtonNext.PerformClick()
                                            Return d
                                        End Function)
        Dim page As Control = Landing(dialog.PanelLocated, dialog.PanelNoUpdate, dialog.PanelFailed)
        If download AndAlso page Is dialog.PanelLocated Then
            P.Ui(Sub() dialog.ButtonNext.PerformClick())
            page = Landing(dialog.PanelComplete, dialog.PanelFailed)
        End If
        Dim name As String = page.Name
        If page Is dialog.PanelLocated Then name &= " " & P.Ui(Function() dialog.LabelLatestVersion.Text)
        P.Ui(Sub() dialog.Close())
        Return name
    End Function

    ''' <summary>
    ''' Waits until one of the wizard's pages is shown, and returns it.
    ''' </summary>
    Private Function Landing(ParamArray pages As Control()) As Control
        Dim page As Control = Nothing
        ProgramFixture.WaitUntil(Function() P.Ui(Function()
                                                     page = pages.FirstOrDefault(Function(panel) panel.Visible)
                                                     Return page IsNot Nothing
                                                 End Function))
        Return page
    End Function

    <Fact>
    Public Sub CheckTellsANewerVersionFromTheSameOne()
        ' MainForm wrote the running version to Version.xml when it loaded.
        Dim current As String = File.ReadAllText("Version.xml")
        Dim newer As String = current.Replace("<BuildVersion>0<", "<BuildVersion>1<")
        Dim size As Long = New FileInfo("TrainTrekLS.exe").Length
        Using listener As HttpListener = Serve(newer)
            ' A check that kept its response would hold one of the client's two connections to
            ' the host, and the third request would wait for ever.
            For i As Integer = 1 To 3
                Assert.StartsWith("PanelLocated TrainTrekLS-1.0.1.0 (", Check())
            Next
            ' A longer download left from an earlier try is written over.
            File.WriteAllBytes("LiveUpdate.dat", New Byte(CInt(size) + 1000) {})
            Assert.Equal("PanelComplete", Check(True))
        End Using
        ' Closing on the complete page put the download (the same bytes) in place of the exe.
        Assert.Equal(size, New FileInfo("TrainTrekLS.exe").Length)
        For Each backup As String In Directory.GetFiles(".", "TrainTrekLS-*.exe")
            File.Delete(backup)
        Next
        ' Major version 128 is newer too; a download shorter than the version file gives fails.
        Using listener As HttpListener = Serve(current.Replace("<MajorVersion>1<", "<MajorVersion>128<").Replace("<FileSize>" & size, "<FileSize>" & (size + 1)))
            Assert.StartsWith("PanelLocated TrainTrekLS-128.0.0.0 (", Check())
            Assert.Equal("PanelFailed", Check(True))
        End Using
        Assert.Empty(Directory.GetFiles(".", "TrainTrekLS-*.exe"))
        Using listener As HttpListener = Serve(current)
            Assert.Equal("PanelNoUpdate", Check())
        End Using
    End Sub

    <Fact>
    Public Sub CheckWithoutServerFails()
        Assert.Equal("PanelFailed", Check())
    End Sub
End Class

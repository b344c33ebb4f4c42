' Stand-in for the vendor's live update server, which cannot be had here. It serves the files of a
' folder over HTTP on a loopback port: a request's path (/liveupdate/ttls/Version.xml) names a file
' under the folder, and what is not there gets 404. The program reaches it through the http_proxy
' environment variable, which Mono's WebRequest honours, so the URLs in LiveUpdate.vb stay.
'   usage: mono UpdateServer.exe FOLDER [PORT, default 8080]
Imports System.IO
Imports System.Net

Module UpdateServer
    Sub Main(ByVal args As String())
        Dim folder As String = Path.GetFullPath(args(0))
        Dim port As String = If(args.Length > 1, args(1), "8080")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Console.WriteLine("Serving " & folder & " on port " & port)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim file As String = Path.Combine(folder, Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c))
            If IO.File.Exists(file) Then
                Dim data As Byte() = IO.File.ReadAllBytes(file)
                context.Response.ContentLength64 = data.Length
                context.Response.OutputStream.Write(data, 0, data.Length)
                Console.WriteLine("200 " & context.Request.Url.ToString())
            Else
                context.Response.StatusCode = 404
                Console.WriteLine("404 " & context.Request.Url.ToString())
            End If
            context.Response.Close()
        Loop
    End Sub
End Module

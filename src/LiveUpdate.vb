Imports System.Xml.Serialization
Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' Wizard form that checks for a newer build of the program's executable, downloads it to a
''' temporary file, and swaps it in when the form closes. One panel is shown per state. The slow
''' network and file work runs on a worker thread, which sends every page change back to the UI
''' thread.
''' </summary>
Public Class LiveUpdate

    Private Const PRODUCT_NAME As String = "TrainTrekLS"
    ''' <summary>
    ''' This is a relative path, so it resolves against the process's current directory. That
    ''' directory holds the running executable, the download and the backup.
    ''' </summary>
    Private Const FILE_NAME As String = "TrainTrekLS.exe"
    ''' <summary>
    ''' The download is written here and stays under this name until the Closing handler either
    ''' renames it into place or deletes it.
    ''' </summary>
    Private Const TEMP_NAME As String = "LiveUpdate.dat"

    ''' <summary>
    ''' The two base URLs are tried in this order by GetLatestVersion. Whichever one answers is kept
    ''' in m_urlPath, and the executable is later downloaded from that same base.
    ''' </summary>
    Private Shared URL_PATH_1 As String = "http://www.vendor.example/liveupdate/ttls"
    Private Shared URL_PATH_2 As String = "http://home.mirror.example/~user/liveupdate/ttls"

    ''' <summary>
    ''' Each Enter*State method sets m_state only after rebuilding its page. The button handlers and
    ''' the Closing handler then act on that value.
    ''' </summary>
    Private Enum STATE_ENUM
        WELCOME
        SEARCHING
        LOCATED
        FAILURE
        DOWNLOADING
        COMPLETE
        NO_UPDATE
        CLOSING
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' This is written only by the Enter*State methods, which run on the UI thread. It is read by
    ''' ButtonNext_Click, ButtonBack_Click, EnterFailureState and LiveUpdate_Closing.
    ''' </summary>
    Private m_state As STATE_ENUM = STATE_ENUM.WELCOME
    ''' <summary>
    ''' This holds the most recently started worker, which KillThread aborts when the form closes.
    ''' It stays Nothing if Next was never clicked.
    ''' </summary>
    Private m_thread As Threading.Thread

    ''' <summary>
    ''' These are Shared so that CreateCurrentVersion can fill and serialize them without a form
    ''' instance. Every form instance sees the same values.
    ''' </summary>
    Private Shared m_currentVersion As New Version ' current version
    Private Shared m_latestVersion As New Version ' latest version
    ''' <summary>
    ''' This is Nothing when neither server answered the last version check. DownloadThread tests
    ''' for that before it builds a request.
    ''' </summary>
    Private Shared m_urlPath As String ' URL path

    ''' <summary>
    ''' Every Enter*State method calls this first, so each page only has to switch on the panel and
    ''' buttons it needs.
    ''' </summary>
    Private Sub HideAll()
        PanelWelcome.Visible = False
        PanelSearching.Visible = False
        PanelLocated.Visible = False
        PanelDownloading.Visible = False
        PanelFailed.Visible = False
        PanelComplete.Visible = False
        PanelNoUpdate.Visible = False
        PanelClosing.Visible = False

        ButtonBack.Visible = False
        ButtonNext.Visible = False
        ButtonFinish.Visible = False
        ButtonCancel.Visible = False

        ButtonBack.Enabled = False
        ButtonNext.Enabled = False
        ButtonFinish.Enabled = False
        ButtonCancel.Enabled = False

    End Sub

    Private Sub EnterWelcomeState()
        HideAll()

        PanelWelcome.Visible = True

        ButtonBack.Visible = True
        ButtonNext.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonNext.Enabled = True
        ButtonCancel.Enabled = True

        ButtonNext.Select()
        m_state = STATE_ENUM.WELCOME
        Me.Refresh()
    End Sub

    Private Sub EnterSearchingState()
        HideAll()

        PanelSearching.Visible = True

        ButtonBack.Visible = True
        ButtonNext.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonNext.Enabled = False
        ButtonCancel.Enabled = True

        ButtonCancel.Select()
        m_state = STATE_ENUM.SEARCHING
        Me.Refresh()
    End Sub

    Private Sub EnterDownloadingState()
        HideAll()

        PanelDownloading.Visible = True

        ButtonBack.Visible = True
        ButtonNext.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonNext.Enabled = False
        ButtonCancel.Enabled = True

        ButtonCancel.Select()
        m_state = STATE_ENUM.DOWNLOADING
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returning here lets a failure posted by a worker that is being aborted during close leave
    ''' the closing page in place.
    ''' </summary>
    Private Sub EnterFailureState()
        If m_state = STATE_ENUM.CLOSING Then
            Return
        End If

        HideAll()

        PanelFailed.Visible = True

        ButtonBack.Visible = True
        ButtonFinish.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonFinish.Enabled = True
        ButtonCancel.Enabled = False

        ButtonFinish.Select()
        m_state = STATE_ENUM.FAILURE
        Me.Refresh()
    End Sub

    Private Sub EnterLocatedState()
        HideAll()

        ' m_latestVersion was filled by SearchThread before it posted this method, so the label
        ' shows the server's version and size.
        LabelLatestVersion.Text = PRODUCT_NAME + "-" + m_latestVersion.GetVersionString + " (" + m_latestVersion.FileSize.ToString + " bytes)"

        PanelLocated.Visible = True

        ButtonBack.Visible = True
        ButtonNext.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = True
        ButtonNext.Enabled = True
        ButtonCancel.Enabled = True

        ButtonNext.Select()
        m_state = STATE_ENUM.LOCATED
        Me.Refresh()
    End Sub

    Private Sub EnterNoUpdateState()
        HideAll()

        PanelNoUpdate.Visible = True

        ButtonBack.Visible = True
        ButtonFinish.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonFinish.Enabled = True
        ButtonCancel.Enabled = False

        ButtonFinish.Select()
        m_state = STATE_ENUM.NO_UPDATE
        Me.Refresh()
    End Sub

    Private Sub EnterCompleteState()
        HideAll()

        PanelComplete.Visible = True

        ButtonBack.Visible = True
        ButtonFinish.Visible = True
        ButtonCancel.Visible = True

        ButtonBack.Enabled = False
        ButtonFinish.Enabled = True
        ButtonCancel.Enabled = False

        ButtonFinish.Select()
        m_state = STATE_ENUM.COMPLETE
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The buttons stay disabled from HideAll, so nothing on the closing page can be clicked.
    ''' </summary>
    Private Sub EnterClosingState()
        HideAll()

        PanelClosing.Visible = True


        ButtonBack.Visible = True
        ButtonFinish.Visible = True
        ButtonCancel.Visible = True

        m_state = STATE_ENUM.CLOSING
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Only the Welcome and Located pages have Next enabled. Each click starts a new worker and
    ''' replaces m_thread.
    ''' </summary>
    Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        Select Case m_state
            Case STATE_ENUM.WELCOME
                m_thread = New Threading.Thread(New Threading.ThreadStart(AddressOf SearchThread))
                m_thread.Name = "SearchThread"
                m_thread.Start()
            Case STATE_ENUM.LOCATED
                m_thread = New Threading.Thread(New Threading.ThreadStart(AddressOf DownloadThread))
                m_thread.Name = "DownloadThread"
                m_thread.Start()
        End Select
    End Sub

    ''' <summary>
    ''' Writes Version.xml in the current directory to describe the local executable. This is the
    ''' same Version format that GetLatestVersion deserializes from the server. The empty prefix
    ''' mapping keeps the default xmlns attributes off the root element. Any error is only written
    ''' to the console.
    ''' </summary>
    Public Shared Sub CreateCurrentVersion()
        Try
            ' get current version
            GetCurrentVersion()

            ' create serializer
            Dim ns As XmlSerializerNamespaces
            Dim writer As New StreamWriter("Version.xml")
            Dim serializer As New XmlSerializer(GetType(Version))
            ns = New XmlSerializerNamespaces()
            ns.Add("", "")
            serializer.Serialize(writer, m_currentVersion, ns)  ' serialize object
            writer.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both FileInfo.Length and GetVersionInfo throw if the executable is missing. SearchThread
    ''' catches that and shows the failure page.
    ''' </summary>
    Private Shared Sub GetCurrentVersion()
        ' set file information
        Dim fi As New FileInfo(FILE_NAME)
        m_currentVersion.FileName = FILE_NAME
        m_currentVersion.FileSize = fi.Length

        ' set product version information
        Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(FILE_NAME)
        m_currentVersion.MajorVersion = vi.ProductMajorPart
        m_currentVersion.MinorVersion = vi.ProductMinorPart
        m_currentVersion.BuildVersion = vi.ProductBuildPart
        m_currentVersion.PrivateVersion = vi.ProductPrivatePart
    End Sub

    ''' <summary>
    ''' If both servers fail, response is still Nothing. GetResponseStream then throws inside the
    ''' second Try, and m_latestVersion keeps the fresh empty Version.
    ''' </summary>
    Private Shared Sub GetLatestVersion()
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As StreamReader

        ' get latest version; a failed check leaves no version from an earlier one
        m_latestVersion = New Version
        Try
            m_urlPath = URL_PATH_1
            Console.WriteLine("Checking latest version at " + m_urlPath + " ...")
            request = DirectCast(WebRequest.Create(m_urlPath + "/Version.xml"), HttpWebRequest)
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch e As Exception
            Console.WriteLine(e.Message)
            Try
                m_urlPath = URL_PATH_2
                Console.WriteLine("Checking latest version at " + m_urlPath + " ...")
                request = DirectCast(WebRequest.Create(m_urlPath + "/Version.xml"), HttpWebRequest)
                response = DirectCast(request.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                m_urlPath = Nothing
                Console.WriteLine(ex.Message)
            End Try
        End Try

        ' deserialize object (ie read the XML file)
        Try
            reader = New StreamReader(response.GetResponseStream())
            Dim serializer As New XmlSerializer(GetType(Version))
            Dim settings As New System.Xml.XmlReaderSettings()
            ' Prohibiting DTDs and clearing the resolver stops the downloaded XML from pulling in
            ' external entities.
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            m_latestVersion = DirectCast(serializer.Deserialize(System.Xml.XmlReader.Create(reader, settings)), Version)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            ' An open response holds one of the two connections a client may have to the host.
            If response IsNot Nothing Then response.Close()
        End Try
    End Sub

    ''' <summary>
    ''' All sub-panels are stacked at one spot inside PanelMain, and only one is visible at a time.
    ''' Finish sits exactly over Next, so the two appear to swap.
    ''' </summary>
    Private Sub LiveUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set parent panel for sub-panels
        PanelWelcome.Parent = PanelMain
        PanelSearching.Parent = PanelMain
        PanelLocated.Parent = PanelMain
        PanelDownloading.Parent = PanelMain
        PanelFailed.Parent = PanelMain
        PanelComplete.Parent = PanelMain
        PanelNoUpdate.Parent = PanelMain
        PanelClosing.Parent = PanelMain
        ButtonFinish.Parent = PanelMain

        ' set location of sub-panels and finish button
        PanelWelcome.Location = PanelSub.Location
        PanelSearching.Location = PanelSub.Location
        PanelLocated.Location = PanelSub.Location
        PanelDownloading.Location = PanelSub.Location
        PanelFailed.Location = PanelSub.Location
        PanelComplete.Location = PanelSub.Location
        PanelNoUpdate.Location = PanelSub.Location
        PanelClosing.Location = PanelSub.Location
        ButtonFinish.Location = ButtonNext.Location

        ' set size of form
        Me.ClientSize = PanelMain.Size

        ' set location of main panel
        PanelMain.Location = New Point(0, 0)

        ' enter welcome state
        EnterWelcomeState()
    End Sub

    ''' <summary>
    ''' Back only leads from the Located page to Welcome. In every other state the button is
    ''' disabled and this does nothing.
    ''' </summary>
    Private Sub ButtonBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBack.Click
        Select Case m_state
            Case STATE_ENUM.LOCATED
                EnterWelcomeState()
        End Select
    End Sub

    Private Sub SearchThread()
        Try
            ' enter searching state (the form's controls are changed on the UI thread only)
            BeginInvoke(New MethodInvoker(AddressOf EnterSearchingState))

            ' get the current version
            GetCurrentVersion()

            ' get the latest version
            GetLatestVersion()

            Dim isUpdateNeeded As Boolean = False

            ' test if the file names are identical
            If m_latestVersion.FileName.Equals(FILE_NAME) Then

                ' build the current and latest version numbers, compared part by part
                Dim currVersionNumber As New System.Version(m_currentVersion.MajorVersion, m_currentVersion.MinorVersion, m_currentVersion.BuildVersion, m_currentVersion.PrivateVersion)
                ' System.Version rejects negative parts with ArgumentOutOfRangeException. The
                ' Catch below turns that into the failure page.
                Dim latestVersionNumber As New System.Version(m_latestVersion.MajorVersion, m_latestVersion.MinorVersion, m_latestVersion.BuildVersion, m_latestVersion.PrivateVersion)

                ' test if the latest version number is greater than the current version number
                If latestVersionNumber > currVersionNumber Then

                    ' the latest version is greater than the current version
                    isUpdateNeeded = True
                End If
            End If

            ' test if update is needed
            If isUpdateNeeded Then
                BeginInvoke(New MethodInvoker(AddressOf EnterLocatedState))
            Else
                BeginInvoke(New MethodInvoker(AddressOf EnterNoUpdateState))
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            BeginInvoke(New MethodInvoker(AddressOf EnterFailureState))
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the executable from the same base URL that supplied Version.xml. It needs a prior
    ''' successful search in this process, because it relies on m_urlPath and m_latestVersion.
    ''' </summary>
    Private Sub DownloadThread()
        ' make sure there is a URL path
        If m_urlPath Is Nothing Then
            BeginInvoke(New MethodInvoker(AddressOf EnterFailureState))
            Return
        End If

        Dim fs As FileStream = Nothing
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As BinaryReader
        Dim writer As BinaryWriter
        Dim bytes As Byte()
        Dim numBytesSoFar As Integer

        Try
            ' initialize 
            numBytesSoFar = 0
            ' Invoke blocks until the UI thread has reset the bar and label, so stale figures from
            ' an earlier attempt are not shown.
            Invoke(New MethodInvoker(Sub() ShowProgress(0)))

            ' enter downloading state
            BeginInvoke(New MethodInvoker(AddressOf EnterDownloadingState))

            ' retrieve latest version 
            Console.WriteLine("Downloading latest version from " + m_urlPath + " ...")
            request = DirectCast(WebRequest.Create(m_urlPath + "/" + FILE_NAME), HttpWebRequest)
            response = DirectCast(request.GetResponse(), HttpWebResponse)

            ' create stream
            fs = New FileStream(TEMP_NAME, FileMode.Create)
            reader = New BinaryReader(response.GetResponseStream)
            writer = New BinaryWriter(fs)

            ' ReadBytes returns fewer than 1024 bytes near the end and an empty array at end of
            ' stream. The last pass therefore writes and reports zero bytes before the loop ends.
            Do
                ' read 1k bytes at a time from the server and write them to the hard disk
                bytes = reader.ReadBytes(1024)
                writer.Write(bytes)
                numBytesSoFar += bytes.Length
                ' Invoke waits, so a progress value the bar refuses still ends in the failure page.
                Invoke(New MethodInvoker(Sub() ShowProgress(numBytesSoFar)))
            Loop While bytes.Length <> 0 ' until end of read

            ' close streams
            writer.Close()
            reader.Close()

            ' a download of another size than the version file gives is not put in place
            If numBytesSoFar <> m_latestVersion.FileSize Then
                Throw New IOException("Downloaded " + numBytesSoFar.ToString + " of " + m_latestVersion.FileSize.ToString + " bytes")
            End If

            ' enter complete state
            BeginInvoke(New MethodInvoker(AddressOf EnterCompleteState))
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' the temp file and the connection are let go, so the temp file can be deleted
            If fs IsNot Nothing Then fs.Close()
            If response IsNot Nothing Then response.Close()
            BeginInvoke(New MethodInvoker(AddressOf EnterFailureState))
        End Try
    End Sub

    ''' <summary>
    ''' The percentage is 100 times the bytes so far divided by the expected size, computed in
    ''' floating point and rounded by CInt. For example, 512 of 2048 gives 25. A FileSize of zero
    ''' makes the quotient NaN or infinite, and CInt then throws OverflowException.
    ''' </summary>
    Private Sub ShowProgress(ByVal numBytesSoFar As Integer)
        ProgressBarDownload.Value = CInt(100 * numBytesSoFar / m_latestVersion.FileSize)
        LabelDownloaded.Text = numBytesSoFar.ToString + " of " + m_latestVersion.FileSize.ToString + " bytes"
    End Sub

    ''' <summary>
    ''' Aborts the worker and waits for it to finish. Any exception is only logged, including the
    ''' NullReferenceException when no worker was ever started.
    ''' </summary>
    Private Sub KillThread()
        ' abort the thread
        Try
            m_thread.Abort()
            m_thread.Join()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        ' collect any garbage
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The order matters here. Entering the closing state first makes any failure posted by the
    ''' aborted worker a no-op. Killing the worker next lets DownloadThread's Catch close the
    ''' temporary file before it is deleted or renamed.
    ''' </summary>
    Private Sub LiveUpdate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If m_state = STATE_ENUM.COMPLETE Then
            EnterClosingState()
            KillThread()

            ' create backup file name
            Dim BACKUP_NAME As String = PRODUCT_NAME + "-" + m_currentVersion.GetVersionString + ".exe"

            ' delete backup file name (if it exists)
            Try
                ' Each file step has its own Try, so a missing backup does not stop the rename
                ' that follows. A failed rename only logs, and the next step still runs.
                Kill(BACKUP_NAME)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

            ' rename existing file (which is in use) to backup file name
            Try
                Rename(FILE_NAME, BACKUP_NAME)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try

            ' rename new file (downloaded from internet) to existing file name
            Try
                ' This succeeds only if the executable has already moved away. Otherwise the
                ' download remains under TEMP_NAME.
                Rename(TEMP_NAME, FILE_NAME)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        Else
            EnterClosingState()
            KillThread()

            ' delete temp file
            Try
                ' On every path except Complete, any partial or rejected download is removed. A
                ' missing file only logs a message.
                Kill(TEMP_NAME)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End If
    End Sub
End Class

' Holds program-wide shared state, namely debug switches, one DataLink and the current Layout, and
' keeps user settings in the current user's registry under a fixed application key split into
' named sections. Every setting goes through ReadKey and WriteKey, which open a section with
' OpenKey and close it again on each call, so no registry handle stays open between calls. Reads
' fall back to a given default when the section or value is missing, and writes create the section
' the first time it is needed. The recent-files list is stored as values named "0" to "9" in the
' RecentFiles section.
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32.RegistryKey
Imports Microsoft.Win32.RegistryValueKind

Public Class [Global]
    ' Constants
    Private Const mApplicationKey As String = "Software\\Evtelor Design\\Train Trek LS\\1.0" ' Defines the application in the registry

    ' Fields
    Private Shared mDebugDataLink As Boolean = True
    Private Shared mDebugDataLinkVerbose As Boolean = False
    Private Shared mDebugSaveLoad As Boolean = False
    ''' <summary>
    ''' Created once when the class is first used and exposed only through a read-only property, so
    ''' every caller shares this one DataLink for the life of the program.
    ''' </summary>
    Private Shared mDataLink As New DataLink()
    ''' <summary>
    ''' Unlike DataLink, this can be replaced through the Layout property setter, so callers should
    ''' read Global.Layout each time rather than keep an old reference.
    ''' </summary>
    Private Shared mLayout As New Layout

    ' Properties
    Public Shared Property DebugDataLink() As Boolean
        Get
            Return mDebugDataLink
        End Get
        Set(ByVal Value As Boolean)
            mDebugDataLink = Value
        End Set
    End Property
    Public Shared Property DebugDataLinkVerbose() As Boolean
        Get
            Return mDebugDataLinkVerbose
        End Get
        Set(ByVal Value As Boolean)
            mDebugDataLinkVerbose = Value
        End Set
    End Property
    Public Shared Property DebugSaveLoad() As Boolean
        Get
            Return mDebugSaveLoad
        End Get
        Set(ByVal Value As Boolean)
            mDebugSaveLoad = Value
        End Set
    End Property
    Public Shared ReadOnly Property DataLink() As DataLink
        Get
            Return mDataLink
        End Get
    End Property
    Public Shared Property Layout() As Layout
        Get
            Return mLayout
        End Get
        Set(ByVal Value As Layout)
            mLayout = Value
        End Set
    End Property

    ' Private Methods
    Private Shared Function OpenKey(ByVal section As String, ByVal writeable As Boolean) As Microsoft.Win32.RegistryKey
        ' The section is appended as a subkey of the application key, so each section is its own
        ' registry key under the current user.
        Dim key As String = mApplicationKey + "\\" + section
        OpenKey = CurrentUser.OpenSubKey(key, writeable)
        If OpenKey Is Nothing Then
            If writeable Then
                ' Only a writable open creates a missing key; a read-only open returns Nothing,
                ' which ReadKey treats as "use the default".
                OpenKey = CurrentUser.CreateSubKey(key)
            End If
        End If
    End Function
    Private Shared Function ReadKey(ByVal section As String, ByVal name As String, ByVal defaultValue As Object) As Object
        ' The default is set first so it is returned both when the section key is missing and when
        ' the named value is absent.
        ReadKey = defaultValue
        Dim key As Microsoft.Win32.RegistryKey = OpenKey(section, False)
        If key IsNot Nothing Then
            ReadKey = key.GetValue(name, defaultValue)
            key.Close()
        End If
    End Function
    Private Shared Sub WriteKey(ByVal section As String, ByVal name As String, ByVal value As Object)
        Dim key As Microsoft.Win32.RegistryKey = OpenKey(section, True)
        If key IsNot Nothing Then
            ' SetValue picks the registry kind from the runtime type, so the Integer settings are
            ' stored as DWORD values and the recent-file names as strings.
            key.SetValue(name, value)
            key.Close()
        End If
    End Sub

    ' Public Methods - MRU List Storage
    Public Shared Function GetMRU(ByVal index As Integer) As String
        ' Returns Nothing for a slot that was never written, which AddMRU relies on.
        Return ReadKey("RecentFiles", index.ToString, Nothing)
    End Function
    Public Shared Sub SetMRU(ByVal index As Integer, ByVal s As String)
        ' Nothing is never written, so a slot whose new entry is Nothing keeps whatever value it
        ' already had in the registry.
        If s Is Nothing Then
            Exit Sub
        End If
        WriteKey("RecentFiles", index.ToString, s)
    End Sub
    Public Shared Sub AddMRU(ByVal s As String)
        ' Builds the new list in memory with the added name first, then copies the old entries
        ' after it, skipping any match so a name never appears twice.
        Dim values(9) As String
        Dim count As Integer = 1
        values(0) = s
        For slot As Integer = 0 To 9
            Dim test As String = GetMRU(slot)
            ' Example: slots hold A, B, C and the rest are Nothing; AddMRU("B") gives B, A, C,
            ' because slot 1 matches and is skipped. With ten distinct names and a new one, count
            ' reaches 10 before slot 9 is copied, so the oldest entry drops off.
            If String.Compare(s, test) <> 0 AndAlso count < 10 Then
                values(count) = test
                count += 1
            End If
        Next
        For slot As Integer = 0 To 9
            SetMRU(slot, values(slot))
        Next
    End Sub

    ' Public Methods - Data Link Storage
    Public Shared Property SerialPort() As Integer
        Get
            ' Each delay and port setting is read through CType, so a stored value that cannot
            ' convert to Integer raises an exception instead of falling back to the default.
            Return CType(ReadKey("Interface", "SerialPort", 1), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "SerialPort", Value)
        End Set
    End Property
    Public Shared Property CharacterDelay() As Integer
        Get
            Return CType(ReadKey("Interface", "CharacterDelay", 5), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "CharacterDelay", Value)
        End Set
    End Property
    Public Shared Property CommandDelay() As Integer
        Get
            Return CType(ReadKey("Interface", "CommandDelay", 0), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "CommandDelay", Value)
        End Set
    End Property
    Public Shared Property PowerOnDelay() As Integer
        Get
            Return CType(ReadKey("Interface", "PowerOnDelay", 0), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "PowerOnDelay", Value)
        End Set
    End Property
    Public Shared Property SolenoidDelay() As Integer
        Get
            ' Defaults when nothing is stored: serial port 1, character delay 5, solenoid delay
            ' 100, and 0 for the command, power-on and recharge delays.
            Return CType(ReadKey("Interface", "SolenoidDelay", 100), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "SolenoidDelay", Value)
        End Set
    End Property
    Public Shared Property RechargeDelay() As Integer
        Get
            Return CType(ReadKey("Interface", "RechargeDelay", 0), Integer)
        End Get
        Set(ByVal Value As Integer)
            WriteKey("Interface", "RechargeDelay", Value)
        End Set
    End Property
End Class

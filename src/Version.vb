''' <summary>
''' Holds a file name, a file size and four integer version parts, and builds a dotted version
''' string from those four parts; the name and size are stored but play no part in that string.
''' </summary>
Public Class Version
#Region "Private Fields"
    Private m_fileName As String
    Private m_fileSize As Long = 0
    Private m_majorVersion As Integer
    Private m_minorVersion As Integer = 0
    Private m_buildVersion As Integer = 0
    Private m_privateVersion As Integer = 0
#End Region

#Region "Public Properties"
    Public Property FileName() As String
        Get
            ' Each getter returns its value by assigning to the property name.
            FileName = m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property

    Public Property FileSize() As Long
        Get
            FileSize = m_fileSize
        End Get
        Set(ByVal Value As Long)
            m_fileSize = Value
        End Set
    End Property

    ''' <summary>
    ''' None of the version setters check their value, so a negative part appears in the string with
    ''' its minus sign.
    ''' </summary>
    Public Property MajorVersion() As Integer
        Get
            MajorVersion = m_majorVersion
        End Get
        Set(ByVal Value As Integer)
            m_majorVersion = Value
        End Set
    End Property

    Public Property MinorVersion() As Integer
        Get
            MinorVersion = m_minorVersion
        End Get
        Set(ByVal Value As Integer)
            m_minorVersion = Value
        End Set
    End Property

    Public Property BuildVersion() As Integer
        Get
            BuildVersion = m_buildVersion
        End Get
        Set(ByVal Value As Integer)
            m_buildVersion = Value
        End Set
    End Property

    Public Property PrivateVersion() As Integer
        Get
            PrivateVersion = m_privateVersion
        End Get
        Set(ByVal Value As Integer)
            m_privateVersion = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Function GetVersionString() As String
        GetVersionString = Me.MajorVersion.ToString & "." & _
                           Me.MinorVersion.ToString & "." & _
                           Me.BuildVersion.ToString & "." & _
                           Me.PrivateVersion.ToString
    End Function
#End Region
End Class

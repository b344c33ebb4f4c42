' Stand-in for the outside serial port class that DataLink uses (not the original library). It
' holds only the members DataLink calls. Port N is the device file "COM" & N in the working folder,
' such as one end of a pty pair made by socat; bytes go both ways as Latin-1, byte for byte.
Imports System.IO
Imports System.Threading

Public Class Rs232

    Public Enum DataParity
        Parity_None = 0
    End Enum

    Public Enum DataStopBit
        StopBit_2 = 2
    End Enum

    Private Shared ReadOnly mEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
    ' Reading and writing use a stream each, since the reader thread blocks in Read while
    ' DataLink writes.
    Private mStream As FileStream
    Private mReadStream As FileStream
    ' Filled by the reader thread; Open empties it, so a reader left over from an earlier open
    ' still hands its bytes to the current one.
    Private ReadOnly mReceived As New System.Collections.Generic.Queue(Of Byte)
    Private mInputStream As Byte() = New Byte() {}

    Public Property Timeout As Integer = 1000
    Public Property Dtr As Boolean
    Public Property Rts As Boolean

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return mStream IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property InputStream() As Byte()
        Get
            Return mInputStream
        End Get
    End Property

    Public Sub Open(ByVal port As Integer, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal parity As DataParity, ByVal stopBits As DataStopBit, ByVal bufferSize As Integer)
        Close()
        SyncLock mReceived
            mReceived.Clear()
        End SyncLock
        mStream = New FileStream("COM" & port.ToString, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, bufferSize)
        Dim stream As New FileStream("COM" & port.ToString, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, bufferSize)
        mReadStream = stream
        Dim reader As New Thread(Sub() ReadLoop(stream))
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub ReadLoop(ByVal stream As FileStream)
        Dim buffer(255) As Byte
        Try
            Do
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                If count <= 0 Then Exit Do
                SyncLock mReceived
                    For i As Integer = 0 To count - 1
                        mReceived.Enqueue(buffer(i))
                    Next
                    Monitor.PulseAll(mReceived)
                End SyncLock
            Loop
        Catch ex As Exception
            ' The port was closed.
        End Try
    End Sub

    Public Sub Write(ByVal data As String)
        If mStream Is Nothing Then Throw New IOException("Port is not open.")
        Dim bytes As Byte() = mEncoding.GetBytes(data)
        mStream.Write(bytes, 0, bytes.Length)
        mStream.Flush()
    End Sub

    ''' <summary>
    ''' Reads count bytes into InputStream, or throws when they have not all come within Timeout.
    ''' </summary>
    Public Sub Read(ByVal count As Integer)
        If mStream Is Nothing Then Throw New IOException("Port is not open.")
        Dim deadline As DateTime = DateTime.Now.AddMilliseconds(Timeout)
        SyncLock mReceived
            While mReceived.Count < count
                Dim left As Integer = CInt(deadline.Subtract(DateTime.Now).TotalMilliseconds)
                If left <= 0 OrElse Not Monitor.Wait(mReceived, left) AndAlso mReceived.Count < count Then
                    Throw New IOException("Read timed out.")
                End If
            End While
            Dim data(count - 1) As Byte
            For i As Integer = 0 To count - 1
                data(i) = mReceived.Dequeue()
            Next
            mInputStream = data
        End SyncLock
    End Sub

    Public Sub Close()
        If mStream Is Nothing Then Exit Sub
        Try
            mStream.Close()
            mReadStream.Close()
        Catch ex As Exception
        End Try
        mStream = Nothing
    End Sub

End Class

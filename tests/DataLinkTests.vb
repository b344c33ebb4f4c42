Imports System.Collections.Generic
Imports System.IO
Imports System.Threading

<Collection("Program")>
Public Class DataLinkTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    ''' <summary>
    ''' Plays the controller on the far end of a pty pair: records what it reads and answers each
    ''' sensor module query with the current reply.
    ''' </summary>
    Private Class ControllerEnd
        ''' <summary>
        ''' Every byte read from the pty, in order. It is locked on itself because the reader thread
        ''' adds to it while the test thread searches it in Has.
        ''' </summary>
        Public ReadOnly Received As New List(Of Byte)
        ''' <summary>
        ''' The word sent back for each sensor module query, high byte first, so &amp;H8000 goes out
        ''' as the bytes 80 then 00. The test changes it while the reader thread is running.
        ''' </summary>
        Public Reply As Integer = 0

        Public Sub New(ByVal device As String)
            ' Reading and writing use a stream each, both with a one-byte buffer, so each byte is
            ' seen as it arrives.
            Dim input As New FileStream(device, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            Dim output As New FileStream(device, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Dim reader As New Thread(Sub()
                                         Do
                                             Dim b As Integer
                                             Try
                                                 b = input.ReadByte()
                                             Catch ex As IOException
                                                 Exit Do
                                             End Try
                                             If b < 0 Then Exit Do
                                             SyncLock Received
                                                 Received.Add(CByte(b))
                                             End SyncLock
                                             ' Bytes C1 to DF are sensor module queries and get
                                             ' Reply at once, since the link waits for two bytes
                                             ' back.
                                             If b >= &HC1 AndAlso b <= &HDF Then
                                                 output.Write(New Byte() {CByte(Reply >> 8), CByte(Reply And &HFF)}, 0, 2)
                                                 output.Flush()
                                             End If
                                         Loop
                                     End Sub)
            reader.IsBackground = True
            reader.Start()
        End Sub

        ''' <summary>
        ''' True when the given bytes occur together and in order anywhere in Received. With 3 bytes
        ''' received and 2 sought, the loop tries starts 0 and 1. When more bytes are sought than
        ''' have been received, it tries none.
        ''' </summary>
        Public Function Has(ParamArray bytes As Byte()) As Boolean
            SyncLock Received
                For i As Integer = 0 To Received.Count - bytes.Length
                    If Received.Skip(i).Take(bytes.Length).SequenceEqual(bytes) Then Return True
                Next
            End SyncLock
            Return False
        End Function
    End Class

    <Fact>
    Public Sub ConnectedLinkSendsPowerOnAndReadsSensors()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(12, 10))
        ' One track and one sensor on it, so SensorDeviceList(0) below is that sensor.
        P.RightClick(New Point(8, 10), Sub(v) v.OnInsertSensor())
        Dim sensor As SensorDevice = [Global].Layout.DeviceList.SensorDeviceList(0)
        ' Links left from an earlier run are removed, so the wait below sees the ones this socat
        ' makes.
        File.Delete("COM1")
        File.Delete("controller")
        ' socat links two ptys. COM1 is the device file that Rs232 opens for port 1, and the
        ' controller end is read and answered by ControllerEnd.
        Dim socat As Process = Process.Start("socat", "pty,link=COM1,raw,echo=0 pty,link=controller,raw,echo=0")
        Try
            ProgramFixture.WaitUntil(Function() File.Exists("COM1") AndAlso File.Exists("controller"))
            Dim controller As New ControllerEnd("controller")
            P.Ui(Sub() [Global].SerialPort = 1)
            P.Command("OnSystemConnect")
            P.Command("OnSystemPowerOn")
            Assert.Equal("Controller", P.Ui(Function() P.Form.mStatusBarPanelLink.Text))
            ' Power on must send 60 and then C0, one straight after the other.
            ProgramFixture.WaitUntil(Function() controller.Has(&H60, &HC0))
            ' Sensor 1 is the first bit of module 1, &H8000.
            controller.Reply = &H8000
            ' The sensor only becomes active after a query that comes after the reply change, so
            ' this waits for the link to ask again.
            ProgramFixture.WaitUntil(Function() sensor.Active)
            P.Command("OnSystemDisconnect")
            ' 61 is the power off byte, which disconnecting must send.
            Assert.True(controller.Has(&H61))
        Finally
            ' socat is killed even when an assert fails, so the pty pair does not stay up for
            ' later tests.
            socat.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub LinkWithoutPortFaultsBackToSimulator()
        P.NewLayout()
        ' No COM9 device file exists in the working folder, so opening the port fails.
        P.Ui(Sub() [Global].SerialPort = 9)
        Try
            P.Command("OnSystemConnect")
            ' The fault message must be answered before the link drops back to the simulator.
            Assert.Contains("Datalink faulted on COM9.", P.AnswerMessage("OK"))
            ProgramFixture.WaitUntil(Function() Not [Global].DataLink.IsConnected)
            P.Pump(300)
            Assert.Equal("Simulator", P.Ui(Function() P.Form.mStatusBarPanelLink.Text))
        Finally
            ' SerialPort is put back to 1 because the fixture, and with it the program, is shared
            ' by every test in the Program collection.
            P.Ui(Sub() [Global].SerialPort = 1)
        End Try
    End Sub
End Class

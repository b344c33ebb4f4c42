' Runs a background thread that drives a serial data link to the layout hardware. Connect starts a
' worker that opens the port with settings copied from Global, sends power on or off commands
' whenever the layout's power state differs from what was last sent, and, while power is on, asks
' the layout's device collection to push its commands. Any send, receive or open failure sets the
' shared stop flag and closes the port, which ends the worker loop. A forms timer checks every 100
' ms for a worker that died while the link is marked connected. Device is the base for addressed
' layout items, DeviceCollection fans each call out to four typed lists in a fixed order, and
' DeviceList iterates its items and finds the lowest free address.
Imports System.Xml.Serialization

Public Class DataLink

    'local variables
    Private mThread As System.Threading.Thread
    ''' <summary>
    ''' Set by Disconnect and by any port failure, and read by the worker on each loop pass; once it
    ''' is true the loop exits, sends power off if needed and closes the port.
    ''' </summary>
    Private mStopRequested As Boolean
    Public mCommPort As New Rs232

    ''' <summary>
    ''' These values are copied from Global each time the port opens, so changed settings take
    ''' effect only on the next Connect; the delays are passed to Thread.Sleep as milliseconds.
    ''' </summary>
    Private mSerialPort As Integer
    Private mCharacterDelay As Integer
    Private mCommandDelay As Integer
    Private mPowerOnDelay As Integer

    Private mConnected As Boolean
    ''' <summary>
    ''' The power state last sent to the hardware, compared with Layout.HasPower on every worker
    ''' pass so that each change is sent once.
    ''' </summary>
    Private mActualPower As Boolean

    Private mTimer As New System.Windows.Forms.Timer

    'return random responses instead of reading the comm port
    Private mRandomResponse As Boolean = False

    'data link check using a timer to monitor thread
    Private Sub OnTick(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        'if the data link thread should be running and it's not running then display an error message
        If IsConnected And Not mThread.IsAlive Then
            ' Disconnect clears mConnected, so later ticks no longer match and the message is
            ' shown once; it skips Join because the thread is already dead.
            Disconnect()
            MessageBox.Show("Datalink faulted on COM" & mSerialPort.ToString & ".", "Train Trek Layout Simulation")
        End If
    End Sub

    'constructor
    Public Sub New()

        'create the thread
        mThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadProc))

        'create the timer
        AddHandler mTimer.Tick, AddressOf OnTick
        mTimer.Interval = 100
        mTimer.Start()

    End Sub

    'connect
    Sub Connect()

        ' Repeated Connect calls are ignored while connected.
        If Not IsConnected Then

            ' Turning layout power off first makes HasPower match mActualPower (False), so the
            ' worker sends nothing until power is switched on again.
            [Global].Layout.PowerOff()

            If DebugDataLink Then
                Console.WriteLine("DataLink Connect")
            End If

            mStopRequested = False
            mActualPower = False

            ' A new Thread object is needed on each Connect because a finished thread cannot be
            ' started again.
            mThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadProc))
            mThread.Name = "DataLink"
            mThread.Start()
            System.Threading.Thread.Sleep(0)

            ' This is set even if the port fails to open; the worker then ends at once and the
            ' timer reports the fault on its next tick.
            mConnected = True

        End If

    End Sub

    'disconnect
    Sub Disconnect()

        If IsConnected Then

            [Global].Layout.PowerOff()
            mConnected = False

            If DebugDataLink Then
                Console.WriteLine("DataLink Disconnect")
            End If

            ' Join blocks the caller until the worker has sent its final power off and closed the
            ' port.
            If mThread.IsAlive Then
                mStopRequested = True
                mThread.Join()
            End If

        End If

    End Sub

    'connected property
    ReadOnly Property IsConnected() As Boolean
        Get
            IsConnected = mConnected
        End Get
    End Property

    'open the comm port
    Private Sub OpenCommPort()

        mSerialPort = [Global].SerialPort
        mCharacterDelay = [Global].CharacterDelay
        mCommandDelay = [Global].CommandDelay
        mPowerOnDelay = [Global].PowerOnDelay

        ' Turnout timing is written through the TurnoutDevice class name, so it is shared by all
        ' turnouts.
        TurnoutDevice.mSolenoidDelay = [Global].SolenoidDelay
        TurnoutDevice.mRechargeDelay = [Global].RechargeDelay

        Try
            mCommPort.Timeout = 1000
            ' Opens the configured port at 2400 baud, with 8 data bits, no parity and two stop
            ' bits.
            mCommPort.Open(mSerialPort, 2400, 8, Rs232.DataParity.Parity_None, Rs232.DataStopBit.StopBit_2, 4096)
            mCommPort.Dtr = True
            mCommPort.Rts = True
            ' Waits PowerOnDelay after raising DTR and RTS, before the worker sends its first
            ' command.
            System.Threading.Thread.Sleep(mPowerOnDelay)
        Catch oErr As System.Exception
            ' On failure the stop flag keeps the worker loop from running, so the thread closes
            ' the port and ends.
            mStopRequested = True
            mCommPort.Close()
        End Try

    End Sub

    'close the comm port
    Private Sub CloseCommPort()
        mCommPort.Close()
    End Sub

    'send single byte command
    Public Sub SendCommand(ByVal n0 As Byte)
        ' When the port is closed, the command is dropped without any error.
        If mCommPort.IsOpen Then
            If DebugDataLink Then Console.Write("DataLink Send ")
            SendByte(n0)
            ' The command delay comes after the whole command, on top of the per-character delay
            ' in SendByte.
            System.Threading.Thread.Sleep(mCommandDelay)
            If DebugDataLink Then Console.WriteLine()
        End If
    End Sub

    'send double byte command
    Public Sub SendCommand(ByVal n0 As Byte, ByVal n1 As Byte)
        If mCommPort.IsOpen Then
            If DebugDataLink Then Console.Write("DataLink Send ")
            SendByte(n0)
            SendByte(n1)
            System.Threading.Thread.Sleep(mCommandDelay)
            If DebugDataLink Then Console.WriteLine()
        End If
    End Sub

    'print a byte
    Private Sub PrintByte(ByVal n As Byte)
        If DebugDataLink Then
            ' Pads to two hex digits; for example, 10 prints as "0A ".
            If n < &H10 Then
                Console.Write("0")
            End If
            Console.Write(n.ToString("X"))
            Console.Write(" ")
        End If
    End Sub

    'send byte
    Private Sub SendByte(ByVal n0 As Byte)

        If mCommPort.IsOpen Then
            Try
                If DebugDataLink Then PrintByte(n0)
                ' Each byte is written as a one-character string built from its code.
                mCommPort.Write(System.Convert.ToString(Chr(n0)))
                System.Threading.Thread.Sleep(mCharacterDelay)
            Catch oErr As System.Exception
                mStopRequested = True
                mCommPort.Close()
            End Try
        End If

    End Sub

    'receive response
    Public Function RecvResponse() As Integer

        If Not mCommPort.IsOpen Then
            Return 0
        End If

        Try

            ' Waits two character delays for the two reply bytes to arrive.
            System.Threading.Thread.Sleep(mCharacterDelay * 2)

            Dim n0, n1 As Integer

            If mRandomResponse Then
                ' Test mode: each byte is a random value from 0 to 255.
                n0 = CInt(Int(256 * Rnd()) + 0)
                n1 = CInt(Int(256 * Rnd()) + 0)
            Else
                ' InputStream(1) becomes the low byte and InputStream(0) the high byte; for
                ' example, {&H12, &H34} gives n0 = &H34, n1 = &H12, and the result is &H1234
                ' (4660).
                mCommPort.Read(2)
                n0 = mCommPort.InputStream(1)
                n1 = mCommPort.InputStream(0)
            End If

            If DebugDataLink Then
                Console.Write("DataLink Recv ")
                PrintByte(CByte(n0))
                PrintByte(CByte(n1))
                Console.WriteLine()
            End If

            ' The result is always in the range 0 to 65535.
            Return n1 * 256 + n0

        Catch oErr As System.Exception

            ' Failure also returns 0, the same value as a closed port, and stops the link.
            If DebugDataLink Then Console.WriteLine("DataLink Recv Failed")
            mStopRequested = True
            mCommPort.Close()
            Return 0

        End Try

    End Function

    'the data link thread
    Private Sub ThreadProc()

        ' If opening fails, mStopRequested is already True and the loop below is skipped.
        OpenCommPort()

        While Not mStopRequested

            'handle power state changes
            If [Global].Layout.HasPower <> mActualPower Then
                ' Power on sends two commands in this order, and power off sends one; mActualPower
                ' is updated even if the port dropped the commands.
                If Not mActualPower Then
                    SendCommand(&H60)
                    SendCommand(&HC0)
                    mActualPower = True
                Else
                    SendCommand(&H61)
                    mActualPower = False
                End If
            End If

            'send device commands
            If mActualPower Then [Global].Layout.DeviceList.UpdateDataLink()

            'short sleep
            System.Threading.Thread.Sleep(1)

        End While

        'if power is still on then turn it off
        If mActualPower Then
            ' Makes sure the hardware is not left powered when the loop ends; after a port failure
            ' the port is closed, so this send does nothing.
            SendCommand(&H61)
            mActualPower = False
        End If

        CloseCommPort()

    End Sub

End Class

''' <summary>
''' Base for layout devices; X, Y and Address are serialized as XML attributes, and the update and
''' restore methods do nothing unless a subclass overrides them.
''' </summary>
Public Class Device
    Private mX As Integer
    Private mY As Integer
    ''' <summary>
    ''' Defaults to 1, the first address FindUnusedAddress tries.
    ''' </summary>
    Private mAddress As Integer = 1

    <XmlAttribute()> Public Overridable Property X() As Integer
        Get
            Return mX
        End Get
        Set(ByVal Value As Integer)
            mX = Value
        End Set
    End Property
    <XmlAttribute()> Public Overridable Property Y() As Integer
        Get
            Return mY
        End Get
        Set(ByVal Value As Integer)
            mY = Value
        End Set
    End Property
    <XmlAttribute()> Public Property Address() As Integer
        Get
            Return mAddress
        End Get
        Set(ByVal Value As Integer)
            mAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' For example, X = 3 and Y = 7 give "(3,7)".
    ''' </summary>
    Public Function CoordinateString() As String
        Return "(" + X.ToString + "," + Y.ToString + ")"
    End Function
    Public Overridable Sub UpdateSimulator(ByVal dt As Double)
    End Sub
    Public Overridable Sub UpdateDataLink()
    End Sub
    Public Overridable Sub RestoreDefaults()
    End Sub
End Class

''' <summary>
''' Each typed list is serialized as repeated elements named Locomotive, Sensor, Accessory or
''' Turnout.
''' </summary>
Public Class DeviceCollection
    Private mLocomotiveDeviceList As New LocomotiveDeviceList()
    Private mSensorDeviceList As New SensorDeviceList()
    Private mAccessoryDeviceList As New AccessoryDeviceList()
    Private mTurnoutDeviceList As New TurnoutDeviceList()

    <XmlElement("Locomotive")> Public Property LocomotiveDeviceList() As LocomotiveDeviceList
        Get
            LocomotiveDeviceList = mLocomotiveDeviceList
        End Get
        Set(ByVal Value As LocomotiveDeviceList)
            mLocomotiveDeviceList = Value
        End Set
    End Property
    <XmlElement("Sensor")> Public Property SensorDeviceList() As SensorDeviceList
        Get
            SensorDeviceList = mSensorDeviceList
        End Get
        Set(ByVal Value As SensorDeviceList)
            mSensorDeviceList = Value
        End Set
    End Property
    <XmlElement("Accessory")> Public Property AccessoryDeviceList() As AccessoryDeviceList
        Get
            AccessoryDeviceList = mAccessoryDeviceList
        End Get
        Set(ByVal Value As AccessoryDeviceList)
            mAccessoryDeviceList = Value
        End Set
    End Property
    <XmlElement("Turnout")> Public Property TurnoutDeviceList() As TurnoutDeviceList
        Get
            TurnoutDeviceList = mTurnoutDeviceList
        End Get
        Set(ByVal Value As TurnoutDeviceList)
            mTurnoutDeviceList = Value
        End Set
    End Property
    ''' <summary>
    ''' All four fan-out methods visit the lists in the same order: locomotives, turnouts, sensors,
    ''' accessories.
    ''' </summary>
    Public Sub Clear()
        Me.LocomotiveDeviceList.Clear()
        Me.TurnoutDeviceList.Clear()
        Me.SensorDeviceList.Clear()
        Me.AccessoryDeviceList.Clear()
    End Sub
    Public Sub Resolve(ByVal map As TileMap)
        Me.LocomotiveDeviceList.Resolve(map)
        Me.TurnoutDeviceList.Resolve(map)
        Me.SensorDeviceList.Resolve(map)
        Me.AccessoryDeviceList.Resolve(map)
    End Sub
    Public Sub RestoreDefaults()
        Me.LocomotiveDeviceList.RestoreDefaults()
        Me.TurnoutDeviceList.RestoreDefaults()
        Me.SensorDeviceList.RestoreDefaults()
        Me.AccessoryDeviceList.RestoreDefaults()
    End Sub
    Public Sub UpdateSimulator(ByVal dt As Double)
        Me.LocomotiveDeviceList.UpdateSimulator(dt)
        Me.TurnoutDeviceList.UpdateSimulator(dt)
        Me.SensorDeviceList.UpdateSimulator(dt)
        Me.AccessoryDeviceList.UpdateSimulator(dt)
    End Sub
    ''' <summary>
    ''' Called from the data link thread on each loop pass while power is on.
    ''' </summary>
    Public Sub UpdateDataLink()
        Me.LocomotiveDeviceList.UpdateDataLink()
        Me.TurnoutDeviceList.UpdateDataLink()
        Me.SensorDeviceList.UpdateDataLink()
        Me.AccessoryDeviceList.UpdateDataLink()
    End Sub
End Class

''' <summary>
''' For Each casts every stored item to Device, so any other item type makes these loops throw.
''' </summary>
Public Class DeviceList
    Inherits System.Collections.CollectionBase

    Public Sub UpdateSimulator(ByVal dt As Double)
        For Each device As Device In Me.List
            device.UpdateSimulator(dt)
        Next
    End Sub
    Public Overridable Sub UpdateDataLink()
        For Each device As Device In Me.List
            device.UpdateDataLink()
        Next
    End Sub
    ''' <summary>
    ''' Does nothing by default; subclasses override it to link their devices to the tile map.
    ''' </summary>
    Public Overridable Sub Resolve(ByVal map As TileMap)
    End Sub
    Public Sub RestoreDefaults()
        For Each device As Device In Me.List
            device.RestoreDefaults()
        Next
    End Sub
    ''' <summary>
    ''' A linear scan that returns True on the first device with a matching address.
    ''' </summary>
    Public Overridable Function AddressIsUsed(ByVal address As Integer) As Boolean
        For Each device As Device In Me.List
            If device.Address = address Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the smallest address of 1 or more that is not in use; for example, {1, 2, 4} gives 3
    ''' and an empty list gives 1.
    ''' </summary>
    Public Function FindUnusedAddress() As Integer
        Dim address As Integer = 1
        Do While AddressIsUsed(address)
            address = address + 1
        Loop
        Return address
    End Function
End Class

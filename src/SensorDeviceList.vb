' Holds the sensor devices and, after loading, binds each one to the track at its coordinates. On
' each data link pass it polls the feedback modules that have sensors and sets each in-range
' sensor's Active flag from the returned bits. Addresses map onto modules of 16 sockets, numbered
' 1 to 31. A poll runs in a fixed order: clear, mark, query, decode.
Option Strict Off
Option Explicit On

Public Class SensorDeviceList
    Inherits DeviceList

    ''' <summary>
    ''' With 31 modules of 16 sockets each, addresses 1 to 496 are in range.
    ''' </summary>
    Private Const MAX_MODULE_NUMBER As Integer = 31
    Private Const MAX_SOCKET_NUMBER As Integer = 16

    Public Sub New()
        MyBase.new()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As SensorDevice
        Get
            Return CType(List.Item(Index), SensorDevice)
        End Get
        Set(ByVal Value As SensorDevice)
            List.Item(Index) = Value
        End Set
    End Property

    Public Function Add(ByVal device As SensorDevice) As Integer
        Add = List.Add(device)
    End Function

    Public Sub Remove(ByVal device As SensorDevice)
        List.Remove(device)
    End Sub

    'device resolution

    Public Overrides Sub Resolve(ByVal map As TileMap)

        Dim targetClass As System.Type = GetType(Track)
        Dim device As SensorDevice
        Dim Track As Track

        For Each device In List

            'debug trace
            If DebugSaveLoad Then
                Console.WriteLine("Attaching " & device.GetType.ToString() & device.CoordinateString() & " to " & targetClass.ToString() & device.CoordinateString())
            End If

            'resolve target
            Track = map.GetTrack(device.X, device.Y)
            If Track Is Nothing Then
                If DebugSaveLoad Then Console.WriteLine("ERROR: No track at this location.")
                GoTo NextDevice
            End If

            'do the attachment
            If Track.CanAddSensor() Then
                Track.Sensor = device
                device.Track = Track
            Else
                If DebugSaveLoad Then Console.WriteLine("ERROR: Can't add sensor to specified track.")
            End If

NextDevice:
        Next

        'remove orphans from device list
        RemoveOrphans()

    End Sub

    Private Sub RemoveOrphans()

        Dim orphan As SensorDevice = FindFirstOrphan()

        'iterate until all orphans are gone
        While Not orphan Is Nothing

            If DebugSaveLoad Then
                Console.WriteLine("ERROR: " & orphan.GetType.ToString() & orphan.CoordinateString() & " is orphaned, removing from list. ")
            End If

            Remove(orphan)
            orphan = FindFirstOrphan()

        End While

    End Sub

    Private Function FindFirstOrphan() As SensorDevice

        Dim device As SensorDevice

        For Each device In List
            If device.Track Is Nothing Then Return device
        Next

        Return Nothing

    End Function

    'responses

    Private mModuleActive(MAX_MODULE_NUMBER) As Boolean
    ''' <summary>
    ''' Both arrays are sized by the largest index, so indices 0 to 31 exist and 0 is unused.
    ''' mModuleData keeps the last response for each module.
    ''' </summary>
    Private mModuleData(MAX_MODULE_NUMBER) As Integer

    Private Sub ClearSensorModules()
        Dim [module] As Integer
        For [module] = 1 To MAX_MODULE_NUMBER
            mModuleActive([module]) = False
            mModuleData([module]) = 0
        Next [module]
    End Sub

    Private Sub MarkActiveSensorModules()
        Dim device As SensorDevice
        Dim [module] As Integer
        For Each device In List
            ' Address 20 gives (20 - 1) \ 16 + 1 = 2, so module 2. Addresses 1 to 16 fall in
            ' module 1, and 497 and up give module 32 and are skipped.
            [module] = (device.Address - 1) \ MAX_SOCKET_NUMBER + 1
            If [module] < 1 Or [module] > MAX_MODULE_NUMBER Then GoTo NextDevice
            mModuleActive([module]) = True
NextDevice:
        Next
    End Sub

    Private Sub QueryActiveSensorModules()

        Const DATALINK_CDH_RECVSEN7 As Byte = &HC0

        Dim [module] As Integer

        For [module] = 1 To MAX_MODULE_NUMBER
            If Not mModuleActive([module]) Then GoTo NextModule
            ' Sends one byte per marked module, &HC0 plus the module number, and reads that
            ' module's response right after it. Modules with no sensors are never queried.
            [Global].DataLink.SendCommand(CByte(DATALINK_CDH_RECVSEN7 + [module]))
            mModuleData([module]) = [Global].DataLink.RecvResponse
            ' If the link drops, later modules are not queried and keep the 0 written by
            ' ClearSensorModules, so their sensors read inactive in the decode step.
            If Not [Global].DataLink.IsConnected Then Exit Sub
NextModule:
        Next [module]

    End Sub

    Private Sub UpdateSensorsFromModuleData()
        Dim device As SensorDevice
        Dim [module] As Integer
        Dim bit As Integer
        Dim mask As Integer
        For Each device In List
            [module] = (device.Address - 1) \ MAX_SOCKET_NUMBER + 1
            If [module] < 1 Or [module] > MAX_MODULE_NUMBER Then GoTo NextDevice
            ' Address 20 gives ((20 - 1) Mod 16) + 1 = 4. Address 0 gives bit 0 and fails the
            ' range check.
            bit = ((device.Address - 1) Mod MAX_SOCKET_NUMBER) + 1
            If bit < 1 Or bit > MAX_SOCKET_NUMBER Then GoTo NextDevice
            ' Socket 1 maps to the high bit &H8000 and socket 16 to &H0001; bit 4 gives &H1000.
            mask = &H10000 >> bit
            ' Setting Active redraws the track only when the value changes.
            device.Active = (mModuleData([module]) And mask) <> 0
NextDevice:
        Next
    End Sub

    ''' <summary>
    ''' The order matters: clearing first means a module not queried this pass reads as 0, not as
    ''' stale data from an earlier pass.
    ''' </summary>
    Public Overrides Sub UpdateDataLink()
        If Not [Global].DataLink.IsConnected Then Exit Sub
        ClearSensorModules()
        MarkActiveSensorModules()
        QueryActiveSensorModules()
        UpdateSensorsFromModuleData()
    End Sub

End Class

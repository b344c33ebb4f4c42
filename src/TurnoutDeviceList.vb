' Holds the turnout devices and, after loading, binds each to the turnout at its coordinates. If
' stock stands on that turnout, its HomePath sets the device's state. Devices left unbound are
' then removed.
Option Strict Off
Option Explicit On

Public Class TurnoutDeviceList
    Inherits DeviceList

    Public Sub New()
        MyBase.new()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As TurnoutDevice
        Get
            Return CType(List.Item(Index), TurnoutDevice)
        End Get
        Set(ByVal Value As TurnoutDevice)
            List.Item(Index) = Value
        End Set
    End Property

    Public Function Add(ByVal device As TurnoutDevice) As Integer
        Add = List.Add(device)
    End Function

    Public Sub Remove(ByVal device As TurnoutDevice)
        List.Remove(device)
    End Sub

    'device resolution

    Public Overrides Sub Resolve(ByVal map As TileMap)

        Dim targetClass As System.Type = GetType(Turnout)
        Dim device As TurnoutDevice
        Dim Track As Track
        Dim Turnout As Turnout

        For Each device In List

            'debug trace
            If DebugSaveLoad Then
                Console.WriteLine("Attaching " & device.GetType.ToString() & device.CoordinateString() & " to " & targetClass.ToString() & device.CoordinateString())
            End If

            'resolve device
            Track = map.GetTrack(device.X, device.Y)
            If Track Is Nothing Then
                If DebugSaveLoad Then Console.WriteLine("ERROR: No track at this location.")
                GoTo NextDevice
            End If
            ' Checks IsTurnout rather than comparing types before the cast.
            If Not Track.IsTurnout() Then
                If DebugSaveLoad Then Console.WriteLine("ERROR: No turnout at this location.")
                GoTo NextDevice
            End If

            'do the attachment
            Turnout = CType(Track, Turnout)
            ' There is no check for an existing device. With two devices on one turnout, the later
            ' one in list order ends up as Turnout.Device, both keep their Turnout link, and
            ' neither is removed.
            Turnout.Device = device
            device.Turnout = Turnout
            If Track.Stock Is Nothing Then GoTo NextDevice
            ' HomePath 1 selects curved and any other value selects straight. The last sent state
            ' starts as straight, so a curved result makes the next connected UpdateDataLink pulse
            ' the curved solenoid.
            If Track.Stock.HomePath = 1 Then
                Turnout.Device.OnCurved()
            Else
                Turnout.Device.OnStraight()
            End If

NextDevice:
        Next

        'remove orphans from device list
        RemoveOrphans()

    End Sub

    ''' <summary>
    ''' Uses the same restart-after-each-removal scan as the other device lists.
    ''' </summary>
    Private Sub RemoveOrphans()

        Dim orphan As TurnoutDevice = FindFirstOrphan()

        'iterate until all orphans are gone
        While Not orphan Is Nothing

            If DebugSaveLoad Then
                Console.WriteLine("ERROR: " & orphan.GetType.ToString() & orphan.CoordinateString() & " is orphaned, removing from list. ")
            End If

            Remove(orphan)
            orphan = FindFirstOrphan()

        End While

    End Sub

    Private Function FindFirstOrphan() As TurnoutDevice

        Dim device As TurnoutDevice

        For Each device In List
            If device.Turnout Is Nothing Then Return device
        Next

        Return Nothing

    End Function

End Class

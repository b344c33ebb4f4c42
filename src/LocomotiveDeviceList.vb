' Holds the locomotive devices and drives their momentum filters from a 100 ms forms timer that
' starts running in the constructor. After loading, Resolve binds each device to the locomotive at
' its coordinates, then removes every device left without one. After Resolve, each remaining
' device has a locomotive.
Option Strict Off
Option Explicit On

Public Class LocomotiveDeviceList
    Inherits DeviceList

    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the thread that runs the message loop, so the
    ''' filter updates run there one after another.
    ''' </summary>
    Private mTimer As New System.Windows.Forms.Timer
    Private mLastTime As Date

    Public Sub New()

        MyBase.new()

        AddHandler mTimer.Tick, AddressOf OnTick
        mTimer.Interval = 100
        ' Seeded before Start, so the first tick measures from construction.
        mLastTime = Date.Now
        mTimer.Start()

    End Sub

    Private Sub OnTick(ByVal myObject As Object, ByVal myEventArgs As System.EventArgs)

        ' The full date and time, so a step across midnight stays positive.
        Dim now As Date = Date.Now
        Dim dt As System.TimeSpan = now.Subtract(mLastTime)
        Dim device As LocomotiveDevice

        'remember current time value for next iteration
        mLastTime = now

        'update each system device
        For Each device In List
            ' A 100 ms tick passes 0.1 seconds to the filter, a late tick all the time it waited.
            device.UpdateMomentumFilter(dt.TotalMilliseconds / 1000.0#)
        Next

    End Sub

    Default Public Property Item(ByVal Index As Integer) As LocomotiveDevice
        Get
            ' CType throws if the stored element is not a LocomotiveDevice.
            Return CType(List.Item(Index), LocomotiveDevice)
        End Get
        Set(ByVal Value As LocomotiveDevice)
            List.Item(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal device As LocomotiveDevice)
        List.Add(device)
    End Sub

    Public Sub Remove(ByVal device As LocomotiveDevice)
        List.Remove(device)
    End Sub

    'device resolution

    Public Overrides Sub Resolve(ByVal map As TileMap)

        Dim targetClass As System.Type = GetType(Locomotive)
        Dim device As LocomotiveDevice
        Dim Track As Track
        Dim Stock As RollingStock
        Dim Locomotive As Locomotive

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
            Stock = Track.Stock
            If Stock Is Nothing Then
                If DebugSaveLoad Then Console.WriteLine("ERROR: Nothing on track at this location.")
                GoTo NextDevice
            End If
            ' Compares exact types, so stock of a class derived from Locomotive is rejected too.
            If Stock.GetType IsNot targetClass Then
                If DebugSaveLoad Then Console.WriteLine("ERROR: No locomotive at this location.")
                GoTo NextDevice
            End If

            'do the attachment
            Locomotive = CType(Stock, Locomotive)
            ' When two devices share a position, the first in list order wins. The other stays
            ' unattached and is then removed as an orphan.
            If Locomotive.Device Is Nothing Then
                Locomotive.Device = device
                device.Locomotive = Locomotive
            Else
                If DebugSaveLoad Then Console.WriteLine("ERROR: Another device already attached.")
            End If

NextDevice:
        Next

        'remove orphans from device list
        RemoveOrphans()

    End Sub

    ''' <summary>
    ''' Restarts the scan after each removal, so nothing is removed inside a For Each over the same
    ''' list. With n orphans, the list is scanned up to n + 1 times.
    ''' </summary>
    Private Sub RemoveOrphans()

        Dim orphan As LocomotiveDevice = FindFirstOrphan()

        'iterate until all orphans are gone
        While Not orphan Is Nothing

            If DebugSaveLoad Then
                Console.WriteLine("ERROR: " & orphan.GetType.ToString() & orphan.CoordinateString() & " is orphaned, removing from list. ")
            End If

            Remove(orphan)
            orphan = FindFirstOrphan()

        End While

    End Sub

    Private Function FindFirstOrphan() As LocomotiveDevice

        Dim device As LocomotiveDevice

        For Each device In List
            If device.Locomotive Is Nothing Then Return device
        Next

        Return Nothing

    End Function

End Class

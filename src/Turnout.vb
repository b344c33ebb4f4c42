' A two-path cluster whose points are driven by a TurnoutDevice. Path 0 is the route the STRAIGHT
' state selects and path 1 the diverging one. The device state decides which neighbour connects to
' which path, IsBlocked asks the device to throw toward a requested path, and DrawState shows the
' set route. Without a device, nothing is drawn and only the diverging end routes to path 1.
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.IO

Public MustInherit Class Turnout
    Inherits TrackCluster

    Private mDevice As TurnoutDevice
    <XmlIgnore()> _
    Public Property Device() As TurnoutDevice
        Get
            Return mDevice
        End Get
        Set(ByVal value As TurnoutDevice)
            mDevice = value
        End Set
    End Property

    Public Overrides Function IsTurnout() As Boolean
        Return True
    End Function

    Public Overrides Sub DrawState(ByVal g As Graphics)
        Dim p1 As Point
        Dim p2 As Point
        'if something's wrong then disable turnout drawing
        If Device Is Nothing Then Exit Sub
        ' Markers sit three quarters along each path: green on the route the device is set to, red
        ' on the other.
        p1 = GetCartesian(0.75, 0)
        p2 = GetCartesian(0.75, 1)
        If Device.State = TurnoutDevice.STATE_ENUM.STRAIGHT Then
            TileMapView.DrawIndicator(g, p1.X, p1.Y, Color.Green)
            TileMapView.DrawIndicator(g, p2.X, p2.Y, Color.Red)
        Else
            TileMapView.DrawIndicator(g, p1.X, p1.Y, Color.Red)
            TileMapView.DrawIndicator(g, p2.X, p2.Y, Color.Green)
        End If
    End Sub

    Public Overrides Sub OnProperties()
        Dim dp As New DeviceProperties(Device)
        dp.Text = "Turnout Properties"
        dp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Blocked only when this turnout's own stock stands on the other path; otherwise it commands
    ''' the device toward the requested path (0 straight, 1 curved) and reports free.
    ''' </summary>
    Public Overrides Function IsBlocked(ByVal path As Byte) As Boolean
        Dim p As Byte
        p = (path + 1) Mod 2

        If Not (Stock Is Nothing) Then
            If Stock.IsOnPath(p) Then Return True
        End If

        'do we need to command this turnout to throw?
        If Not (Device Is Nothing) Then
            If Device.State = TurnoutDevice.STATE_ENUM.CURVED And path = 0 Then
                Device.OnStraight()
            End If
            If Device.State = TurnoutDevice.STATE_ENUM.STRAIGHT And path = 1 Then
                Device.OnCurved()
            End If
        End If

        Return False
    End Function

    Public Overrides Function ConnectedPath(ByVal d As Byte) As Byte
        'return the path through which a segment with direction d is stitched to this track
        If Device Is Nothing Then
            'devices list is incomplete so disable turnout
            If d = NextDirection(1) Then
                Return 1
            End If
        ElseIf Device.State = TurnoutDevice.STATE_ENUM.STRAIGHT Then
            'path1 is not engaged
            If d = NextDirection(1) Then
                Return 1
            End If
        Else
            'path1 is engaged
            If d = PreviousDirection(0) Then
                Return 1
            End If
            If d = PreviousDirection(1) Then
                Return 1
            End If
            If d = NextDirection(1) Then
                Return 1
            End If
        End If
        Return 0
    End Function

End Class

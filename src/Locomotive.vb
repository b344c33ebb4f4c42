''' <summary>
''' Drives and draws a locomotive tied to an optional LocomotiveDevice. Update turns the device's
''' commanded speed and direction into a distance. It then walks the coupled chain to the end car in
''' the direction of travel and moves that car, repainting the train before and after. Draw gives
''' the body a pointed nose at the +0.46 end and overlays a translucent headlight beam when the
''' device enables lights, which is why Invalidate widens its repaint area.
''' </summary>
Public Class Locomotive
    Inherits RollingStock

    Private mDevice As LocomotiveDevice

    Public Sub New()
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Device() As LocomotiveDevice
        Get
            Return mDevice
        End Get
        Set(ByVal Value As LocomotiveDevice)
            If DebugSaveLoad Then
                If Value Is Nothing Then
                    Console.WriteLine("Locomotive device lost ...")
                Else
                    Console.WriteLine("Locomotive device address = " + Value.Address.ToString)
                End If
            End If
            mDevice = Value
        End Set
    End Property

    ''' <summary>
    ''' The device is removed from the layout's list and its back-link is cleared before base
    ''' deletion, so it no longer points at a deleted locomotive.
    ''' </summary>
    Public Overrides Sub Delete()
        If Device IsNot Nothing Then
            [Global].Layout.DeviceList.LocomotiveDeviceList.Remove(Device)
            Device.Locomotive = Nothing
            Device = Nothing
        End If

        MyBase.Delete()
    End Sub

    ''' <summary>
    ''' Follows remote-then-local hops until it reaches a coupler with no partner, which is the open
    ''' end of the train on that side.
    ''' </summary>
    Private Function LocateFarthestCoupler(ByVal coupler As Coupler) As Coupler
        While coupler.RemoteCoupler IsNot Nothing
            coupler = coupler.RemoteCoupler.LocalCoupler
        End While

        Return coupler
    End Function

    Private Sub InvalidateTrain()
        Invalidate()

        Dim worker As Coupler = RearCoupler

        'don't need to invalidate rear coupler's stock
        'because first remote coupler is good enough
        While worker.RemoteCoupler IsNot Nothing
            worker = worker.RemoteCoupler.LocalCoupler
            worker.Stock.Invalidate()
        End While

        worker = FrontCoupler
        While worker.RemoteCoupler IsNot Nothing
            worker = worker.RemoteCoupler.LocalCoupler
            worker.Stock.Invalidate()
        End While
    End Sub

    Public Sub Update(ByVal dt As Double)
        If Device Is Nothing Then Exit Sub

        ' For example, velocity 70, direction 1 and dt 0.5 give 70 / 7 × 1 × 0.5 = 5. A zero speed
        ' or direction leaves dx at zero and skips all work.
        Dim dx As Double = (Device.CommandVelocity / 7) * Device.CommandDirection * dt
        If dx = 0.0R Then Exit Sub

        Dim farthest As Coupler = FrontCoupler
        If dx < 0 Then
            farthest = RearCoupler
        End If

        ' At each coupled pair, dx is multiplied by RelativePolarity, so the distance is expressed
        ' in the end car's own orientation when cars face opposite ways.
        While farthest.RemoteCoupler IsNot Nothing
            dx *= farthest.Stock.RelativePolarity(farthest.RemoteCoupler.Stock)
            farthest = farthest.RemoteCoupler.LocalCoupler
        End While

        ' Invalidating both before and after the move repaints the old and the new positions.
        InvalidateTrain()

        farthest.Stock.Move(dx)

        InvalidateTrain()
        Tile.mTileMapView.Update()
    End Sub

    Private Sub DrawLights(ByVal g As Graphics)
        If Device Is Nothing Then Exit Sub
        If Not Device.LightsEnabled Then Exit Sub

        Dim ta As Tracker = CreateAdjustedTracker(0.46)
        ' The beam is a trapezoid: a quarter Width each side at 0.46, widening to 1.25 Width each
        ' side at 0.96.
        Dim tq As Tracker = CreateAdjustedTracker(0.96)
        Dim b As Point = ta.GetCartesian(Width * 0.25, 90)
        Dim c As Point = ta.GetCartesian(Width * 0.25, -90)
        Dim a As Point = tq.GetCartesian(Width * 1.25, 90)
        Dim d As Point = tq.GetCartesian(Width * 1.25, -90)
        Dim p() As Point = {b, c, d, a}
        ' Alpha 128 makes the yellowish beam semi-transparent over the track.
        Dim b1 As New SolidBrush(Color.FromArgb(128, 255, 255, 127))
        g.FillPolygon(b1, p)
        b1.Dispose()
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics)
        If mHugCurves Then
            Dim ta As Tracker = CreateAdjustedTracker(0.46)
            Dim tb As Tracker = CreateAdjustedTracker(0)
            Dim tc As Tracker = CreateAdjustedTracker(-0.46)
            ' z is Width × √2, so a point at ±135° lies Width back and Width sideways. For
            ' example, Width 4 gives z ≈ 5.66, forming a 45° nose at a.
            Dim z As Double = Math.Sqrt(2 * (Width * Width))
            Dim a As Point = ta.GetCartesian()
            Dim b As Point = ta.GetCartesian(z, 135)
            Dim c As Point = ta.GetCartesian(z, -135)
            Dim d As Point = tb.GetCartesian(Width, 90)
            Dim e As Point = tb.GetCartesian(Width, -90)
            Dim f As Point = tc.GetCartesian(Width, 90)
            Dim h As Point = tc.GetCartesian(Width, -90)
            Dim p() As Point = {a, b, d, f, h, e, c}
            g.FillPolygon(GetFillBrush(), p)
            g.DrawPolygon(Pens.White, p)
        Else
            Dim ta As Tracker = CreateAdjustedTracker(0.46)
            Dim tb As Tracker = CreateAdjustedTracker(-0.46)
            Dim z As Double = Math.Sqrt(2 * (Width * Width))
            Dim a As Point = ta.GetCartesian()
            Dim d As Point = tb.GetCartesian()
            Dim dx As Double = d.X - a.X
            Dim dy As Double = d.Y - a.Y
            Dim angle As Double = Math.Atan2(dy, dx)
            Dim angleMinus90 As Double = angle - (Math.PI / 2)
            Dim anglePlus90 As Double = angle + (Math.PI / 2)
            Dim radius As Double = Width()
            Dim b As Point = a
            ' Offsetting by ±90° ∓45° from the front-to-rear heading gives the same shoulders
            ' Width behind and beside the nose as the curved branch.
            Dim c As New Point(a.X + (z * Math.Cos(angleMinus90 + (Math.PI / 4))), a.Y + (z * Math.Sin(angleMinus90 + (Math.PI / 4))))
            Dim e As New Point(a.X + (z * Math.Cos(anglePlus90 - (Math.PI / 4))), a.Y + (z * Math.Sin(anglePlus90 - (Math.PI / 4))))
            Dim f As New Point(d.X + (radius * Math.Cos(angleMinus90)), d.Y + (radius * Math.Sin(angleMinus90)))
            Dim h As New Point(d.X + (radius * Math.Cos(anglePlus90)), d.Y + (radius * Math.Sin(anglePlus90)))
            Dim p() As Point = {b, c, f, h, e}
            g.FillPolygon(GetFillBrush(), p)
            g.DrawPolygon(Pens.White, p)
        End If

        DrawLights(g)
    End Sub

    Public Overrides Function GetAddressString() As String
        If Device Is Nothing Then Return "L0"
        Return "L" + Device.Address.ToString
    End Function

    Public Overrides Sub OnProperties()
        Dim dlg As New LocomotiveProperties(Me)
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Public Overrides Sub Invalidate()
        If Device IsNot Nothing Then
            If Device.LightsEnabled Then
                ' With lights on, the repaint area grows to 1.5 so the beam, which reaches past
                ' the body, is also cleared.
                Tile.mTileMapView.InvalidateFromPoint(GetCartesian(), 1.5)
                Return
            End If
        End If

        Tile.mTileMapView.InvalidateFromPoint(GetCartesian(), 1.0)
    End Sub
End Class

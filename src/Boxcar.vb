' Draws a boxcar as a filled polygon with a white outline, placed along the track by trackers that
' CreateAdjustedTracker returns at signed offsets of 0.46, 0 and -0.46. When mHugCurves is set,
' the outline bends through a middle point so it follows curved track. Otherwise it is a straight
' rectangle built on the chord between the two ends. DrawDebug paints over the body afterwards.
Imports System.Drawing.Drawing2D

Public Class Boxcar
    Inherits RollingStock

    Public Sub New()

    End Sub
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' There are six corners, one pair at the front, middle and rear, each Width off the track
        ' line. The order a, c, e, f, d, b runs down one side and back up the other, so the
        ' outline never crosses itself.
        If mHugCurves Then
            Dim ta As Tracker = CreateAdjustedTracker(0.46)
            Dim tb As Tracker = CreateAdjustedTracker(0)
            Dim tc As Tracker = CreateAdjustedTracker(-0.46)
            Dim a As Point = ta.GetCartesian(Width, 90)
            Dim b As Point = ta.GetCartesian(Width, -90)
            Dim c As Point = tb.GetCartesian(Width, 90)
            Dim d As Point = tb.GetCartesian(Width, -90)
            Dim e As Point = tc.GetCartesian(Width, 90)
            Dim f As Point = tc.GetCartesian(Width, -90)
            Dim p() As Point = {a, c, e, f, d, b}
            g.FillPolygon(GetFillBrush(), p)
            g.DrawPolygon(Pens.White, p)
        Else
            Dim ta As Tracker = CreateAdjustedTracker(0.46)
            Dim tb As Tracker = CreateAdjustedTracker(-0.46)
            Dim a As Point = ta.GetCartesian()
            Dim b As Point = tb.GetCartesian()
            Dim dx As Double = b.X - a.X
            Dim dy As Double = b.Y - a.Y
            ' This is the heading of the chord from front to rear. Rotating it by plus and minus a
            ' right angle gives the two sides, so the body is 2 × Width across: Width 4 gives 8.
            Dim angle As Double = Math.Atan2(dy, dx)
            Dim angleMinus90 As Double = angle - (Math.PI / 2)
            Dim anglePlus90 As Double = angle + (Math.PI / 2)
            Dim radius As Double = Width()
            Dim c As New Point(a.X + (radius * Math.Cos(angleMinus90)), a.Y + (radius * Math.Sin(angleMinus90)))
            Dim d As New Point(a.X + (radius * Math.Cos(anglePlus90)), a.Y + (radius * Math.Sin(anglePlus90)))
            Dim e As New Point(b.X + (radius * Math.Cos(angleMinus90)), b.Y + (radius * Math.Sin(angleMinus90)))
            Dim f As New Point(b.X + (radius * Math.Cos(anglePlus90)), b.Y + (radius * Math.Sin(anglePlus90)))
            Dim p() As Point = {c, e, f, d}
            g.FillPolygon(GetFillBrush(), p)
            g.DrawPolygon(Pens.White, p)
        End If

        If mDebugMode Then
            DrawDebug(g)
        End If
    End Sub
    ''' <summary>
    ''' Draws the centerline from +0.35 through 0 to -0.35, plus two lines from the +0.35 point to
    ''' points half a Width either side of the center, forming a chevron.
    ''' </summary>
    Private Sub DrawDebug(ByVal g As Graphics)
        Dim debugPen As Pen = Pens.White
        Dim ta As Tracker = CreateAdjustedTracker(0.35)
        Dim tb As Tracker = CreateAdjustedTracker(0)
        Dim tc As Tracker = CreateAdjustedTracker(-0.35)
        Dim a As Point = ta.GetCartesian()
        Dim b As Point = tb.GetCartesian()
        Dim c As Point = tc.GetCartesian()
        Dim d As Point = tb.GetCartesian(Width / 2, 90)
        Dim e As Point = tb.GetCartesian(Width / 2, -90)

        g.DrawLine(debugPen, a.X, a.Y, b.X, b.Y)
        g.DrawLine(debugPen, b.X, b.Y, c.X, c.Y)
        g.DrawLine(debugPen, a.X, a.Y, d.X, d.Y)
        g.DrawLine(debugPen, a.X, a.Y, e.X, e.Y)
    End Sub
End Class

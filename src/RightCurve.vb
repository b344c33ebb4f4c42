' The mirror of a left curve: it turns 45 degrees right with the arc centre on the right, so the
' heading decreases along the path and the far end faces direction index+3.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class RightCurve
    Inherits CurvedTrack

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    <XmlIgnore()> _
    Public Overrides Property TileIndex() As Integer
        Get
            ' Reuses the left-curve tiles three headings on: index 0 draws tile 4, and index 5
            ' draws tile 1.
            Return (Index + 3) Mod 8 + 1
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Private Shared mAngle() As Double = {90, 135, 180, 225, 270, 315, 0, 45}
    Private Shared mCenterX() As Double = {1.5, 1.5, 0.5, -0.5, -1.5, -1.5, -0.5, 0.5}
    Private Shared mCenterY() As Double = {-0.5, 0.5, 1.5, 1.5, 0.5, -0.5, -1.5, -1.5}


    Public Overrides Function GetAngle(ByVal position As Double, ByVal path As Byte) As Double
        Return mAngle(Index) - 45.0 * position
    End Function

    Public Overrides Function GetCartesian(ByVal position As Double, ByVal path As Byte) As Point
        Dim t As Tile
        Dim p As Point
        Dim a As Double
        Dim cr As Double

        t = New Tile(X, Y)
        p = t.GetCartesian
        p.X += TileMapView.mTileDX * mCenterX(Index)
        p.Y -= TileMapView.mTileDY * mCenterY(Index)

        ' Adding 90 gives the bearing from the centre on the right; e.g. index 0 at position 0
        ' gives 180 degrees, which again lands at the middle of the lower edge.
        a = (GetAngle(position, path) + 90) * 2.0 * Math.PI / 360.0

        ' The radius runs from 1.5 to 1.414214 tiles on even headings, reversed on odd ones.
        If Index Mod 2 = 0 Then
            cr = 1.5 - (1.5 - 1.414214) * position
        Else
            cr = 1.5 - (1.5 - 1.414214) * (1.0 - position)
        End If

        p.X += cr * (Math.Cos(a) * TileMapView.mTileDX)
        p.Y -= cr * (Math.Sin(a) * TileMapView.mTileDX)

        Return p
    End Function

    Public Overrides Function PreviousDirection(ByVal path As Byte) As Byte
        Return Index
    End Function

    Public Overrides Function NextDirection(ByVal path As Byte) As Byte
        Return (Index + 3) Mod 8
    End Function
End Class

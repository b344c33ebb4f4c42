' A straight track running through the tile centre along one of eight headings, from the neighbour
' in direction index at position 0 to the opposite neighbour at position 1.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class StraightTrack
    Inherits Track

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    <XmlIgnore()> _
    Public Overrides Property TileIndex() As Integer
        Get
            ' Headings i and i+4 share tiles 25..28; the setter leaves the index unchanged for any
            ' other number.
            Return mTileIndex(Me.Index)
        End Get
        Set(ByVal value As Integer)
            Select Case value
                Case 25
                    Index = 0
                Case 26
                    Index = 1
                Case 27
                    Index = 2
                Case 28
                    Index = 3
            End Select
        End Set
    End Property
    Private Shared mTileIndex() As Integer = {25, 26, 27, 28, 25, 26, 27, 28}

    Private Shared mAngle() As Double = {90, 135, 180, 225, 270, 315, 0, 45}

    Public Overrides Function GetAngle(ByVal position As Double, ByVal path As Byte) As Double
        Return mAngle(Index)
    End Function

    Public Overrides Function GetCartesian(ByVal position As Double, ByVal path As Byte) As Point
        Dim t As Tile
        Dim p As Point
        Dim scale As Double
        Dim a As Double

        t = New Tile(Me.X, Me.Y)
        p = t.GetCartesian
        scale = 1.0
        ' Odd headings are diagonals, so the half-length is stretched by 1.414214 to reach the
        ' corners; e.g. index 1 at position 0 sits 0.707 tile heights back along 135 degrees.
        If Index Mod 2 = 1 Then scale = 1.414214
        a = mAngle(Index) * 2.0 * Math.PI / 360.0
        ' Position 0.5 is the tile centre.
        p.X += scale * ((position - 0.5) * Math.Cos(a) * TileMapView.mTileDY)
        p.Y -= scale * ((position - 0.5) * Math.Sin(a) * TileMapView.mTileDY)
        Return p
    End Function

    Public Overrides Function PreviousDirection(ByVal path As Byte) As Byte
        Return Index
    End Function

    Public Overrides Function NextDirection(ByVal path As Byte) As Byte
        Return (Index + 4) Mod 8
    End Function

    Public Overrides Function IsStraight() As Boolean
        Return True
    End Function
End Class

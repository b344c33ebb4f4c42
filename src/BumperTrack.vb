' A straight track that ends the line: Track.NextTrack stops at it, every path reports blocked,
' and its state shows as a red marker a quarter of the way along.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class BumperTrack
    Inherits StraightTrack

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    <XmlIgnore()> _
  Public Overrides Property TileIndex() As Integer
        Get
            ' Bumper tiles are 33..40, so index 0 gives tile 33 and the setter inverts this.
            Return Index + 32 + 1
        End Get
        Set(ByVal value As Integer)
            Index = value - 32 - 1
        End Set
    End Property

    Public Overrides Sub DrawState(ByVal g As Graphics)
        Dim p As Point
        p = GetCartesian(0.25, 0)
        TileMapView.DrawIndicator(g, p.X, p.Y, Color.Red)
    End Sub

    Public Overrides Function IsBumper() As Boolean
        Return True
    End Function

    Public Overrides Function IsBlocked(ByVal path As Byte) As Boolean
        Return True
    End Function
End Class

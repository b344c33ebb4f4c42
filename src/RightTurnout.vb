Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization

Public Class RightTurnout
    Inherits Turnout

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Path 0 is the straight and path 1 the right curve.
    ''' </summary>
    Protected Overrides Sub CreateTracks()
        'Create Right Turnout object from Straight and Right Curve
        ReDim mPath(1)
        mPath(0) = New StraightTrack()
        mPath(1) = New RightCurve()
    End Sub

    <XmlIgnore()> _
    Public Overrides Property TileIndex() As Integer
        Get
            ' Tiles 17..24 match Index 0..7.
            Return Index + 16 + 1
        End Get
        Set(ByVal value As Integer)
            Index = value - 16 - 1
        End Set
    End Property

End Class

Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization

Public Class LeftTurnout
    Inherits Turnout

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The array order fixes the path numbers: 0 is the straight and 1 the left curve.
    ''' </summary>
    Protected Overrides Sub CreateTracks()
        'Create Left Turnout object from Straight and left Curve
        ReDim mPath(1)
        mPath(0) = New StraightTrack()
        mPath(1) = New LeftCurve()
    End Sub

    <XmlIgnore()> _
    Public Overrides Property TileIndex() As Integer
        Get
            ' Tiles 9..16 match Index 0..7.
            Return Index + 8 + 1
        End Get
        Set(ByVal value As Integer)
            Index = value - 8 - 1
        End Set
    End Property
End Class

Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class Crossing
    Inherits TrackCluster

    'xml serialization requires parameterless constructor
    Public Sub New()

    End Sub

    Protected Overrides Sub CreateTracks()
        'Create Crossing object from two Straight tracks
        ReDim mPath(1)
        mPath(0) = New StraightTrack()
        mPath(1) = New StraightTrack()
    End Sub

    <XmlAttribute()> _
    Public Overrides Property Index() As Byte
        Get
            Return MyBase.Index
        End Get
        Set(ByVal value As Byte)
            ' The base setter gives both children this value first. The second straight is then
            ' turned one step back. For example, Index 0 gives the second straight Index 7.
            MyBase.Index = value
            mPath(0).Index = value
            mPath(1).Index = (value + 7) Mod 8
        End Set
    End Property

    ''' <summary>
    ''' A crossing looks the same turned by four steps, so tiles 29..32 cover all eight indexes.
    ''' </summary>
    Private Shared mTileIndex() As Integer = {29, 30, 31, 32, 29, 30, 31, 32}
    <XmlIgnore()> _
   Public Overrides Property TileIndex() As Integer
        Get
            Return mTileIndex(Index)
        End Get
        Set(ByVal value As Integer)
            Select Case value
                Case 29
                    Index = 0
                Case 30
                    Index = 1
                Case 31
                    Index = 2
                Case 32
                    Index = 3
            End Select
        End Set
    End Property

    'only differs from track clusters by making path 2 a straight piece and say it's not a turnout
    Public Overrides Function IsBlocked(ByVal path As Byte) As Boolean
        ' A route is blocked while the crossing route is occupied.
        Dim p As Byte
        p = (path + 1) Mod 2
        Return PathIsOccupied(p)
    End Function

    Public Overrides Function ConnectedPath(ByVal d As Byte) As Byte
        'return the path through which a segment with direction d is stitched to this track
        If d = PreviousDirection(1) Then Return 1
        If d = NextDirection(1) Then Return 1
        Return 0
    End Function

End Class

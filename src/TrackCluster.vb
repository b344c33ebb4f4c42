' A track made of several component tracks on one tile, such as a turnout or crossing. The
' subclass fills the component array in CreateTracks. Position and heading setters copy each value
' to every component, and each per-path query is answered by the component at that path index. A
' subclass can give its components different relative headings by overriding Index.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public MustInherit Class TrackCluster
    Inherits Track

    'xml serialization requires parameterless constructor
    Public Sub New()
        ' Must run in the constructor, before XML deserialization or any caller sets X, Y or
        ' Index, because those setters loop over mPath.
        CreateTracks()
    End Sub

    Protected MustOverride Sub CreateTracks()

    Protected mPath() As Track


    <XmlAttribute()> _
    Public Overrides Property X() As Integer
        'coordinates and index are synchronized among all tracks
        'tracks in the cluster have relative positions and headings (index values) to each other
        Get
            Return MyBase.X
        End Get
        Set(ByVal value As Integer)
            MyBase.X = value
            For Each t As Track In mPath
                t.X = value
            Next
        End Set
    End Property

    <XmlAttribute()> _
    Public Overrides Property Y() As Integer
        Get
            Return MyBase.Y
        End Get
        Set(ByVal value As Integer)
            MyBase.Y = value
            For Each t As Track In mPath
                t.Y = value
            Next
        End Set
    End Property

    <XmlAttribute()> _
    Public Overrides Property Index() As Byte
        Get
            Return MyBase.Index
        End Get
        Set(ByVal value As Byte)
            MyBase.Index = value
            For Each t As Track In mPath
                t.Index = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' path selects the component, so only 0..UBound(mPath) is valid; the component receives the
    ''' same path number.
    ''' </summary>
    Public Overrides Function GetAngle(ByVal position As Double, ByVal path As Byte) As Double
        Return mPath(path).GetAngle(position, path)
    End Function

    Public Overrides Function GetCartesian(ByVal position As Double, ByVal path As Byte) As Point
        Return mPath(path).GetCartesian(position, path)
    End Function

    Public Overrides Function PreviousDirection(ByVal path As Byte) As Byte
        Return mPath(path).PreviousDirection(path)
    End Function

    Public Overrides Function NextDirection(ByVal path As Byte) As Byte
        Return mPath(path).NextDirection(path)
    End Function

    Public Overrides Function CanDelete() As Boolean
        'a cluster can be deleted if all of its tracks can be deleted.
        For Each t As Track In mPath
            If Not (t.CanDelete()) Then
                Return False
            End If
        Next
        Return True
    End Function
End Class

Imports System.Xml.Serialization


Public MustInherit Class MapItem

    ' The tracks location
    Dim mX As Integer
    Dim mY As Integer


    ' Mark as a legal XML attribute
    <XmlAttribute()> _
    Public Overridable Property X() As Integer
        Get
            Return mX
        End Get
        Set(ByVal Value As Integer)
            mX = Value
        End Set
    End Property


    ' Mark as a legal XML attribute
    <XmlAttribute()> _
    Public Overridable Property Y() As Integer
        Get
            Return mY
        End Get
        Set(ByVal Value As Integer)
            mY = Value
        End Set
    End Property


    '
    ' Avoid serialization bug - derived classes may not serialize
    ' properties with the same name as the base class.  For example,
    ' Every map item has a tile whose index is returned by TileIndex.
    ' However, track items have a TrackIndex.  In this case TrackIndex is
    ' the property that's serialized.  So why do base classes have a
    ' TileIndex at all?  Well, when the base class is used its defined
    ' as the base class, and I don't plan to use it for much more than that.
    '
    <XmlIgnore()> _
    Public MustOverride Property TileIndex() As Integer


    '
    ' Return the coordinate string
    '
Public Function CoordinateString() As String
	   Return "(" & X.ToString & "," & Y.ToString & ")"
End Function


End Class

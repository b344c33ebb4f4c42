' Water scenery whose Index and Level serialize as XML attributes, while TileIndex always reads 0.
Imports System.Xml.Serialization

Public Class Water
    Inherits IndexedScenery

    ''' <summary>
    ''' SceneryList.Resolve treats levels above 1 as deep water.
    ''' </summary>
    Private mLevel As Byte = 1
    <XmlIgnore()> Public Overrides Property TileIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    <XmlAttribute()> Public Overridable Property Level() As Byte
        Get
            Return mLevel
        End Get
        Set(ByVal Value As Byte)
            mLevel = Value
        End Set
    End Property

End Class

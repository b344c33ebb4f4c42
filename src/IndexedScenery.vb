' Adds a byte Index, serialized as an XML attribute, to every scenery kind that inherits it.
Imports System.Xml.Serialization

Public MustInherit Class IndexedScenery
    Inherits Scenery

    <XmlAttribute()> Public Overridable Property Index() As Byte
        Get
            Return mIndex
        End Get
        Set(ByVal Value As Byte)
            mIndex = Value
        End Set
    End Property

    Private mIndex As Byte

End Class

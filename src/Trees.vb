' Tree scenery identified by Index; TileIndex reads 0, ignores writes, and skips XML.
Imports System.Xml.Serialization

Public Class Trees
    Inherits IndexedScenery

    <XmlIgnore()> Public Overrides Property TileIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

End Class

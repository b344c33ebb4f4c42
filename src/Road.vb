' Describes a road item whose Index and Cars bytes serialize as XML attributes, while TileIndex is
' left out of XML.
Imports System.Xml.Serialization

Public Class Road
    Inherits IndexedScenery

    Public Sub New()

    End Sub

    Private mCars As Byte = 0
    ''' <summary>
    ''' Writes are discarded, so reads always give 0.
    ''' </summary>
    <XmlIgnore()> Public Overrides Property TileIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    <XmlAttribute()> Public Property Cars() As Byte
        Get
            Return mCars
        End Get
        Set(ByVal value As Byte)
            mCars = value
        End Set
    End Property

End Class

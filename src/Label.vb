''' <summary>
''' Scenery item that shows text. Its tile index always reads 0, ignores writes and is left out of
''' XML. Anchor (default "Left") and Text (default empty) are stored as XML attributes. OnProperties
''' edits the label in a modal LabelProperties dialog and disposes the dialog once it closes.
''' </summary>
Public Class Label
    Inherits Scenery

    <Xml.Serialization.XmlIgnore()> Public Overrides Property TileIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Private mAnchor As String = "Left"
    Private mText As String = ""

    <Xml.Serialization.XmlAttribute()> Public Property Anchor() As String
        Get
            Return mAnchor
        End Get
        Set(ByVal value As String)
            mAnchor = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    Public Overridable Sub OnProperties()
        Dim properties As New LabelProperties(Me)
        properties.ShowDialog()
        properties.Dispose()
    End Sub

End Class

''' <summary>
''' A scenery item with an index and a fill color. Its tile index always reads 0, ignores writes and
''' is left out of XML. The color is stored as the XML attribute Color through FillColorAsString,
''' which writes Color.Name. On reading, it first tries a named color; if that gives zero alpha and
''' the text is eight characters, it parses AARRGGBB hex, so "80FF0000" gives alpha 128 and red 255.
''' OnProperties edits the building in a modal BuildingProperties dialog.
''' </summary>
Public Class Building
    Inherits IndexedScenery

    Public Const MAX_INDEX As Integer = 32

    Private mFillColor As Color = Color.White

    <Xml.Serialization.XmlIgnore()> Public Overrides Property TileIndex() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property FillColor() As Color
        Get
            Return mFillColor
        End Get
        Set(ByVal value As Color)
            mFillColor = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("Color")> Public Property FillColorAsString() As String
        Get
            Return mFillColor.Name
        End Get
        Set(ByVal Value As String)
            mFillColor = Color.FromName(Value)
            If mFillColor.A = 0 And Value.Length = 8 Then
                Dim r, g, b, a As Integer
                a = Val("&H" + Value.Substring(0, 2))
                r = Val("&H" + Value.Substring(2, 2))
                g = Val("&H" + Value.Substring(4, 2))
                b = Val("&H" + Value.Substring(6, 2))
                mFillColor = Color.FromArgb(a, r, g, b)
            End If
        End Set
    End Property

    Public Overridable Sub OnProperties()
        Dim properties As New BuildingProperties(Me)
        properties.ShowDialog()
    End Sub

End Class

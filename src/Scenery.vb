''' <summary>
''' Abstract MapItem base shared by scenery kinds; it adds no members.
''' </summary>
Public MustInherit Class Scenery
    Inherits MapItem

End Class

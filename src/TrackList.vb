Imports System.Xml.Serialization

''' <summary>
''' The tracks of a layout, as kept for loading and saving.
''' </summary>
Public Class TrackList
    Inherits CollectionBase
    'Collection class, only needed if unique methods or properties are required

    'Property for list indexer
    Default Public Property Item(ByVal Index As Integer) As Track
        Get
            Return CType(List(Index), Track)
        End Get
        Set(ByVal value As Track)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As Track) As Integer
        Return List.Add(Item)
    End Function

    Public Sub Remove(ByVal Item As Track)
        List.Remove(Item)
    End Sub

    ''' <summary>
    ''' Puts each loaded track onto the tile at its coordinates. If two tracks share a tile, the
    ''' later one takes it.
    ''' </summary>
    Public Sub Resolve(ByVal map As TileMap)
        'bind an unarchived track list to a tile map
        Dim t As Tile
        For Each tr As Track In List
            t = map.GetTile(tr.X, tr.Y)
            t.Track = tr
        Next
    End Sub
End Class

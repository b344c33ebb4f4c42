''' <summary>
''' Holds scenery items in a CollectionBase list typed by its add, remove and indexer casts, and
''' Resolve hands each item to the tile at its X and Y from map.GetTile, skipping items for which
''' that returns Nothing. Matching is by exact runtime type, so subclasses are not attached:
''' buildings and labels are stored as objects, trees and roads as their Index (roads also copy
''' Cars), and water goes to mDeepWater when Level exceeds 1, else mWater, so the default level 1 is
''' shallow.
''' </summary>
Public Class SceneryList
    Inherits CollectionBase

    Public Sub New()

    End Sub

    Public Sub Add(ByVal item As Scenery)
        Me.List.Add(item)
    End Sub

    Public Sub Remove(ByVal item As Scenery)
        Me.List.Remove(item)
    End Sub

    Default Public Property Scenery(ByVal Index As Integer) As Scenery
        Get
            Return CType(Me.List.Item(Index), Scenery)
        End Get
        Set(ByVal Item As Scenery)
            Me.List.Item(Index) = Item
        End Set
    End Property

    Public Sub Resolve(ByVal map As TileMap)
        For Each item As Scenery In Me.List
            If [Global].DebugSaveLoad Then Console.WriteLine("Attaching " & item.GetType.ToString & item.CoordinateString & " to " & GetType(Tile).ToString & item.CoordinateString)
            Dim targetTile As Tile = map.GetTile(item.X, item.Y)
            If Not targetTile Is Nothing Then
                If item.GetType Is GetType(Building) Then targetTile.mBuilding = CType(item, Building)
                If item.GetType Is GetType(Label) Then targetTile.Label = CType(item, Label)
                If item.GetType Is GetType(Trees) Then targetTile.mTrees = CType(item, Trees).Index
                If item.GetType Is GetType(Road) Then Dim roadItem As Road = CType(item, Road) : targetTile.mRoads = roadItem.Index : targetTile.mCars = roadItem.Cars
                If item.GetType Is GetType(Water) Then
                    Dim waterItem As Water = CType(item, Water)
                    If waterItem.Level > 1 Then
                        targetTile.mDeepWater = waterItem.Index
                    Else
                        targetTile.mWater = waterItem.Index
                    End If
                End If
            End If
        Next
    End Sub

End Class

' Holds accessory devices in a typed list and, after loading, attaches each device to the tile at
' its X and Y. Resolve links devices to tiles first and then removes any device whose coordinates
' have no tile. AddressIsUsed checks this list and then the turnout device list, so an address
' counts as taken if either kind of device holds it.
Option Strict On

Public Class AccessoryDeviceList
    Inherits DeviceList

    Default Public Property Item(ByVal Index As Integer) As AccessoryDevice
        Get
            Return CType(List(Index), AccessoryDevice)
        End Get
        Set(ByVal value As AccessoryDevice)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal device As AccessoryDevice) As Integer
        Return List.Add(device)
    End Function

    Public Sub Remove(ByVal device As AccessoryDevice)
        List.Remove(device)
    End Sub

    ''' <summary>
    ''' Tiles are looked up through the shared Tile.mTileMap.
    ''' </summary>
    Public Overrides Sub Resolve(ByVal map As TileMap)
        Dim TileClass As Type = GetType(Tile)
        For Each device As AccessoryDevice In List
            If [Global].DebugSaveLoad Then Console.WriteLine("Attaching " & device.GetType.ToString & device.CoordinateString & " to " & TileClass.ToString & device.CoordinateString)
            Dim targetTile As Tile = Tile.mTileMap.GetTile(device.X, device.Y)
            If Not targetTile Is Nothing Then
                ' The first device resolved at a location is attached. Any later device at the
                ' same coordinates stays in the list but is not attached to a tile.
                If targetTile.Accessory Is Nothing Then
                    targetTile.Accessory = device
                Else
                    If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: Another accessory already at this location.")
                End If
            Else
                If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: No tile at this location.")
            End If
        Next
        ' Orphans are removed only after the loop, because removing items from List while
        ' enumerating it in For Each would throw.
        RemoveOrphans()
    End Sub

    ''' <summary>
    ''' The search restarts from the front after every removal, since removing a device changes the
    ''' list. With n orphans this makes n+1 scans.
    ''' </summary>
    Private Sub RemoveOrphans()
        Dim dev As AccessoryDevice = FindFirstOrphan()
        While Not dev Is Nothing
            If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: " & dev.GetType.ToString & dev.CoordinateString & " is orphaned, removing from list. ")
            Remove(dev)
            dev = FindFirstOrphan()
        End While
    End Sub

    Private Function FindFirstOrphan() As AccessoryDevice
        For Each dev As AccessoryDevice In List
            Dim foundTile As Tile = Tile.mTileMap.GetTile(dev.X, dev.Y)
            If foundTile Is Nothing Then Return dev
        Next
        Return Nothing
    End Function

    Public Overrides Function AddressIsUsed(ByVal address As Integer) As Boolean
        For Each dev As Device In List
            If dev.Address = address Then Return True
        Next
        ' If no accessory has the address, the answer comes from the turnout device list.
        Return [Global].Layout.DeviceList.TurnoutDeviceList.AddressIsUsed(address)
    End Function

End Class

''' <summary>
''' Models one grid cell of a layout map, holding its terrain, road, building, label, accessory and
''' track. Trees, water and deep water are stored as 4-bit corner masks (bits 1, 2, 4, 8), and each
''' corner is shared with three neighbouring tiles. GetMaskTileSet picks those four tiles through
''' the shared TileMap, so an add or remove on one corner updates all four tiles together. Track
''' changes also keep the global Layout lists in step. When a track is a turnout, its TurnoutDevice
''' is added to or removed from the device list together with the track.
''' </summary>
Public Class Tile
    Public mChaos As Byte
    Public mCoord As Point
    ''' <summary>
    ''' Corner bitmask using bits 1, 2, 4 and 8, the same scheme as mWater and mDeepWater. A tile
    ''' whose four corners all have trees holds 15.
    ''' </summary>
    Public mTrees As Byte
    ''' <summary>
    ''' Bitmask in bits 1, 2, 4 and 8. RemoveRoads clears one of these bits in each of the four
    ''' even-direction neighbours.
    ''' </summary>
    Public mRoads As Byte
    Public mCars As Byte
    Public mWater As Byte
    Public mDeepWater As Byte
    Public mBuilding As Building
    ''' <summary>
    ''' Shared by every tile. GetNextTile needs it to be set before any neighbour-based method runs.
    ''' </summary>
    Public Shared mTileMap As TileMap
    Public Shared mTileMapView As TileMapView
    Private mTrack As Track
    Private mLabel As Label
    Private mAccessory As AccessoryDevice
    ''' <summary>
    ''' Indexed by direction 0 to 7. Each entry gives the corner bits that the neighbour in that
    ''' direction shares with this tile. For example, entry 0 is 3: GetMaskTileSet places
    ''' GetNextTile(0) in bit 1 for mask 8 and in bit 2 for mask 4, so it shares bits 1 and 2.
    ''' </summary>
    Private mRemovalMask() As Integer = {3, 1, 9, 8, 12, 4, 6, 2}

    Public Property Accessory() As AccessoryDevice
      Get
        Return mAccessory
      End Get
      Set(ByVal value As AccessoryDevice)
        mAccessory = value
      End Set
    End Property

    ''' <summary>
    ''' mCars and mChaos are not checked, so a tile with only those set still counts as empty.
    ''' </summary>
    Public Function IsEmpty() As Boolean
      If Not mTrack Is Nothing Then Return False
      If mTrees > 0 Then Return False
      If mRoads > 0 Then Return False
      If mWater > 0 Then Return False
      If mDeepWater > 0 Then Return False
      If Not mBuilding Is Nothing Then Return False
      If Not mLabel Is Nothing Then Return False
      If Not mAccessory Is Nothing Then Return False
      Return True
    End Function

    ' mLabel
    Public Property Label() As Label
      Get
        Return mLabel
      End Get
      Set(ByVal value As Label)
        mLabel = value
      End Set
    End Property

    ' mTrack
    Public Property Track() As Track
      Get
        Return mTrack
      End Get
      Set(ByVal value As Track)
        mTrack = value
      End Set
    End Property

#Region "Virtual Features"
    ''' <summary>
    ''' Roads block trees anywhere on the tile. Water and deep water only block trees on the corner
    ''' given by mask, so water on corner 2 does not stop a tree on corner 1.
    ''' </summary>
    Public Function CanAddTrees(ByVal mask As Integer) As Boolean
      If mRoads > 0 Then Return False
      If (mWater And mask) Then Return False
      If (mDeepWater And mask) Then Return False
      If Not mBuilding Is Nothing Then Return False
      If Not mAccessory Is Nothing Then Return False
      If Not mTrack Is Nothing Then Return False
      Return True
    End Function

    Public Function CanAddBuilding() As Boolean
      If mRoads > 0 Then Return False
      If mWater > 0 Then Return False
      If mDeepWater > 0 Then Return False
      If Not mBuilding Is Nothing Then Return False
      If Not mAccessory Is Nothing Then Return False
      If Not mTrack Is Nothing Then Return False
      Return True
    End Function

    ''' <summary>
    ''' Returns whatever TileMap.GetTile gives for the neighbouring coordinate. Callers here treat
    ''' Nothing as "no tile there".
    ''' </summary>
    Public Function GetNextTile(ByVal d As Integer) As Tile
      Dim p As Point = mTileMap.GetNextTileCoordinate(mCoord, d)
      Return mTileMap.GetTile(p.X, p.Y)
    End Function

    Public Function GetWater() As Integer
      Return mWater
    End Function

    ''' <summary>
    ''' Clears all water on this tile and also clears the corner bits that neighbours share with it.
    ''' Without the neighbour step, those neighbours would still show water on a corner that touches
    ''' this now-dry tile.
    ''' </summary>
    Public Sub RemoveWater()
      For i As Byte = 0 To 7
        Dim t As Tile = GetNextTile(i)
        If Not t Is Nothing Then
          t.mWater = t.mWater And Not mRemovalMask(i)
        End If
      Next
      mWater = 0
    End Sub

    Public Function GetDeepWater() As Integer
      Return mDeepWater
    End Function

    Public Sub RemoveDeepWater()
      For i As Byte = 0 To 7
        Dim t As Tile = GetNextTile(i)
        If Not t Is Nothing Then
          t.mDeepWater = t.mDeepWater And Not mRemovalMask(i)
        End If
      Next
      mDeepWater = 0
    End Sub

    Public Sub RemoveTrees()
      For i As Byte = 0 To 7
        Dim t As Tile = GetNextTile(i)
        If Not t Is Nothing Then
          t.mTrees = t.mTrees And Not mRemovalMask(i)
        End If
      Next
      mTrees = 0
    End Sub

    Public Sub RemoveRoads()
      ' Only the four even directions are used. Each neighbour loses one road bit: direction 0
      ' loses 4, direction 2 loses 8, direction 4 loses 1 and direction 6 loses 2.
      Dim ta As Tile = GetNextTile(0)
      Dim tb As Tile = GetNextTile(2)
      Dim tc As Tile = GetNextTile(4)
      Dim td As Tile = GetNextTile(6)
      If Not ta Is Nothing Then
        ta.mRoads = ta.mRoads And Not 4
      End If
      If Not tb Is Nothing Then
        tb.mRoads = tb.mRoads And Not 8
      End If
      If Not tc Is Nothing Then
        tc.mRoads = tc.mRoads And Not 1
      End If
      If Not td Is Nothing Then
        td.mRoads = td.mRoads And Not 2
      End If
      mRoads = 0
      mCars = 0
    End Sub

    ''' <summary>
    ''' Drops trees (including the neighbours' shared corners) and the building. Water, roads, label
    ''' and accessory are left in place.
    ''' </summary>
    Public Sub ClearPathForTrack()
      RemoveTrees()
      mBuilding = Nothing
    End Sub

    ''' <summary>
    ''' Finds the four tiles that meet at one corner of this tile. The output is ordered so that t0
    ''' to t3 take bits 1, 2, 4 and 8, and Me always lands in the slot whose bit equals mask. For
    ''' example, mask 4 gives t2 = Me. Any mask other than 1, 2, 4 or 8 returns four Nothings, which
    ''' turns the add and remove methods into no-ops.
    ''' </summary>
    Private Sub GetMaskTileSet(ByVal mask As Integer, ByRef t0 As Tile, ByRef t1 As Tile, ByRef t2 As Tile, ByRef t3 As Tile)
      Select Case mask
        Case 1
          t0 = Me
          t1 = GetNextTile(6)
          t2 = GetNextTile(5)
          t3 = GetNextTile(4)
        Case 2
          t0 = GetNextTile(2)
          t1 = Me
          t2 = GetNextTile(4)
          t3 = GetNextTile(3)
        Case 4
          t0 = GetNextTile(1)
          t1 = GetNextTile(0)
          t2 = Me
          t3 = GetNextTile(2)
        Case 8
          t0 = GetNextTile(0)
          t1 = GetNextTile(7)
          t2 = GetNextTile(6)
          t3 = Me
        Case Else
          t0 = Nothing
          t1 = Nothing
          t2 = Nothing
          t3 = Nothing
      End Select
    End Sub

    Public Sub AddWater(ByVal mask As Integer)
      ' Trees and deep water are cleared from the same corner first, so that a corner never holds
      ' water together with either of them.
      RemoveTrees(mask)
      RemoveDeepWater(mask)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      If Not t0 Is Nothing Then t0.mWater = t0.mWater Or 1
      If Not t1 Is Nothing Then t1.mWater = t1.mWater Or 2
      If Not t2 Is Nothing Then t2.mWater = t2.mWater Or 4
      If Not t3 Is Nothing Then t3.mWater = t3.mWater Or 8
      ' Water removes any building on all four tiles that share the corner, not just on this tile.
      If Not t0 Is Nothing Then t0.mBuilding = Nothing
      If Not t1 Is Nothing Then t1.mBuilding = Nothing
      If Not t2 Is Nothing Then t2.mBuilding = Nothing
      If Not t3 Is Nothing Then t3.mBuilding = Nothing
    End Sub

    Public Sub RemoveWater(ByVal mask As Integer)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      If Not t0 Is Nothing Then t0.mWater = t0.mWater And (Not 1)
      If Not t1 Is Nothing Then t1.mWater = t1.mWater And (Not 2)
      If Not t2 Is Nothing Then t2.mWater = t2.mWater And (Not 4)
      If Not t3 Is Nothing Then t3.mWater = t3.mWater And (Not 8)
    End Sub

    Public Sub AddDeepWater(ByVal mask As Integer)
      ' Mirrors AddWater: shallow water is cleared so the corner holds only one kind of water.
      RemoveTrees(mask)
      RemoveWater(mask)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      If Not t0 Is Nothing Then t0.mDeepWater = t0.mDeepWater Or 1
      If Not t1 Is Nothing Then t1.mDeepWater = t1.mDeepWater Or 2
      If Not t2 Is Nothing Then t2.mDeepWater = t2.mDeepWater Or 4
      If Not t3 Is Nothing Then t3.mDeepWater = t3.mDeepWater Or 8
      If Not t0 Is Nothing Then t0.mBuilding = Nothing
      If Not t1 Is Nothing Then t1.mBuilding = Nothing
      If Not t2 Is Nothing Then t2.mBuilding = Nothing
      If Not t3 Is Nothing Then t3.mBuilding = Nothing
    End Sub

    Public Sub RemoveDeepWater(ByVal mask As Integer)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      If Not t0 Is Nothing Then t0.mDeepWater = t0.mDeepWater And (Not 1)
      If Not t1 Is Nothing Then t1.mDeepWater = t1.mDeepWater And (Not 2)
      If Not t2 Is Nothing Then t2.mDeepWater = t2.mDeepWater And (Not 4)
      If Not t3 Is Nothing Then t3.mDeepWater = t3.mDeepWater And (Not 8)
    End Sub

    Public Sub AddTrees(ByVal mask As Integer)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      ' Every tile is checked before any is changed. If one refuses, nothing is planted, so no
      ' tree is left showing on only part of a corner.
      If Not t0 Is Nothing Then
        If Not t0.CanAddTrees(1) Then Exit Sub
      End If
      If Not t1 Is Nothing Then
        If Not t1.CanAddTrees(2) Then Exit Sub
      End If
      If Not t2 Is Nothing Then
        If Not t2.CanAddTrees(4) Then Exit Sub
      End If
      If Not t3 Is Nothing Then
        If Not t3.CanAddTrees(8) Then Exit Sub
      End If
      If Not t0 Is Nothing Then t0.mTrees = t0.mTrees Or 1
      If Not t1 Is Nothing Then t1.mTrees = t1.mTrees Or 2
      If Not t2 Is Nothing Then t2.mTrees = t2.mTrees Or 4
      If Not t3 Is Nothing Then t3.mTrees = t3.mTrees Or 8
    End Sub

    Public Sub RemoveTrees(ByVal mask As Integer)
      Dim t0 As Tile
      Dim t1 As Tile
      Dim t2 As Tile
      Dim t3 As Tile
      GetMaskTileSet(mask, t0, t1, t2, t3)
      If Not t0 Is Nothing Then t0.mTrees = t0.mTrees And (Not 1)
      If Not t1 Is Nothing Then t1.mTrees = t1.mTrees And (Not 2)
      If Not t2 Is Nothing Then t2.mTrees = t2.mTrees And (Not 4)
      If Not t3 Is Nothing Then t3.mTrees = t3.mTrees And (Not 8)
    End Sub
#End Region

#Region "Track Functions"
    Public Sub RemoveTrack()
      If Not mTrack Is Nothing Then
        ' The turnout's device is removed from the global device list before the track itself is
        ' removed. Otherwise the device would stay listed with no track.
        If mTrack.IsTurnout Then
          Dim t As Turnout = CType(mTrack, Turnout)
          If Not t.Device Is Nothing Then
            [Global].Layout.DeviceList.TurnoutDeviceList.Remove(t.Device)
          End If
        End If
        [Global].Layout.TrackList.Remove(mTrack)
        mTrack = Nothing
      End If
    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
      mCoord = New Point(x, y)
      ' mTrack is still Nothing at this point, so the RemoveTrack inside Clear does nothing.
      Clear()
    End Sub

    Public Sub Randomize()
      ' Rnd returns a value in [0, 1), so the result is 0 to 255 and fits in the Byte.
      mChaos = Int(256 * Rnd())
    End Sub

    ''' <summary>
    ''' Calls RemoveTrack rather than just setting mTrack to Nothing, so the global lists drop the
    ''' track. Neighbours' corner and road bits are left unchanged, and mChaos keeps its value.
    ''' </summary>
    Public Sub Clear()
      RemoveTrack()
      mTrees = 0
      mWater = 0
      mDeepWater = 0
      mRoads = 0
      mCars = 0
      mBuilding = Nothing
      mLabel = Nothing
      Accessory = Nothing
    End Sub

    Public Function GetCartesian() As Point
      ' Converts grid coordinates to drawing coordinates using the shared tile size. For example,
      ' tile (3, 2) with a tile width of 32 has X = 96.
      Return New Point(mCoord.X * TileMapView.mTileDX, mCoord.Y * TileMapView.mTileDY)
    End Function

    Public Sub SetTrackIndex(ByVal index As Byte)
      ' Passing the same index again keeps the existing track, and so keeps its turnout device and
      ' address.
      If Not mTrack Is Nothing AndAlso mTrack.TileIndex = index Then
        Exit Sub
      End If
      ' The old track is removed before the index is checked. An index above 40 therefore leaves
      ' the tile with no track.
      RemoveTrack()
      If index = 0 Then
        Exit Sub
      ElseIf index <= 8 Then
        mTrack = New LeftCurve
      ElseIf index <= 16 Then
        mTrack = New LeftTurnout
      ElseIf index <= 24 Then
        mTrack = New RightTurnout
      ElseIf index <= 28 Then
        mTrack = New StraightTrack
      ElseIf index <= 32 Then
        mTrack = New Crossing
      ElseIf index <= 40 Then
        mTrack = New BumperTrack
      Else
        Exit Sub
      End If
      mTrack.TileIndex = index
      mTrack.X = mCoord.X
      mTrack.Y = mCoord.Y
      [Global].Layout.TrackList.Add(mTrack)
      ' Each new turnout gets a fresh device that links back to it. Its address comes from
      ' FindUnusedAddress, and the device is registered in TurnoutDeviceList, which RemoveTrack
      ' later removes it from.
      If mTrack.IsTurnout Then
        Dim t As Turnout = CType(mTrack, Turnout)
        t.Device = New TurnoutDevice
        t.Device.Turnout = t
        t.Device.Address = [Global].Layout.DeviceList.AccessoryDeviceList.FindUnusedAddress
        [Global].Layout.DeviceList.TurnoutDeviceList.Add(t.Device)
      End If
    End Sub
#End Region
End Class

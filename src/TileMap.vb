''' <summary>
''' Holds the layout's grid of tiles and turns editor actions at tile coordinates into changes on
''' those tiles and on the shared [Global].Layout object: track links, roads, water, trees, rolling
''' stock, sensors and accessory devices. Track links are kept as 8-bit direction masks that must
''' match an entry of the fixed mConnections table, and a tile stores the matching table index. Most
''' editing methods mark the layout dirty, and SaveSnapshot stores the whole layout as an XML string
''' on a capped undo stack. Undo, Redo, SaveFile and LoadFile all move data through the
''' Serialization property. The constructor builds the table, then runs CreateTiles and then
''' NewFile, so the grid and first snapshot exist before any other member is used.
''' </summary>
Public Class TileMap
    Private Const FILE_VERSION As Integer = 1

    ' list of all possible connections for a tile
    Private mConnections() As Byte

    ''' <summary>
    ''' Grid size; CreateTiles allocates indices 0 through this value inclusive, while
    ''' ValidTileCoordinate and GetTile accept only 0 through one less.
    ''' </summary>
    Private mWidth As Integer
    Private mHeight As Integer
    Private mTile(,) As Tile ' tile[x][y]

    ''' <summary>
    ''' Set by SaveFile while it homes rolling stock and writes the file; Update skips simulator
    ''' steps until it is cleared again.
    ''' </summary>
    Private mSimulatorPaused As Boolean = False

    ''' <summary>
    ''' Serialized layout strings, oldest at index 1 because Collection is 1-based; SaveSnapshot
    ''' caps the count at 20.
    ''' </summary>
    Private mUndoStack As Collection = New Collection
    ''' <summary>
    ''' 1-based index of the entry matching the current layout; it is 0 only while NewFile or
    ''' LoadFile resets the stack.
    ''' </summary>
    Private mCurrentSnapshot As Integer
    ''' <summary>
    ''' Net step count since the last reset: SaveSnapshot and Redo add one and Undo subtracts one.
    ''' Unlike mCurrentSnapshot it keeps growing when the stack drops its oldest entry, so it can be
    ''' compared with mCleanSnapshot.
    ''' </summary>
    Private mRunningSnapshot As Integer
    ''' <summary>
    ''' Value of mRunningSnapshot when the layout was last saved or reset, or -1 once that state has
    ''' been cut off the stack; Dirty is true whenever the two differ.
    ''' </summary>
    Private mCleanSnapshot As Integer
    ''' <summary>
    ''' Directions are numbered 0 to 7, so loops use this as an inclusive upper bound.
    ''' </summary>
    Public Function GetMaxDirection() As Byte
        Return 7
    End Function
    ''' <summary>
    ''' Packs eight 0/1 flags into a mask with c0 as bit 0 and c7 as bit 7, where bit d stands for a
    ''' link in direction d as numbered by GetDirection. For example, flags (1,0,0,0,1,0,0,0) give 1
    ''' + 16 = 17.
    ''' </summary>
    Private Function CreateConnection(ByVal c0 As Byte, ByVal c1 As Byte, ByVal c2 As Byte, ByVal c3 As Byte, ByVal c4 As Byte, ByVal c5 As Byte, ByVal c6 As Byte, ByVal c7 As Byte) As Byte
        Return (c7 << 7) Or (c6 << 6) Or (c5 << 5) Or (c4 << 4) Or (c3 << 3) Or (c2 << 2) Or (c1 << 1) Or (c0 << 0)
    End Function
    ''' <summary>
    ''' A tile with no track reports mask 0, so callers can set or clear bits on an empty tile the
    ''' same way as on a track tile.
    ''' </summary>
    Private Function GetConnections(ByVal tile As Tile) As Byte
        If tile.Track Is Nothing Then Return 0
        Return mConnections(tile.Track.TileIndex)
    End Function
    ''' <summary>
    ''' True when bit d of the tile's mask is set; x and y are not range-checked here.
    ''' </summary>
    Private Function IsConnected(ByVal x As Integer, ByVal y As Integer, ByVal d As Byte) As Boolean
        Dim c As Byte = GetConnections(mTile(x, y))
        Return (c And (1 << d)) <> 0
    End Function
    ''' <summary>
    ''' Scans columns left to right and returns the first column that holds a non-empty tile. An
    ''' all-empty grid also yields 0, the same result as content in column 0.
    ''' </summary>
    Public ReadOnly Property MinX() As Integer
        Get
            Dim x As Integer
            Dim y As Integer
            For x = 0 To mWidth
                For y = 0 To mHeight
                    If Not mTile(x, y).IsEmpty Then
                        Return x
                    End If
                Next
            Next
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Same scan as MinX but row by row, giving the lowest row with content, or 0 when there is
    ''' none.
    ''' </summary>
    Public ReadOnly Property MinY() As Integer
        Get
            Dim x As Integer
            Dim y As Integer
            For y = 0 To mHeight
                For x = 0 To mWidth
                    If Not mTile(x, y).IsEmpty Then
                        Return y
                    End If
                Next
            Next
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Scans columns from the highest index down, giving the rightmost column with content, or 0
    ''' when the grid is empty.
    ''' </summary>
    Public ReadOnly Property MaxX() As Integer
        Get
            Dim x As Integer
            Dim y As Integer
            For x = mWidth To 0 Step -1
                For y = mHeight To 0 Step -1
                    If Not mTile(x, y).IsEmpty Then
                        Return x
                    End If
                Next
            Next
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Highest row with content, scanning rows from the top index down; 0 when the grid is empty.
    ''' </summary>
    Public ReadOnly Property MaxY() As Integer
        Get
            Dim x As Integer
            Dim y As Integer
            For y = mHeight To 0 Step -1
                For x = mWidth To 0 Step -1
                    If Not mTile(x, y).IsEmpty Then
                        Return y
                    End If
                Next
            Next
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Only the getter has effect; assigning a value leaves the grid size unchanged.
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing for coordinates outside 0..Width-1 and 0..Height-1, so GetTrack and other
    ''' callers can probe neighbours without their own range checks.
    ''' </summary>
    Public Function GetTile(ByVal x As Integer, ByVal y As Integer) As Tile
        If (x >= 0) And (x < Width) And (y >= 0) And (y < mHeight) Then
            Return mTile(x, y)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The table lists every track mask a tile may hold, and a track's TileIndex points into it.
    ''' Index 0 is no link and indices 33 to 40 are single ends for directions 0 to 7. The other
    ''' indices are two-, three- or four-direction combinations. It is built before CreateTiles and
    ''' NewFile, which then set up the 256 by 256 grid and the first snapshot.
    ''' </summary>
    Sub New()
        ' create connection bitmaps
        mConnections = New Byte() { _
                CreateConnection(0, 0, 0, 0, 0, 0, 0, 0), _
                CreateConnection(1, 0, 0, 0, 0, 1, 0, 0), _
                CreateConnection(0, 1, 0, 0, 0, 0, 1, 0), _
                CreateConnection(0, 0, 1, 0, 0, 0, 0, 1), _
                CreateConnection(1, 0, 0, 1, 0, 0, 0, 0), _
                CreateConnection(0, 1, 0, 0, 1, 0, 0, 0), _
                CreateConnection(0, 0, 1, 0, 0, 1, 0, 0), _
                CreateConnection(0, 0, 0, 1, 0, 0, 1, 0), _
                CreateConnection(0, 0, 0, 0, 1, 0, 0, 1), _
                CreateConnection(1, 0, 0, 0, 1, 1, 0, 0), _
                CreateConnection(0, 1, 0, 0, 0, 1, 1, 0), _
                CreateConnection(0, 0, 1, 0, 0, 0, 1, 1), _
                CreateConnection(1, 0, 0, 1, 0, 0, 0, 1), _
                CreateConnection(1, 1, 0, 0, 1, 0, 0, 0), _
                CreateConnection(0, 1, 1, 0, 0, 1, 0, 0), _
                CreateConnection(0, 0, 1, 1, 0, 0, 1, 0), _
                CreateConnection(0, 0, 0, 1, 1, 0, 0, 1), _
                CreateConnection(1, 0, 0, 1, 1, 0, 0, 0), _
                CreateConnection(0, 1, 0, 0, 1, 1, 0, 0), _
                CreateConnection(0, 0, 1, 0, 0, 1, 1, 0), _
                CreateConnection(0, 0, 0, 1, 0, 0, 1, 1), _
                CreateConnection(1, 0, 0, 0, 1, 0, 0, 1), _
                CreateConnection(1, 1, 0, 0, 0, 1, 0, 0), _
                CreateConnection(0, 1, 1, 0, 0, 0, 1, 0), _
                CreateConnection(0, 0, 1, 1, 0, 0, 0, 1), _
                CreateConnection(1, 0, 0, 0, 1, 0, 0, 0), _
                CreateConnection(0, 1, 0, 0, 0, 1, 0, 0), _
                CreateConnection(0, 0, 1, 0, 0, 0, 1, 0), _
                CreateConnection(0, 0, 0, 1, 0, 0, 0, 1), _
                CreateConnection(1, 0, 0, 1, 1, 0, 0, 1), _
                CreateConnection(1, 1, 0, 0, 1, 1, 0, 0), _
                CreateConnection(0, 1, 1, 0, 0, 1, 1, 0), _
                CreateConnection(0, 0, 1, 1, 0, 0, 1, 1), _
                CreateConnection(1, 0, 0, 0, 0, 0, 0, 0), _
                CreateConnection(0, 1, 0, 0, 0, 0, 0, 0), _
                CreateConnection(0, 0, 1, 0, 0, 0, 0, 0), _
                CreateConnection(0, 0, 0, 1, 0, 0, 0, 0), _
                CreateConnection(0, 0, 0, 0, 1, 0, 0, 0), _
                CreateConnection(0, 0, 0, 0, 0, 1, 0, 0), _
                CreateConnection(0, 0, 0, 0, 0, 0, 1, 0), _
                CreateConnection(0, 0, 0, 0, 0, 0, 0, 1) _
            }
        mWidth = 256
        mHeight = 256

        ' initialize tiles
        CreateTiles()

        NewFile()
    End Sub
    ''' <summary>
    ''' Advances the simulator by dt unless SaveFile has paused it.
    ''' </summary>
    Public Sub Update(ByVal dt As Double)
        If mSimulatorPaused Then Return
        [Global].Layout.DeviceList.UpdateSimulator(dt)
    End Sub
    ''' <summary>
    ''' Calls Randomize on every tile, including index 256 in both axes. Inside this class an
    ''' unqualified Randomize() call resolves to this method, not to the VB random-seed routine.
    ''' </summary>
    Public Sub Randomize()
        Dim x As Integer
        Dim y As Integer
        For x = 0 To mWidth
            For y = 0 To mHeight
                mTile(x, y).Randomize()
            Next y
        Next x
    End Sub
    ''' <summary>
    ''' Accepts 0..mWidth-1 and 0..mHeight-1; each editing method checks its points with this before
    ''' touching mTile.
    ''' </summary>
    Public Function ValidTileCoordinate(ByVal p As Point) As Boolean
        If p.X < 0 Then Return False
        If p.X >= mWidth Then Return False
        If p.Y < 0 Then Return False
        If p.Y >= mHeight Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Maps the unit step from a to b to a direction from 0 to 7, going clockwise from +Y (0 north,
    ''' 2 east, 4 south, 6 west). It returns -1 when the points are equal or not neighbours.
    ''' Swapping the arguments gives the opposite direction (d + 4) mod 8; for example, (+1,+1) is 1
    ''' and (-1,-1) is 5.
    ''' </summary>
    Public Function GetDirection(ByVal a As Point, ByVal b As Point) As Integer
        Dim dx As Integer = b.X - a.X
        Dim dy As Integer = b.Y - a.Y
        If ((dx = 0) And (dy = +1)) Then Return 0
        If ((dx = +1) And (dy = +1)) Then Return 1
        If ((dx = +1) And (dy = +0)) Then Return 2
        If ((dx = +1) And (dy = -1)) Then Return 3
        If ((dx = 0) And (dy = -1)) Then Return 4
        If ((dx = -1) And (dy = -1)) Then Return 5
        If ((dx = -1) And (dy = 0)) Then Return 6
        If ((dx = -1) And (dy = +1)) Then Return 7
        Return -1
    End Function
    ''' <summary>
    ''' Inverse of GetDirection: adds the direction's unit step to a. A d above 7 leaves both steps
    ''' at 0 and returns a itself, and the result may lie off the map.
    ''' </summary>
    Public Function GetNextTileCoordinate(ByVal a As Point, ByVal d As Byte) As Point
        Dim p As Point
        Dim dx As Integer
        Dim dy As Integer

        Select Case d
            Case 0
                dx = 0
                dy = 1
            Case 1
                dx = 1
                dy = 1
            Case 2
                dx = 1
                dy = 0
            Case 3
                dx = 1
                dy = -1
            Case 4
                dx = 0
                dy = -1
            Case 5
                dx = -1
                dy = -1
            Case 6
                dx = -1
                dy = 0
            Case 7
                dx = -1
                dy = 1
        End Select

        p.X = a.X + dx
        p.Y = a.Y + dy

        Return p
    End Function
    ''' <summary>
    ''' Adds a link between two neighbouring tiles on both ends at once, so the two masks stay in
    ''' agreement. Nothing changes unless both new masks exist in mConnections.
    ''' </summary>
    Public Function ConnectTrack(ByVal a As Point, ByVal b As Point) As Boolean
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return False
        If (Not ValidTileCoordinate(b)) Then Return False

        ' find direction between pts (tile coordinates)
        Dim da As Integer = GetDirection(a, b)
        Dim db As Integer = GetDirection(b, a)

        ' validate direction
        If (da < 0) Then Return False
        If (db < 0) Then Return False

        ' setup new connection
        Dim ca As Integer = GetConnections(mTile(a.X, a.Y)) Or (1 << da)
        Dim cb As Integer = GetConnections(mTile(b.X, b.Y)) Or (1 << db)

        ' lookup connection type index
        Dim i As Integer
        Dim ia As Integer = -1
        Dim ib As Integer = -1
        ' Linear search over the whole table; if a mask appeared twice, the later index would win.
        ' A mask with no entry, such as 7 (directions 0, 1 and 2), makes the call fail.
        For i = 0 To mConnections.Length - 1
            If (ca = mConnections(i)) Then ia = i
            If (cb = mConnections(i)) Then ib = i
        Next i

        ' validate connection type index
        If (ia < 0) Then Return False
        If (ib < 0) Then Return False

        ' set tile connections
        mTile(a.X, a.Y).SetTrackIndex(ia)
        mTile(b.X, b.Y).SetTrackIndex(ib)

        mTile(a.X, a.Y).ClearPathForTrack()
        mTile(b.X, b.Y).ClearPathForTrack()

        ' clear intersecting buildings
        If (a.X <> b.X) And (a.Y <> b.Y) Then
            mTile(a.X, b.Y).mBuilding = Nothing
            mTile(b.X, a.Y).mBuilding = Nothing
        End If

        ' make dirty
        [Global].Layout.Dirty = True

        ' success
        Return True
    End Function
    ''' <summary>
    ''' Road bits are 1 north, 2 east, 4 south and 8 west, set on both tiles. Diagonal or
    ''' non-adjacent pairs set no bit but still clear paths, mark the layout dirty and return True.
    ''' </summary>
    Public Function ConnectRoads(ByVal a As Point, ByVal b As Point) As Boolean
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return False
        If Not ValidTileCoordinate(b) Then Return False

        Dim sa As Tile = mTile(a.X, a.Y)
        Dim sb As Tile = mTile(b.X, b.Y)

        ' find direction between pts (tile coordinates)
        Select Case GetDirection(a, b)
            Case 0 ' north
                sa.mRoads = sa.mRoads Or 1
                sb.mRoads = sb.mRoads Or CByte(4)
            Case 2 ' east
                sa.mRoads = sa.mRoads Or 2
                sb.mRoads = sb.mRoads Or CByte(8)
            Case 4 ' south
                sa.mRoads = sa.mRoads Or CByte(4)
                sb.mRoads = sb.mRoads Or 1
            Case 6
                sa.mRoads = sa.mRoads Or CByte(8)
                sb.mRoads = sb.mRoads Or 2
        End Select

        ' clear old path
        sa.ClearPathForTrack()
        sb.ClearPathForTrack()

        ' make dirty
        [Global].Layout.Dirty = True

        ' success
        Return True
    End Function
    ''' <summary>
    ''' Mirror of ConnectTrack: it clears the link bit on both ends and stores the new index only on
    ''' tiles that hold a track. A neighbour with no track gives mask 0, which matches index 0, so
    ''' removal toward empty ground succeeds; a point off the map returns False.
    ''' </summary>
    Public Function Disconnect(ByVal a As Point, ByVal b As Point) As Boolean
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return False
        If (Not ValidTileCoordinate(b)) Then Return False

        ' find direction between pts (tile coordinates)
        Dim da As Integer = GetDirection(a, b)
        Dim db As Integer = GetDirection(b, a)

        ' validate direction
        If (da < 0) Then Return False
        If (db < 0) Then Return False

        ' setup new connection
        Dim ca As Integer = GetConnections(mTile(a.X, a.Y)) And (Not (1 << da))
        Dim cb As Integer = GetConnections(mTile(b.X, b.Y)) And (Not (1 << db))

        ' lookup connection type index
        Dim i As Integer
        Dim ia As Integer = -1
        Dim ib As Integer = -1
        For i = 0 To mConnections.Length - 1
            If (ca = mConnections(i)) Then ia = i
            If (cb = mConnections(i)) Then ib = i
        Next i

        ' validate connection type index
        If (ia < 0) Then Return False
        If (ib < 0) Then Return False

        ' set tile connections
        If Not (mTile(a.X, a.Y).Track Is Nothing) Then mTile(a.X, a.Y).SetTrackIndex(ia)
        If Not (mTile(b.X, b.Y).Track Is Nothing) Then mTile(b.X, b.Y).SetTrackIndex(ib)

        ' make dirty
        [Global].Layout.Dirty = True

        ' success
        Return True
    End Function
    ''' <summary>
    ''' Tries to drop every link of the tile by calling Disconnect toward all eight neighbours, and
    ''' the second pass retries links refused in the first. For index 9 (bits 0, 4 and 5), pass one
    ''' refuses bit 0, then clears 4 (leaving 33, index 1) and 5 (leaving 1, index 33); pass two
    ''' clears bit 0. Dirty is set even when the tile had no track.
    ''' </summary>
    Public Sub RemoveTrack(ByVal a As Point)
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return

        ' get track
        Dim t As Tile = mTile(a.X, a.Y)
        If Not (t.Track Is Nothing) Then
            ' disconnect track
            Dim d As Byte
            For d = 0 To GetMaxDirection()
                Disconnect(a, GetNextTileCoordinate(a, d))
            Next d
            For d = 0 To GetMaxDirection()
                Disconnect(a, GetNextTileCoordinate(a, d))
            Next d
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Acts only on a track tile that has no rolling stock and is not a bumper. The locomotive and
    ''' its device refer to each other. The device's address comes from FindUnusedAddress before the
    ''' device is added to LocomotiveDeviceList.
    ''' </summary>
    Public Sub AddLocomotive(ByVal a As Point)
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return

        ' get track
        Dim t As Track = mTile(a.X, a.Y).Track
        If (t Is Nothing) Then Return
        If Not (t.Stock Is Nothing) Then Return
        If t.IsBumper Then Return

        ' construct
        Dim l As Locomotive = New Locomotive
        l.PlaceOnTrack(t)
        [Global].Layout.StockList.Add(l)

        ' create LocomotiveDevice
        l.Device = New LocomotiveDevice

        ' register locomotive device
        l.Device.Locomotive = l

        ' find next free address
        l.Device.Address = [Global].Layout.DeviceList.LocomotiveDeviceList.FindUnusedAddress()

        ' add to registry
        [Global].Layout.DeviceList.LocomotiveDeviceList.Add(l.Device)

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same checks as AddLocomotive, but a boxcar gets no device or address.
    ''' </summary>
    Public Sub AddBoxcar(ByVal a As Point)
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return

        ' get track
        Dim t As Track = mTile(a.X, a.Y).Track
        If (t Is Nothing) Then Return
        If Not (t.Stock Is Nothing) Then Return
        If t.IsBumper Then Return

        ' construct
        Dim b As Boxcar = New Boxcar
        b.PlaceOnTrack(t)
        [Global].Layout.StockList.Add(b)

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Dirty is set only when the track accepts a sensor.
    ''' </summary>
    Public Sub AddSensor(ByVal a As Point)
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return

        ' get track
        Dim t As Track = mTile(a.X, a.Y).Track
        If (t Is Nothing) Then Return

        If t.CanAddSensor Then
            ' add sensor
            t.AddSensor()

            ' make dirty
            [Global].Layout.Dirty = True
        End If
    End Sub
    ''' <summary>
    ''' A tile takes one accessory, so a second call on the same tile does nothing. The device
    ''' records the tile coordinates and gets an unused address before it is registered.
    ''' </summary>
    Public Sub AddAccessory(ByVal a As Point)
        ' validate tile coordinates
        If (Not ValidTileCoordinate(a)) Then Return

        ' get tile
        Dim tile As Tile = mTile(a.X, a.Y)
        If (tile.Accessory Is Nothing) Then
            Dim accessory As AccessoryDevice = New AccessoryDevice
            accessory.X = a.X
            accessory.Y = a.Y

            ' find next free address
            accessory.Address = [Global].Layout.DeviceList.AccessoryDeviceList.FindUnusedAddress()

            tile.Accessory = accessory
            [Global].Layout.DeviceList.AccessoryDeviceList.Add(accessory)

            ' make dirty
            [Global].Layout.Dirty = True
        End If
    End Sub
    ''' <summary>
    ''' Opens one editor in the order label, track, building, accessory, road; only the first item
    ''' present is edited. The road dialog copies mCars back only when it is closed with OK.
    ''' </summary>
    Public Sub OnProperties(ByVal a As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile
        Dim t As Tile = mTile(a.X, a.Y)

        ' edit label
        If Not t.Label Is Nothing Then
            t.Label.OnProperties()
            Return
        End If

        ' edit track
        If Not t.Track Is Nothing Then
            t.Track.OnProperties()
            Return
        End If

        ' edit building
        If Not t.mBuilding Is Nothing Then
            t.mBuilding.OnProperties()
            Return
        End If

        ' edit accessory device
        If Not t.Accessory Is Nothing Then
            t.Accessory.OnProperties()
            Return
        End If

        ' edit road
        If t.mRoads > 0 Then
            Dim f As RoadProperties = New RoadProperties
            f.Cars = t.mCars
            If f.ShowDialog() = DialogResult.OK Then
                t.mCars = f.Cars
            End If
        End If
    End Sub
    ''' <summary>
    ''' Chooses a quarter of the tile by comparing the point p with the tile origin o from
    ''' GetCartesian. p.Y &lt; o.Y with p.X &lt; o.X gives 1, and other points with p.Y &lt; o.Y
    ''' give 2. Otherwise p.X &gt; o.X gives 4, and anything else gives 8. For example, with
    ''' o=(100,50), p=(90,40) gives 1 and p=(100,60) gives 8.
    ''' </summary>
    Public Sub AddWater(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.AddWater(1)
            Else
                t.AddWater(2)
            End If
        Else
            If p.X > o.X Then
                t.AddWater(4)
            Else
                t.AddWater(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same quarter choice as AddWater, clearing that water flag instead.
    ''' </summary>
    Public Sub RemoveWater(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.RemoveWater(1)
            Else
                t.RemoveWater(2)
            End If
        Else
            If p.X > o.X Then
                t.RemoveWater(4)
            Else
                t.RemoveWater(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same quarter choice as AddWater, applied to the deep-water flags.
    ''' </summary>
    Public Sub AddDeepWater(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.AddDeepWater(1)
            Else
                t.AddDeepWater(2)
            End If
        Else
            If p.X > o.X Then
                t.AddDeepWater(4)
            Else
                t.AddDeepWater(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same quarter choice as AddWater, clearing that deep-water flag.
    ''' </summary>
    Public Sub RemoveDeepWater(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.RemoveDeepWater(1)
            Else
                t.RemoveDeepWater(2)
            End If
        Else
            If p.X > o.X Then
                t.RemoveDeepWater(4)
            Else
                t.RemoveDeepWater(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same quarter choice as AddWater, applied to the tree flags.
    ''' </summary>
    Public Sub AddTrees(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.AddTrees(1)
            Else
                t.AddTrees(2)
            End If
        Else
            If p.X > o.X Then
                t.AddTrees(4)
            Else
                t.AddTrees(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' Same quarter choice as AddWater, clearing that tree flag.
    ''' </summary>
    Public Sub RemoveTrees(ByVal a As Point, ByVal p As Point)
        ' validate tile coordinates
        If Not ValidTileCoordinate(a) Then Return

        ' get tile and origin
        Dim t As Tile = mTile(a.X, a.Y)
        Dim o As Point = t.GetCartesian

        If p.Y < o.Y Then
            If p.X < o.X Then
                t.RemoveTrees(1)
            Else
                t.RemoveTrees(2)
            End If
        Else
            If p.X > o.X Then
                t.RemoveTrees(4)
            Else
                t.RemoveTrees(8)
            End If
        End If

        ' make dirty
        [Global].Layout.Dirty = True
    End Sub
    ''' <summary>
    ''' The getter rebuilds Layout.SceneryList from the tiles and returns the whole Layout as XML,
    ''' so reading it changes SceneryList. The setter empties every tile and the layout, replaces
    ''' [Global].Layout with the parsed object and links it back onto the tiles.
    ''' </summary>
    Private Property Serialization() As String
        Get
            ' clear 'scenery' list before serializing
            [Global].Layout.SceneryList.Clear()

            Dim x As Integer
            Dim y As Integer
            For x = 0 To mWidth
                For y = 0 To mHeight
                    ' add buildings to 'scenery' list before serializing
                    Dim b As Building = mTile(x, y).mBuilding
                    ' A building or label can be referenced from several tiles; adding it only at
                    ' the tile that matches its own X and Y lists it once.
                    If Not (b Is Nothing) Then
                        If (x = b.X And y = b.Y) Then
                            [Global].Layout.SceneryList.Add(b)
                        End If
                    End If

                    ' add labels to 'scenery' list before serializing
                    Dim l As Label = mTile(x, y).Label
                    If Not (l Is Nothing) Then
                        If (x = l.X And y = l.Y) Then
                            [Global].Layout.SceneryList.Add(l)
                        End If
                    End If

                    ' add roads to 'scenery' list before serializing
                    If (mTile(x, y).mRoads > 0) Then
                        Dim r As Road = New Road
                        r.X = x
                        r.Y = y
                        r.Index = mTile(x, y).mRoads
                        r.Cars = mTile(x, y).mCars
                        [Global].Layout.SceneryList.Add(r)
                    End If

                    ' add trees to 'scenery' list before serializing
                    If (mTile(x, y).mTrees > 0) Then
                        Dim t As Trees = New Trees
                        t.X = x
                        t.Y = y
                        t.Index = mTile(x, y).mTrees
                        [Global].Layout.SceneryList.Add(t)
                    End If

                    ' add water to 'scenery' list before serializing
                    If (mTile(x, y).mWater > 0) Then
                        Dim s As Water = New Water
                        s.X = x
                        s.Y = y
                        s.Index = mTile(x, y).mWater
                        ' Level 1 marks the mWater flags and level 2 below marks the mDeepWater
                        ' flags, so a tile with both becomes two entries.
                        s.Level = 1
                        [Global].Layout.SceneryList.Add(s)
                    End If

                    ' add deep water to 'scenery' list before serializing
                    If (mTile(x, y).mDeepWater > 0) Then
                        Dim s As Water = New Water
                        s.X = x
                        s.Y = y
                        s.Index = mTile(x, y).mDeepWater
                        s.Level = 2
                        [Global].Layout.SceneryList.Add(s)
                    End If
                Next y
            Next x

            ' serialize global.layout object into string
            Dim sx As New System.Xml.Serialization.XmlSerializer(GetType(Layout))
            Dim xns As New System.Xml.Serialization.XmlSerializerNamespaces
            ' Mapping the empty prefix to the empty namespace stops the serializer from writing
            ' its default xsi and xsd namespace declarations on the root element.
            xns.Add("", "")
            Dim stream As New System.IO.MemoryStream()
            sx.Serialize(stream, [Global].Layout, xns)
            ' Rewinds so the reader starts at the beginning of what was just written.
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim reader As New System.IO.StreamReader(stream)
            Return reader.ReadToEnd()
        End Get
        Set(ByVal Value As String)
            ' remove previously inserted tracks, addresses, buildings, etc
            Dim x As Integer
            Dim y As Integer
            For x = 0 To mWidth
                For y = 0 To mHeight
                    mTile(x, y).Clear()
                Next y
            Next x
            [Global].Layout.Clear()

            ' deserialize string into global.layout object
            Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Layout))
            Dim stream As New System.IO.MemoryStream()
            Dim writer As New System.IO.StreamWriter(stream)
            writer.Write(Value)
            writer.Flush()
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            ' Replaces the [Global].Layout instance itself rather than filling the one cleared
            ' above.
            [Global].Layout = CType(xs.Deserialize(stream), Layout)

            ' construct cross references
            [Global].Layout.TrackList.Resolve(Me)
            [Global].Layout.SceneryList.Resolve(Me)
            [Global].Layout.StockList.Resolve(Me)
            [Global].Layout.DeviceList.Resolve(Me)

            ' add labels into collection
            Dim i As Integer
            Dim j As Integer
            ' LabelList is refilled from the tiles after scenery has been resolved, with one entry
            ' per tile that references a label.
            For i = 0 To mWidth
                For j = 0 To mHeight
                    Dim l As Label = mTile(i, j).Label
                    If Not (l Is Nothing) Then [Global].Layout.LabelList.Add(l)
                Next j
            Next i

            ' check for missing device entities
            [Global].Layout.StockList.CheckForMissingDevices()
        End Set
    End Property
    ''' <summary>
    ''' Records the current layout as the newest undo state. Redo entries above mCurrentSnapshot are
    ''' dropped first; for example, at entry 3 of 5, entries 4 and 5 go and the new string becomes
    ''' entry 4.
    ''' </summary>
    Public Sub SaveSnapshot()
        ' remove any snapshots up to the current one
        Do While mCurrentSnapshot < mUndoStack.Count
            mUndoStack.Remove(mCurrentSnapshot + 1)
        Loop
        ' A saved state among the removed ones can never be reached again.
        If mCleanSnapshot > mRunningSnapshot Then mCleanSnapshot = -1

        ' serialize
        Dim snapshot As String = Serialization

        ' previous snapshot exists - compare
        If mCurrentSnapshot > 0 Then
            Dim previousSnapshot As String = CType(mUndoStack.Item(mCurrentSnapshot), String)
            If (String.Compare(previousSnapshot, snapshot) = 0) Then
                Return
            End If
        End If

        ' store new snapshot onto top of stack
        mUndoStack.Add(snapshot)

        ' if we have too many snapshots, then remove the oldest
        Do While mUndoStack.Count > 20
            mUndoStack.Remove(1)
        Loop

        ' define current snapshot
        mCurrentSnapshot = mUndoStack.Count

        ' running counter of undo/redo stack
        mRunningSnapshot = mRunningSnapshot + 1

        [Global].Layout.Dirty = (mRunningSnapshot <> mCleanSnapshot)
    End Sub
    ''' <summary>
    ''' Needs the current index to be at least 2, so entry 1 always remains as the oldest restorable
    ''' state. Restoring goes through the Serialization setter, which rebuilds every tile and
    ''' [Global].Layout.
    ''' </summary>
    Public Sub Undo()
        If mCurrentSnapshot < 2 Then Exit Sub
        mCurrentSnapshot = mCurrentSnapshot - 1
        Serialization = CType(mUndoStack.Item(mCurrentSnapshot), String)
        mRunningSnapshot = mRunningSnapshot - 1
        [Global].Layout.Dirty = (mRunningSnapshot <> mCleanSnapshot)
    End Sub
    ''' <summary>
    ''' Moves forward only through entries kept since the last SaveSnapshot, which drops all entries
    ''' above the current one.
    ''' </summary>
    Public Sub Redo()
        If mCurrentSnapshot >= mUndoStack.Count Then Exit Sub
        mCurrentSnapshot = mCurrentSnapshot + 1
        Serialization = CType(mUndoStack.Item(mCurrentSnapshot), String)
        mRunningSnapshot = mRunningSnapshot + 1
        [Global].Layout.Dirty = (mRunningSnapshot <> mCleanSnapshot)
    End Sub
    ''' <summary>
    ''' Undo and redo are offered only while the layout has no power.
    ''' </summary>
    Public Function CanUndo() As Boolean
        If [Global].Layout.HasPower Then Return False
        Return (mCurrentSnapshot > 1)
    End Function
    Public Function CanRedo() As Boolean
        If [Global].Layout.HasPower Then Return False
        Return (mCurrentSnapshot < mUndoStack.Count)
    End Function
    ''' <summary>
    ''' Clears every tile and the layout, randomizes the tiles, then makes the fresh state the only
    ''' undo entry. Because mCurrentSnapshot is 0, SaveSnapshot's truncation loop removes every
    ''' stored string. The state counts as saved, so Dirty ends false.
    ''' </summary>
    Public Sub NewFile()
        ' remove previously inserted tracks, addresses, buildings, etc
        Dim x As Integer
        Dim y As Integer
        For x = 0 To mWidth
            For y = 0 To mHeight
                mTile(x, y).Clear()
            Next y
        Next x
        [Global].Layout.Clear()

        ' randomize scenery
        Randomize()

        ' setup initial snapshot state
        mCurrentSnapshot = 0
        mRunningSnapshot = 0
        SaveSnapshot()
        mCleanSnapshot = mRunningSnapshot
        [Global].Layout.Dirty = False
    End Sub
    ''' <summary>
    ''' Only when the layout has power and the data link is not connected does it ask for
    ''' confirmation, pause the simulator and move each piece of rolling stock home, copying
    ''' locomotive positions to their devices. Answering No returns without writing.
    ''' </summary>
    Public Sub SaveFile(ByVal filename As String)
        Try
            ' pause simulator while saving file
            If [Global].Layout.HasPower And Not [Global].DataLink.IsConnected Then
                Dim result As DialogResult = MessageBox.Show("Warning! Saving while running simulator may corrupt time table. Save anyway?", "Train Trek LS", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If result = DialogResult.No Then Return
                mSimulatorPaused = True

                ' reset train location
                Dim stock As RollingStock
                For Each stock In [Global].Layout.StockList
                    stock.Home()

                    ' Is compares exact runtime types, so subclasses of Locomotive do not match
                    ' here.
                    If stock.GetType Is GetType(Locomotive) Then
                        Dim locomotive As Locomotive = CType(stock, Locomotive)
                        If Not locomotive.Device Is Nothing Then
                            locomotive.Device.X = stock.X
                            locomotive.Device.Y = stock.Y
                        End If
                    End If
                Next stock
            End If

            ' write
            If [Global].DebugSaveLoad Then Console.WriteLine("Saving ...")
            Dim writer As System.IO.StreamWriter = New System.IO.StreamWriter(filename)
            ' Finally closes the file even when writing throws; the exception then reaches the
            ' outer Catch.
            Try
                writer.Write([Serialization])
            Finally
                writer.Close()
            End Try
            If [Global].DebugSaveLoad Then Console.WriteLine("Save complete ...")

            mSimulatorPaused = False
        Catch ex As Exception
            ' On failure the simulator resumes and the clean marker is untouched, so Dirty keeps
            ' its value.
            If [Global].DebugSaveLoad Then Console.WriteLine("Save failed ...")
            Console.WriteLine(ex.ToString())
            MsgBox("Could not save 'layout' to the selected file.", MsgBoxStyle.Exclamation)
            mSimulatorPaused = False
            Return
        End Try

        ' Reached only after a successful write: the current undo position becomes the saved one.
        mCleanSnapshot = mRunningSnapshot
        [Global].Layout.Dirty = False
    End Sub
    ''' <summary>
    ''' Resets first so a load starts from an empty layout; if reading or parsing throws, NewFile
    ''' runs again to drop anything partly loaded. Either way the resulting layout becomes the only
    ''' undo entry and counts as saved.
    ''' </summary>
    Public Sub LoadFile(ByVal filename As String)
        ' reset
        NewFile()

        Try
            ' read
            If [Global].DebugSaveLoad Then Console.WriteLine("Loading ... ")
            Dim reader As System.IO.StreamReader = New System.IO.StreamReader(filename)
            Try
                [Serialization] = reader.ReadToEnd()
            Finally
                reader.Close()
            End Try

            ' randomize
            Randomize()

            If [Global].DebugSaveLoad Then Console.WriteLine("Load complete ...")
        Catch ex As Exception
            ' remove any previously loaded information
            NewFile()
            If [Global].DebugSaveLoad Then Console.WriteLine("Load failed ...")
            Console.WriteLine(ex.ToString())
            MsgBox("Could not load 'layout' from the selected file.", MsgBoxStyle.Exclamation)
        End Try

        ' setup initial snapshot state
        mCurrentSnapshot = 0
        mRunningSnapshot = 0
        SaveSnapshot()
        mCleanSnapshot = mRunningSnapshot
        [Global].Layout.Dirty = False
    End Sub
    Private Sub CreateTiles()
        ' ReDim bounds are inclusive, giving (mWidth+1) by (mHeight+1) tiles, each built with its
        ' own coordinates.
        ReDim mTile(mWidth, mHeight)
        Dim x As Integer
        Dim y As Integer
        For x = 0 To mWidth
            For y = 0 To mHeight
                mTile(x, y) = New Tile(x, y)
            Next y
        Next x
    End Sub
    ''' <summary>
    ''' Clears the layout, then drops each tile and the array; CreateTiles must run again before any
    ''' member that reads mTile.
    ''' </summary>
    Private Sub DestroyTiles()
        [Global].Layout.Clear()
        Dim x As Integer
        Dim y As Integer
        For x = 0 To mWidth
            For y = 0 To mHeight
                mTile(x, y) = Nothing
            Next y
        Next x
        mTile = Nothing
    End Sub
    ''' <summary>
    ''' Returns Nothing when the point is off the map or the tile has no track.
    ''' </summary>
    Public Function GetTrack(ByVal x As Integer, ByVal y As Integer) As Track
        Dim t As Tile = GetTile(x, y)
        If Not (t Is Nothing) Then Return t.Track
        Return Nothing
    End Function

End Class

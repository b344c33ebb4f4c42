' Displays a tile map in a scrollable WinForms control and turns mouse and menu input into edits
' of that map. Painting goes through one persistent bitmap the size of the visible area. The Paint
' handler passes the clip rectangle to NormalPaint, which shifts it by the scroll values into map
' pixel coordinates, has DrawMap draw the covered tiles layer by layer into the bitmap, and copies
' the clipped part back to the screen. Zoom sets the shared tile step and indicator radius,
' reloads every sprite sheet at that scale and rebuilds the bitmap and scroll ranges, so AttachMap
' must run before the control can draw. Mouse handlers keep the pointer in map pixels and edit the
' map according to DragMode, while a timer advances the map's simulation by the real elapsed time.
Imports System.IO
Imports System.Xml.Serialization

'Summary 
' Implements a Winforms control for displaying the tile map data
' as a GDI+ representation (bitmaps and pens).
'Remarks
' This class implements real time scroll of an underling "TileMap" object.
' It's primary purpose is to implement a real time scroll of tiles in a view. Locations
' in the System.Windows.Forms.UserControl are referenced with the standard winforms coordinates.
' However, real time scroll utilizes an underlying buffer with origin at 0,0 of coordinates.
' In this class, 'coodrinates in the buffer are always prefixed with b, like bx, by and buffer.
' Both views are synchronized separately with the same scroll values.
' This is best diagrammed:
' 
' |---1-----|---2------| 1=winform view
'            -----0-----  2=underlying buffer view
' Repaint coordinates are always specified in 1=realtime view coordinates but
' the actual draing done against the underlying buffer with 2=underlying buffer view
' coordinates. Typically, the scroll values are subtracted for the point translation
' into the actual buffer view.

Public Class TileMapView
    Inherits System.Windows.Forms.UserControl

    'Summary 
    ' Implements the various general EditControl modes
    'Remarks
    ' See member function MouseDown(...) excerpt for the useage of this enumerator
    Public Enum DRAGMODEENUM
        ''' <summary>
        ''' Chosen through DragMode. MouseDown, MouseMove, MouseUp and DrawMap branch on it. TRACK
        ''' and ROADS are the only values that draw a rubber-band line and call ConnectTheDots when
        ''' the button is released.
        ''' </summary>
        POINTER
        TRACK
        BUILDING
        ROADS
        CARS
        WATER
        DEEP_WATER
        TREES
        LABELS
        BULLDOZER
    End Enum

#Region " Coordinate Conversions "

    'Summary
    ' Converts map coordinates to pixel points.
    Public Function TileCoordinateToCartesian(ByVal h As Point) As Point
        ' Multiplies each tile index by the current tile step. At zoom 2 (mTileDX = mTileDY = 32),
        ' tile (3,2) lands at pixel (96,64). That point is the tile's centre in map pixel
        ' coordinates, which ignore scrolling, and every drawing helper centres its sprite on it.
        Dim x As Integer
        Dim y As Integer
        Dim p As Point

        x = h.X * mTileDX
        y = h.Y * mTileDY

        p = New Point(x, y)

        Return p
    End Function

    'Summary
    ' Converts pixels points to map coordinates.
    Private Function CartesianToTileCoordinate(ByVal p As Point) As Point
        ' Rounds to the nearest tile centre rather than truncating, so the result is the tile
        ' whose centre is closest to the point.
        Dim x As Integer
        Dim y As Integer
        Dim h As Point

        ' Adding half a step before the integer division does the rounding. At zoom 2, x = 47
        ' gives (47 + 16) \ 32 = 1 and x = 48 gives 64 \ 32 = 2, so the switch happens halfway
        ' between centres 32 and 64.
        x = (p.X + mTileDX \ 2)
        y = (p.Y + mTileDY \ 2)

        x = x \ mTileDX
        y = y \ mTileDY

        h = New Point(x, y)

        Return h
    End Function

    ''' <summary>
    ''' Measures between tile centres in pixels. The result scales with zoom, which does not matter
    ''' because SetDragP2 only compares these values with each other.
    ''' </summary>
    Private Function GetCartesianDistanceBetweenTileCoordinates(ByVal h1 As Point, ByVal h2 As Point) As Double
        Dim p1 As Point = TileCoordinateToCartesian(h1)
        Dim p2 As Point = TileCoordinateToCartesian(h2)
        Dim dx As Double = p2.X - p1.X
        Dim dy As Double = p2.Y - p1.Y
        Return System.Math.Sqrt(dx * dx + dy * dy)
    End Function

    ''' <summary>
    ''' Chooses the end point of a rubber-band drag so the drag stays on a straight run of tiles.
    ''' GetDirection quantizes the direction from the start tile to the mouse tile. The method then
    ''' walks from the start tile in that one direction for as long as each step gets closer to the
    ''' mouse tile. The result is stored in mDragP2 as a tile centre in map pixels. If the mouse is
    ''' still on the start tile, the first step already moves away, so mDragP2 equals the start.
    ''' </summary>
    Private Sub SetDragP2(ByVal x As Integer, ByVal y As Integer)
        Dim h1, h2, selected As Point
        Dim value, min As Double
        Dim direction As Byte

        h1 = CartesianToTileCoordinate(New Point(mDragP1.X, mDragP1.Y))
        h2 = CartesianToTileCoordinate(New Point(x, y))
        selected = CartesianToTileCoordinate(New Point(mDragP1.X, mDragP1.Y))
        direction = GetDirection(h1, h2)

        min = GetCartesianDistanceBetweenTileCoordinates(h1, h2)

        ' The walk stops at the first step that increases the distance, and keeps the tile before
        ' it. For example, distances of 128, 96, 64, 32 and then 36 keep the tile at 32. Equal
        ' distances do not stop the walk, because the test is strictly greater than.
        Do
            Dim p As Point = mTileMap.GetNextTileCoordinate(selected, direction)
            value = GetCartesianDistanceBetweenTileCoordinates(p, h2)

            If (value > min) Then
                mDragP2 = TileCoordinateToCartesian(selected)
                Return
            Else
                min = value
            End If

            selected = p
        Loop
    End Sub


#End Region

#Region " Direction Math "

    ''' <summary>
    ''' Lays road or track along the drag line after the mouse button is released. Starting from the
    ''' tile under mDragP1, each step looks at three neighbours: straight ahead and the directions
    ''' on either side. It moves to the neighbour whose centre lies closest to the infinite line
    ''' through mDragP1 and mDragP2, and connects the two tiles through the map. The chosen
    ''' direction becomes the new heading, so the path can bend to follow a diagonal drag. The loop
    ''' ends on reaching the end tile, or as soon as GetTile returns Nothing for the current
    ''' position.
    ''' </summary>
    Private Sub ConnectTheDots()
        Dim h1, h2, tmp As Point
        Dim dxA, dxB, dxC As Byte
        Dim direction As Byte

        h1 = CartesianToTileCoordinate(New Point(mDragP1.X, mDragP1.Y))
        h2 = CartesianToTileCoordinate(New Point(mDragP2.X, mDragP2.Y))
        tmp = CartesianToTileCoordinate(New Point(mDragP1.X, mDragP1.Y))
        direction = GetDirection(h1, h2)

        While (True)
            Dim tile As Tile = mTileMap.GetTile(tmp.X, tmp.Y)
            If (tile Is Nothing) Then Return
            If (tmp.X = h2.X And tmp.Y = h2.Y) Then Return

            ' Roads use eight direction numbers in steps of two, so the candidates are the heading
            ' and 90 degrees to either side; heading 2 gives 0, 2 and 4. Other modes use
            ' GetMaxDirection() + 1 directions, and the added GetMaxDirection() is -1 modulo that
            ' count. For example, with a maximum of 7 and heading 0, the candidates are 7, 0 and
            ' 1.
            If (mDragMode = DRAGMODEENUM.ROADS) Then
                dxA = (direction + 6) Mod 8
                dxB = (direction + 0) Mod 8
                dxC = (direction + 2) Mod 8
            Else
                dxA = (direction + mTileMap.GetMaxDirection() + 0) Mod (mTileMap.GetMaxDirection() + 1)
                dxB = (direction + mTileMap.GetMaxDirection() + 1) Mod (mTileMap.GetMaxDirection() + 1)
                dxC = (direction + mTileMap.GetMaxDirection() + 2) Mod (mTileMap.GetMaxDirection() + 1)
            End If

            Dim p1 As Point = mTileMap.GetNextTileCoordinate(tmp, dxA)
            Dim p2 As Point = mTileMap.GetNextTileCoordinate(tmp, dxB)
            Dim p3 As Point = mTileMap.GetNextTileCoordinate(tmp, dxC)

            Dim c1 As Point = Me.TileCoordinateToCartesian(p1)
            Dim c2 As Point = Me.TileCoordinateToCartesian(p2)
            Dim c3 As Point = Me.TileCoordinateToCartesian(p3)

            Dim d1 As Double = DistanceToLine(c1, mDragP1.X, mDragP1.Y, mDragP2.X, mDragP2.Y)
            Dim d2 As Double = DistanceToLine(c2, mDragP1.X, mDragP1.Y, mDragP2.X, mDragP2.Y)
            Dim d3 As Double = DistanceToLine(c3, mDragP1.X, mDragP1.Y, mDragP2.X, mDragP2.Y)

            ' A side neighbour is chosen only when it is strictly closer than both others. Any
            ' tie, including a tie between the two sides, falls through to the straight-ahead
            ' neighbour.
            If (d1 < d2 And d1 < d3) Then
                If (mDragMode = DRAGMODEENUM.ROADS) Then mTileMap.ConnectRoads(tmp, p1) Else mTileMap.ConnectTrack(tmp, p1)
                direction = dxA
                tmp = p1
            ElseIf (d3 < d2 And d3 < d1) Then
                If (mDragMode = DRAGMODEENUM.ROADS) Then mTileMap.ConnectRoads(tmp, p3) Else mTileMap.ConnectTrack(tmp, p3)
                direction = dxC
                tmp = p3
            Else
                If (mDragMode = DRAGMODEENUM.ROADS) Then mTileMap.ConnectRoads(tmp, p2) Else mTileMap.ConnectTrack(tmp, p2)
                direction = dxB
                tmp = p2
            End If
        End While

    End Sub

    'Summary
    ' Returns the normalized direction from tile coordinate 1 to tile coordinate 2
    Private Function GetDirection(ByVal h1 As Point, ByVal h2 As Point) As Byte
        ' Converts the vector between two tiles into a direction number. Screen y grows downward,
        ' so -e makes upward motion a positive angle.
        Dim d As Integer = h2.X - h1.X
        Dim e As Integer = h2.Y - h1.Y
        Dim angle As Double
        Dim direction As Integer
        angle = Math.Atan2(-e, d) * 360 / (2.0 * Math.PI)

        ' After wrapping into 0..360 and rotating by 90 degrees, straight down reads 0, right 90,
        ' up 180 and left 270. For example, atan2 of down is -90, then +360 gives 270, +90 gives
        ' 360, and mod 360 gives 0.
        If angle < 0 Then angle += 360.0#
        angle += 90#
        angle = angle Mod 360.0#

        ' In road mode the angle is rounded to one of four sectors and doubled, so down, right, up
        ' and left become 0, 2, 4 and 6. An angle of 350 rounds to sector 4, which doubles to 8,
        ' and the Mod 8 folds it back to 0.
        If mDragMode = DRAGMODEENUM.ROADS Then
            direction = CInt(4.0# * angle / 360.0#)
            direction *= 2
            direction = direction Mod 8
        Else
            ' Other modes split the circle into GetMaxDirection() + 1 equal sectors and round to
            ' the nearest one. The Mod folds a value rounded up to the full count back to 0.
            direction = CInt((mTileMap.GetMaxDirection() + 1) * angle / 360.0#)
            direction = direction Mod (mTileMap.GetMaxDirection() + 1)
        End If

        Return CByte(direction)
    End Function

    ''' <summary>
    ''' Returns the perpendicular distance from p to the infinite line through (x0,y0) and (x1,y1):
    ''' the absolute value of the line equation divided by the segment length. Points beyond either
    ''' end are measured against the extended line, not the segment.
    ''' </summary>
    Private Function DistanceToLine(ByVal p As Point, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Double
        Dim dx As Double = x1 - x0
        Dim dy As Double = y1 - y0
        Dim m As Double = Math.Sqrt(dx * dx + dy * dy)

        ' A zero-length line would divide by zero. Returning 0 makes all three candidates in
        ' ConnectTheDots tie, so the straight-ahead neighbour is taken.
        If (m = 0.0#) Then Return 0.0#
        Return Math.Abs(((y0 - y1) * p.X + (x1 - x0) * p.Y + (x0 * y1 - x1 * y0)) / m)
    End Function

#End Region

    ''' <summary>
    ''' Last mouse position in map pixel coordinates, with the scroll values already added. Every
    ''' menu action and context-menu check takes its target tile from this point.
    ''' </summary>
    Private mMousePoint As Point
    ''' <summary>
    ''' Off-screen bitmap the size of the visible area, excluding the scrollbars. UpdateLayout
    ''' recreates it, and NormalPaint draws into it before copying to the screen.
    ''' </summary>
    Private mBuffer As Bitmap
    ''' <summary>
    ''' Stays Nothing until AttachMap is called. Paint, Zoom and ZoomToFit return early while it is
    ''' Nothing.
    ''' </summary>
    Private mTileMap As TileMap
    ''' <summary>
    ''' Also acts as a visibility flag: DrawMap draws the hover cursor only while this panel's text
    ''' is non-empty. MouseMove fills the text and MouseLeave clears it.
    ''' </summary>
    Private mStatusBarPanel As System.Windows.Forms.StatusBarPanel

    'Summary
    ' Bitmaps internal use for this class
    Private mTrackTiles As Bitmap
    ''' <summary>
    ''' Each sheet is rebuilt by the Zoom setter at the current scale. The track and tree sheets use
    ''' cells of mTileWidth by mTileHeight, and the other sheets use cells of mTileDX by mTileDY.
    ''' </summary>
    Private mGrassTiles As Bitmap
    Private mGrassTransitionTiles As Bitmap
    Private mWaterTiles As Bitmap
    Private mDeepWaterTiles As Bitmap
    Private mWaterTransitionTiles As Bitmap
    Private mRoadTiles As Bitmap
    Private mCarsRedTiles As Bitmap
    Private mCarsGreenTiles As Bitmap
    Private mCarsBlueTiles As Bitmap
    Private mCarsGrayTiles As Bitmap
    Private mTreeTiles As Bitmap
    Private mTreeTransitionTiles As Bitmap
    Private mBuildingTiles As Bitmap

    'Summary
    ' Internally constructed pens
    Private mGridPen1 As Pen
    ''' <summary>
    ''' Both pens are created the first time DrawMap draws the grid and are then kept for later
    ''' paints.
    ''' </summary>
    Private mGridPen2 As Pen

    'Summary
    ' The font used for labels (computed during zoom)
    Private mLabelFont As Font
    ''' <summary>
    ''' Vertical padding that centres one line of label text in a label box one tile step high. The
    ''' Zoom setter recomputes it from the measured height of "X".
    ''' </summary>
    Private mLabelMargin As Single

    ''' <summary>
    ''' Indexed by a tile's 4-bit road value (0 to 15), giving the cell number in the 4-by-4 road
    ''' sheet. The car sheets use the same cell, so the cars line up with the road shape beneath
    ''' them.
    ''' </summary>
    Private mRoadTranslate() As Byte = {15, 3, 12, 0, 11, 7, 8, 4, 14, 2, 13, 1, 10, 6, 9, 5}

    ''' <summary>
    ''' True only while the label dialog opened by OnInsertLabel is showing, so that DrawLabel draws
    ''' label boxes whatever the drag mode.
    ''' </summary>
    Private mEditingLabel As Boolean = False

    'Summary
    ' The scale to draw the tiles at (real world size!)
    Private mTileZoom As Double = 2.0#
    ''' <summary>
    ''' Size of a track or tree sprite: 24 pixels per zoom unit, against a tile step of 16. These
    ''' sprites are 1.5 times the step and therefore overlap neighbouring tiles.
    ''' </summary>
    Private mTileWidth As Integer
    Private mTileHeight As Integer
    ''' <summary>
    ''' Pixel gap between cells in the track sheet. The Zoom setter resets it to 0, so the cells lie
    ''' edge to edge.
    ''' </summary>
    Private mTileFrame As Integer

    'Summary
    ' These are now dynamic and reflect the users chosen level of zoomed
    Public Shared mTileDX As Integer
    ''' <summary>
    ''' Shared fields, so every instance and any other class reads the step set by the most recent
    ''' Zoom call. Changing the zoom of one view changes these values for all of them.
    ''' </summary>
    Public Shared mTileDY As Integer

    'Summary
    ' The radius of a indicator to draw. Design to better support zooming
    Public Shared mIndicatorRadius As Integer

    'Summary 
    ' The tool that the user is currently using (the drag mode)
    Private mDragMode As DRAGMODEENUM

    'Summary
    ' Records user "snap" drawing state if the tile locations.
    Private mDragging As Boolean = False
    ''' <summary>
    ''' Set while the right mouse button is held, so DrawMap shows a plain cursor on the tile the
    ''' context menu refers to.
    ''' </summary>
    Private mContextSelect As Boolean = False
    ''' <summary>
    ''' Start and end of a road or track drag, kept as tile centres in map pixels. MouseDown snaps
    ''' the start, and SetDragP2 recomputes the end on every move.
    ''' </summary>
    Private mDragP1 As Point
    Private mDragP2 As Point

    ''' <summary>
    ''' When True, DrawMap draws device address tags. DrawAccessory and the track state indicators
    ''' are suppressed so the tags are not drawn over them.
    ''' </summary>
    Public mViewAddress As Boolean

    ''' <summary>
    ''' Read by DrawMap through the ViewGrid property to decide whether to draw grid lines.
    ''' </summary>
    Private mViewGrid As Boolean = False

#Region " MainForm Properties "

    ''' <summary>
    ''' Sets the pixel scale of everything the view draws. It derives all the size fields from the
    ''' zoom value, reloads every sprite sheet at the new size, rebuilds the label font, and then
    ''' rebuilds the buffer and scroll ranges.
    ''' </summary>
    Public Property Zoom() As Double
        Get
            Return mTileZoom
        End Get
        Set(ByVal Value As Double)
            ' Without a map the new value is ignored entirely, not even stored. AttachMap applies
            ' zoom 2 once a map exists.
            If (mTileMap Is Nothing) Then Return

            mTileZoom = Value
            mTileFrame = 0
            ' The fields are Integers, so the products are rounded. At zoom 1.5, the sprite size
            ' is 36 and the tile step is 24; at zoom 2, they are 48 and 32. The indicator radius
            ' at zoom 2 is 3.
            mTileWidth = 24 * mTileZoom
            mTileHeight = 24 * mTileZoom
            mTileDX = 16 * mTileZoom
            mTileDY = 16 * mTileZoom

            mIndicatorRadius = 1 + mTileZoom

            ' The sheets of the last zoom are let go before they are replaced.
            For Each sheet As Bitmap In New Bitmap() {mTrackTiles, mGrassTiles, mGrassTransitionTiles, mWaterTiles, mDeepWaterTiles, mWaterTransitionTiles, mRoadTiles, mCarsRedTiles, mCarsGreenTiles, mCarsBlueTiles, mCarsGrayTiles, mTreeTiles, mTreeTransitionTiles, mBuildingTiles}
                ' Releases the GDI+ memory held by the previous sheets before new ones replace
                ' them. On the first call all of them are Nothing and are skipped.
                If sheet IsNot Nothing Then sheet.Dispose()
            Next

            ' The track sheet is 8 cells wide and 5 rows high, which gives the 40 indices DrawMap
            ' accepts. The terrain, road and car sheets are 4 by 4, which gives the 16 variants
            ' selected by a 4-bit value.
            mTrackTiles = LoadScaledBitmap("square_TrackTiles.png", mTileWidth * 8, mTileHeight * 5, True)

            mGrassTiles = LoadScaledBitmap("square_GrassTiles.png", mTileDX * 4, mTileDY * 4, False)
            mGrassTransitionTiles = LoadScaledBitmap("square_GrassTransitionTiles.png", mTileDX * 4, mTileDY * 4, False)

            mWaterTiles = LoadScaledBitmap("square_WaterTiles.png", mTileDX * 4, mTileDY * 4, False)
            mDeepWaterTiles = LoadScaledBitmap("square_DeepWaterTiles.png", mTileDX * 4, mTileDY * 4, False)
            mWaterTransitionTiles = LoadScaledBitmap("square_WaterTransitionTiles.png", mTileDX * 4, mTileDY * 4, False)

            mRoadTiles = LoadScaledBitmap("square_RoadTiles.png", mTileDX * 4, mTileDY * 4, True)

            mCarsRedTiles = LoadScaledBitmap("square_CarsRed.png", mTileDX * 4, mTileDY * 4, True)
            mCarsGreenTiles = LoadScaledBitmap("square_CarsGreen.png", mTileDX * 4, mTileDY * 4, True)
            mCarsBlueTiles = LoadScaledBitmap("square_CarsBlue.png", mTileDX * 4, mTileDY * 4, True)
            mCarsGrayTiles = LoadScaledBitmap("square_CarsGray.png", mTileDX * 4, mTileDY * 4, True)

            mTreeTiles = LoadScaledBitmap("square_TreeTiles.png", mTileWidth * 4, mTileHeight * 4, False)
            mTreeTransitionTiles = LoadScaledBitmap("square_TreeTransitionTiles.png", mTileWidth * 4, mTileHeight * 4, False)

            ' The building sheet is 4 cells wide, with as many rows as Building.MAX_INDEX / 4
            ' provides.
            mBuildingTiles = LoadScaledBitmap("square_BuildingTiles.png", mTileDX * 4, mTileDY * Building.MAX_INDEX / 4, True)

            Dim fontSize As Integer
            ' The label font grows with zoom; at zoom 2 it is 14.
            fontSize = mTileZoom * 6 + 2
            ' A Graphics object is needed only to measure text. The grass sheet is used as a
            ' surface because it was just created at the current scale.
            Dim g As Graphics = Graphics.FromImage(mGrassTiles)
            If mLabelFont IsNot Nothing Then mLabelFont.Dispose()
            mLabelFont = New Font("Arial", fontSize)
            Dim sizef As SizeF = g.MeasureString("X", mLabelFont)
            g.Dispose()
            mLabelMargin = (mTileDY - sizef.Height) / 2
            ' This call is required because the scroll maximums and small steps depend on mTileDX
            ' and mTileDY, which have just changed.
            UpdateLayout()
        End Set
    End Property

    ''' <summary>
    ''' Chooses a zoom that fits the map's used extent into the view, and then scrolls so that
    ''' extent is centred.
    ''' </summary>
    Public Sub ZoomToFit()
        If (mTileMap Is Nothing) Then Return

        Dim minX As Integer = mTileMap.MinX
        Dim minY As Integer = mTileMap.MinY
        Dim maxX As Integer = mTileMap.MaxX
        Dim maxY As Integer = mTileMap.MaxY
        Dim x0 As Integer
        Dim y0 As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim dx0 As Integer
        Dim dx1 As Integer
        Dim dx2 As Integer
        Dim dy0 As Integer
        Dim dy1 As Integer
        Dim dy2 As Integer

        ' Measures the extent at zoom 1 (16 pixels per tile), with a margin of one tile on each
        ' side, clipped at 0. For example, MinX 0 and MaxX 39 give a range from 0 to 640.
        x0 = (minX - 1) * 16
        y0 = (minY - 1) * 16
        x1 = (maxX + 1) * 16
        y1 = (maxY + 1) * 16

        If x0 < 0 Then x0 = 0
        If y0 < 0 Then y0 = 0

        dx0 = x1 - x0
        dy0 = y1 - y0

        dx1 = Me.Width - mVScroll.Width
        dy1 = Me.Height - mHScroll.Height

        Dim ratio0 As Double = CDbl(dx1) / CDbl(dx0)
        Dim ratio1 As Double = CDbl(dy1) / CDbl(dy0)

        Dim ratio2 As Double = ratio1

        ' Takes the smaller of the two axis ratios so both axes fit, then clamps the result to
        ' between 1 and 3. With a viewport 780 wide and an extent 640 wide, the ratio is about
        ' 1.22.
        If (ratio1 > ratio0) Then ratio2 = ratio0
        If (ratio2 < 1.0#) Then ratio2 = 1.0#
        If (ratio2 > 3.0#) Then ratio2 = 3.0#

        Me.Zoom = ratio2

        ' Measures the extent again after the zoom change, because the tile step has changed, so
        ' the centring uses the new pixel sizes.
        x0 = (minX - 1) * mTileDX
        y0 = (minY - 1) * mTileDY
        x1 = (maxX + 1) * mTileDX
        y1 = (maxY + 1) * mTileDY

        If x0 < 0 Then x0 = 0
        If y0 < 0 Then y0 = 0

        x = (x0 + x1) / 2.0#
        y = (y0 + y1) / 2.0#

        ' The scroll value that puts the extent's midpoint at the middle of the viewport. Values
        ' below 0 are clamped, so an extent near the origin stays pinned at the top or left.
        dx2 = (x - dx1 / 2.0#)
        dy2 = (y - dy1 / 2.0#)

        If (dx2 < 0) Then dx2 = 0
        If (dy2 < 0) Then dy2 = 0

        mHScroll.Value = dx2
        mVScroll.Value = dy2
    End Sub

    ''' <summary>
    ''' Connects the view to a map and starts the simulation timer.
    ''' </summary>
    Public Sub AttachMap(ByRef map As TileMap)
        ' The control paints its entire area through the buffer, so WinForms no longer erases the
        ' background before each paint.
        SetStyle(ControlStyles.Opaque, True)

        mTileMap = map
        ' Setting Zoom here loads the sprite sheets for the first time, because the setter does
        ' nothing until mTileMap is set.
        Me.Zoom = 2.0#
        ' Sets the reference time for the timer, so the first tick's step covers only the time
        ' since attaching.
        mLastTime = DateTime.Now
        mSimulationTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' The panel text is cleared so that DrawMap does not draw a hover cursor before the mouse has
    ''' moved over the control.
    ''' </summary>
    Public Sub AttachStatusBarPanel(ByRef panel As StatusBarPanel)
        mStatusBarPanel = panel
        mStatusBarPanel.Text = ""
    End Sub

    Public Property DragMode() As DRAGMODEENUM
        Get
            Return mDragMode
        End Get
        Set(ByVal Value As DRAGMODEENUM)
            ' A whole-control repaint is needed because cursors and label boxes depend on the
            ' mode, and they may be anywhere on the view.
            If (mDragMode = Value) Then Return
            mDragMode = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property ViewGrid() As Boolean
        Get
            Return mViewGrid
        End Get
        Set(ByVal Value As Boolean)
            mViewGrid = Value
            ' Reassigning Zoom runs the setter again, which reloads the sheets and calls
            ' UpdateLayout.
            Zoom = Zoom
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' Starts in pointer mode, with no drag in progress and no address overlay.
        mDragMode = DRAGMODEENUM.POINTER
        mDragging = False
        mViewAddress = False

    End Sub

#End Region

#Region " Bitmap Loading "

    ''' <summary>
    ''' Reads an embedded resource named "&lt;entry assembly name&gt;.&lt;name&gt;" and copies it at
    ''' its original size into a 32-bit premultiplied ARGB bitmap, the same pixel format as the
    ''' view's buffer. The source bitmap and stream are released before returning.
    ''' </summary>
    Public Function LoadBitmap(ByVal name As String) As Bitmap
        Dim stream As Stream
        Dim g As Graphics
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        Dim assemblyName As String = asm.GetName().Name

        stream = asm.GetManifestResourceStream(assemblyName + "." + name)

        Dim source As New Bitmap(stream)
        Dim target As New Bitmap(source.Width, source.Height, Drawing.Imaging.PixelFormat.Format32bppPArgb)

        g = Graphics.FromImage(target)
        g.DrawImage(source, 0, 0, source.Width, source.Height)
        g.Dispose()

        source.Dispose()
        stream.Close()

        Return target
    End Function

    ''' <summary>
    ''' Like LoadBitmap, but stretches the resource to exactly w by h while copying it, so each
    ''' sheet's cells are already at the size the draw helpers cut from it.
    ''' </summary>
    Public Function LoadScaledBitmap(ByVal name As String, ByVal w As Integer, ByVal h As Integer, ByVal hq As Boolean) As Bitmap
        Dim stream As Stream
        Dim g As Graphics
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        Dim assemblyName As String = asm.GetName().Name

        stream = asm.GetManifestResourceStream(assemblyName + "." + name)

        Dim source As New Bitmap(stream)
        Dim target As New Bitmap(w, h, Drawing.Imaging.PixelFormat.Format32bppPArgb)

        g = Graphics.FromImage(target)

        ' With hq set, the copy uses bicubic smoothing. Otherwise it uses nearest-neighbour
        ' sampling, which keeps the terrain and tree pixels hard-edged.
        If (hq) Then
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        Else
            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        End If

        g.DrawImage(source, 0, 0, w, h)
        g.Dispose()

        source.Dispose()
        stream.Close()

        Return target
    End Function

#End Region

#Region " Tile Drawing "

    ''' <summary>
    ''' Copies cell (tx, ty) of the track sheet so the cell is centred on map pixel (x, y). For
    ''' example, track index 10 becomes column 1, row 1; at zoom 2 the source rectangle is (48, 48,
    ''' 48, 48).
    ''' </summary>
    Private Sub DrawTrackTile(ByVal g As Graphics, ByVal tx As Integer, ByVal ty As Integer, ByVal x As Integer, ByVal y As Integer)
        x -= mTileWidth \ 2
        y -= mTileHeight \ 2

        ' Each cell is spaced by its size plus mTileFrame. Because the Zoom setter sets the frame
        ' to 0, this is simply tx * mTileWidth.
        tx = tx * (mTileWidth + mTileFrame) + mTileFrame
        ty = ty * (mTileHeight + mTileFrame) + mTileFrame

        Dim r As Rectangle = New Rectangle(tx, ty, mTileWidth, mTileHeight)
        g.DrawImage(mTrackTiles, x, y, r, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Picks cell index (0 to 15) of a 4-by-4 sheet and draws it centred on p. For example, index 6
    ''' is column 2, row 1. Passing a sheet that is Nothing draws nothing.
    ''' </summary>
    Private Sub DrawTerrainTile(ByVal g As Graphics, ByVal bitmap As Bitmap, ByVal index As Integer, ByVal p As Point)
        If (bitmap Is Nothing) Then Return

        Dim tx As Integer = index Mod 4
        Dim ty As Integer = index \ 4

        p.X -= mTileDX \ 2
        p.Y -= mTileDY \ 2

        tx *= mTileDX
        ty *= mTileDY

        Dim r As Rectangle = New Rectangle(tx, ty, mTileDX, mTileDX)
        g.DrawImage(bitmap, p.X, p.Y, r, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Same cell lookup as DrawTerrainTile, but with the larger mTileWidth by mTileHeight cells, so
    ''' a tree sprite spreads past its tile into its neighbours.
    ''' </summary>
    Private Sub DrawTreeTile(ByVal g As Graphics, ByVal bitmap As Bitmap, ByVal index As Integer, ByVal p As Point)
        If (bitmap Is Nothing) Then Return

        Dim tx As Integer = index Mod 4
        Dim ty As Integer = index \ 4

        p.X -= mTileWidth \ 2
        p.Y -= mTileHeight \ 2

        tx *= mTileWidth
        ty *= mTileHeight

        Dim r As Rectangle = New Rectangle(tx, ty, mTileWidth, mTileHeight)
        g.DrawImage(bitmap, p.X, p.Y, r, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Draws the building's cell from the building sheet centred on p, optionally tinted with the
    ''' building's FillColor.
    ''' </summary>
    Private Sub DrawBuildingTile(ByVal g As Graphics, ByVal p As Point, ByVal building As Building)
        Dim bitmap As Bitmap = mBuildingTiles
        If (bitmap Is Nothing) Then Return

        Dim fillColor As Color = building.FillColor
        Dim index As Integer = building.Index
        Dim tx As Integer = index Mod 4
        Dim ty As Integer = index \ 4

        p.X -= mTileDX \ 2
        p.Y -= mTileDY \ 2

        tx *= mTileDX
        ty *= mTileDY

        Dim r As Rectangle = New Rectangle(p.X, p.Y, mTileDX, mTileDX)

        ' The colour matrix scales the red, green and blue channels by the fill colour's
        ' components (0 to 1) and keeps alpha. White is skipped because its matrix would leave the
        ' pixels unchanged.
        If (Not fillColor.Equals(Color.White)) Then
            Dim attributes As Drawing.Imaging.ImageAttributes
            Dim matrix As New Drawing.Imaging.ColorMatrix()
            matrix.Matrix00 = fillColor.R / 255.0#
            matrix.Matrix11 = fillColor.G / 255.0#
            matrix.Matrix22 = fillColor.B / 255.0#
            matrix.Matrix33 = 1.0F
            matrix.Matrix44 = 1.0F
            attributes = New Drawing.Imaging.ImageAttributes()
            attributes.SetColorMatrix(matrix)
            g.DrawImage(bitmap, r, tx, ty, r.Width, r.Height, GraphicsUnit.Pixel, attributes)
        Else
            g.DrawImage(bitmap, r, tx, ty, r.Width, r.Height, GraphicsUnit.Pixel)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Draws a filled circle of radius mIndicatorRadius with a black outline. It is shared so that
    ''' code without an instance of this view can draw indicators at the current zoom.
    ''' </summary>
    Public Shared Sub DrawIndicator(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        Dim fillBrush As New SolidBrush(color)
        Dim drawPen As New Pen(Color.Black)
        Dim r As Integer = mIndicatorRadius
        g.FillEllipse(fillBrush, x - r, y - r, r * 2, r * 2)
        g.DrawEllipse(drawPen, x - r, y - r, r * 2, r * 2)
        fillBrush.Dispose()
        drawPen.Dispose()
    End Sub

    ''' <summary>
    ''' Same as DrawIndicator but with a dark grey outline.
    ''' </summary>
    Public Shared Sub DrawIndicator2(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        Dim fillBrush As New SolidBrush(color)
        Dim drawPen As New Pen(Color.FromArgb(255, &H3F, &H3F, &H3F))
        Dim r As Integer = mIndicatorRadius
        g.FillEllipse(fillBrush, x - r, y - r, r * 2, r * 2)
        g.DrawEllipse(drawPen, x - r, y - r, r * 2, r * 2)
        fillBrush.Dispose()
        drawPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws an accessory as a black square 5/8 of a tile step wide, with a drop shadow and a white
    ''' frame, and a green or red dot 3/8 of a step wide showing its state.
    ''' </summary>
    Public Sub DrawAccessory(ByVal g As Graphics, ByVal p As Point, ByVal accessory As AccessoryDevice)
        If (mViewAddress) Then Return

        Dim c As Color
        Dim fillBrush As SolidBrush
        Dim tmp As Rectangle

        tmp.Width = mTileDX * 5 / 8
        tmp.Height = mTileDY * 5 / 8
        tmp.X = p.X - tmp.Width / 2
        tmp.Y = p.Y - tmp.Height / 2

        ' The shadow offset grows with zoom: 3 pixels at zoom 2.
        Dim dx As Integer = mTileZoom + 1
        Dim dy As Integer = mTileZoom + 1

        g.FillRectangle(New SolidBrush(Color.Black), tmp.X + dx, tmp.Y + dy, tmp.Width, tmp.Height)

        g.FillRectangle(New SolidBrush(Color.Black), tmp)
        g.DrawRectangle(New Pen(Color.White), tmp)

        If (accessory.State = AccessoryDevice.STATE_ENUM.GREEN) Then
            c = Color.Green
        Else
            c = Color.Red
        End If

        fillBrush = New SolidBrush(c)
        tmp.Width = mTileDX * 3 / 8
        tmp.Height = mTileDY * 3 / 8
        tmp.X = p.X - tmp.Width / 2
        tmp.Y = p.Y - tmp.Height / 2
        g.FillEllipse(fillBrush, tmp)
    End Sub

    ''' <summary>
    ''' Draws the text s in a box filled with colour c and framed in white, centred on (x, y). The
    ''' font size is zoom * 2 + 4, so 8 at zoom 2, and the font is created and disposed on every
    ''' call.
    ''' </summary>
    Public Sub DrawAddress(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal c As Color, ByVal s As String)
        Dim b As SolidBrush
        Dim f As Font

        Dim fontSize As Integer
        fontSize = mTileZoom * 2 + 4
        f = New Font("Arial", fontSize)

        Dim p As SizeF

        p = g.MeasureString(s, f)
        ' The padding is one pixel per zoom unit on each side, added to the measured text size
        ' before the box is centred.
        Dim margin As Single = Me.mTileZoom
        p.Height += 2 * margin
        p.Width += 2 * margin
        x -= p.Width / 2
        y -= p.Height / 2
        Dim r As Rectangle = New Rectangle(x, y, p.Width, p.Height)
        b = New SolidBrush(c)
        g.FillRectangle(b, r)
        g.DrawRectangle(Pens.White, r)
        g.DrawString(s, f, Brushes.White, x + margin, y + margin)
        b.Dispose()
        f.Dispose()
    End Sub

    ' Computes the lable center location in the buffer coordinate system.
    Public Function GetLabelAnchor(ByVal g As Graphics, ByVal label As Label) As Point
        ' The anchor is the centre of the label's tile. g is not used here.
        Return TileCoordinateToCartesian(New Point(label.X, label.Y))
    End Function

    ' Computes the bounding rectangle of the label in the buffer coordinate system.
    Public Function GetLabelBoundary(ByVal g As Graphics, ByVal label As Label) As Rectangle
        ' The box is one tile step high and as wide as the text plus two margins, but at least one
        ' step wide. Its horizontal position depends on label.Anchor.
        Dim p As Point = GetLabelAnchor(g, label)
        Dim r As Rectangle = Nothing

        Dim sizef As SizeF = g.MeasureString(label.Text, mLabelFont)
        r.Height = mTileDY
        r.Width = sizef.Width + mLabelMargin * 2
        If r.Width < mTileDY Then r.Width = mTileDY

        ' For example, at zoom 2 a label on tile (5,2) anchors at (160,64). With a box width of
        ' 56, Left puts X at 144, the tile's left edge; Right puts X at 120, so the box ends at
        ' the tile's right edge; and Center puts X at 132. Y is always 48. Any anchor text other
        ' than "Center" or "Right" is treated as Left.
        Select Case label.Anchor
            Case "Center"
                r.X = p.X - r.Width / 2
                r.Y = p.Y - mTileDY / 2
            Case "Right"
                r.X = p.X + mTileDX / 2 - r.Width
                r.Y = p.Y - mTileDY / 2
            Case Else 'Left
                r.X = p.X - mTileDX / 2
                r.Y = p.Y - mTileDY / 2
        End Select

        Return r
    End Function

    ''' <summary>
    ''' Draws one label if its box intersects region. Both rectangles are in map pixel coordinates,
    ''' which is what DrawMap passes in.
    ''' </summary>
    Public Sub DrawLabel(ByVal g As Graphics, ByVal region As Rectangle, ByVal label As Label)
        'mLabel.region is in buffer coordinates and region is also in buffer coordinates...

        Dim r As Rectangle = GetLabelBoundary(g, label)
        ' Labels come from a global list rather than from the tiles being drawn, so this test is
        ' the only thing that skips labels outside the repainted area.
        If (r.IntersectsWith(region) = False) Then Return

        Dim x, y As Integer
        x = r.X + mLabelMargin
        y = r.Y + mLabelMargin

        Dim margin As Single = Me.mTileZoom
        ' A black copy offset by the zoom, drawn first, gives the white text a drop shadow.
        g.DrawString(label.Text, mLabelFont, New SolidBrush(Color.Black), x + margin, y + margin)
        g.DrawString(label.Text, mLabelFont, New SolidBrush(Color.White), x, y)

        ' Draw the label bounding rectangle

        If (mDragMode = DRAGMODEENUM.BULLDOZER Or mDragMode = DRAGMODEENUM.LABELS Or mEditingLabel) Then
            ' In bulldozer or label mode, or while a label is being edited, the box gets a
            ' half-transparent fill, a white frame and a cross at its anchor, showing what can be
            ' selected.
            Dim radius As Integer = r.Height / 2
            Dim drawpen As New Pen(Color.White, 1)
            g.FillRectangle(New SolidBrush(Color.FromArgb(127, 0, 0, 0)), r)
            g.DrawRectangle(drawpen, r)

            ' The cross arms are half the box height minus two text margins.
            radius -= mLabelMargin * 2

            Dim p As Point = GetLabelAnchor(g, label)
            g.DrawLine(drawpen, p.X, p.Y - radius, p.X, p.Y + radius)
            g.DrawLine(drawpen, p.X - radius, p.Y, p.X + radius, p.Y)
        End If

    End Sub

    Private mDebugCount As Integer = 0

    ''' <summary>
    ''' Outlines r in a colour that rotates white, red, blue on each call, so neighbouring repaint
    ''' rectangles can be told apart.
    ''' </summary>
    Private Sub DrawDebugRectangle(ByVal g As Graphics, ByVal r As Rectangle)
        mDebugCount = (mDebugCount + 1) Mod 3
        Dim color As Color
        Select Case mDebugCount
            Case 0
                color = Color.White
            Case 1
                color = Color.Red
            Case 2
                color = Color.Blue
        End Select
        ' DrawRectangle covers one pixel more than the width and height, so shrinking by one keeps
        ' the outline inside r.
        r.Width -= 1
        r.Height -= 1
        g.DrawRectangle(New Pen(color), r)
    End Sub

    ''' <summary>
    ''' Outlines a square one tile step wide centred on p. With p being a tile centre, the square
    ''' matches the tile.
    ''' </summary>
    Private Sub DrawCursor(ByVal g As Graphics, ByVal p As Point)
        Dim p0 As Point = New Point(p.X - mTileDX / 2, p.Y - mTileDY / 2)
        Dim p1 As Point = New Point(p0.X + mTileDX, p0.Y + mTileDY)

        g.DrawLine(Pens.White, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p0.X, p0.Y, p0.X, p1.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p0.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Red version of DrawCursor.
    ''' </summary>
    Private Sub DrawCursorNo(ByVal g As Graphics, ByVal p As Point)
        Dim p0 As Point = New Point(p.X - mTileDX / 2, p.Y - mTileDY / 2)
        Dim p1 As Point = New Point(p0.X + mTileDX, p0.Y + mTileDY)

        g.DrawLine(Pens.Red, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(Pens.Red, p0.X, p0.Y, p0.X, p1.Y)
        g.DrawLine(Pens.Red, p1.X, p1.Y, p1.X, p0.Y)
        g.DrawLine(Pens.Red, p1.X, p1.Y, p0.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Draws the same white square as DrawCursor.
    ''' </summary>
    Private Sub DrawCursorYes(ByVal g As Graphics, ByVal p As Point)
        Dim p0 As Point = New Point(p.X - mTileDX / 2, p.Y - mTileDY / 2)
        Dim p1 As Point = New Point(p0.X + mTileDX, p0.Y + mTileDY)

        g.DrawLine(Pens.White, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p0.X, p0.Y, p0.X, p1.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p0.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Snaps the mouse point down to multiples of the tile step. Since tile centres lie on those
    ''' multiples, the square spans from one tile centre to the next, covering the cell shared by
    ''' four tiles rather than a single tile.
    ''' </summary>
    Private Sub DrawSceneryCursor(ByVal g As Graphics, ByVal p As Point)
        Dim p0 As Point
        Dim p1 As Point

        Dim x As Integer = p.X
        Dim y As Integer = p.Y

        x \= mTileDX
        y \= mTileDY

        x *= mTileDX
        y *= mTileDY

        p0 = New Point(x, y)
        p1 = New Point(x + mTileDX, y + mTileDY)

        g.DrawLine(Pens.White, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p0.X, p0.Y, p0.X, p1.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p0.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Same snapping as DrawSceneryCursor, but on a half-step grid, so the square covers one
    ''' quarter of a tile.
    ''' </summary>
    Private Sub DrawMiniCursor(ByVal g As Graphics, ByVal p As Point)
        Dim p0 As Point
        Dim p1 As Point

        Dim x As Integer = p.X
        Dim y As Integer = p.Y

        x \= (mTileDX \ 2)
        y \= (mTileDY \ 2)

        x *= (mTileDX \ 2)
        y *= (mTileDY \ 2)

        p0 = New Point(x, y)
        p1 = New Point(x + mTileDX \ 2, y + mTileDY \ 2)

        g.DrawLine(Pens.White, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p0.X, p0.Y, p0.X, p1.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p1.X, p0.Y)
        g.DrawLine(Pens.White, p1.X, p1.Y, p0.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Renders the whole used extent of the map into rectangle r of another Graphics object, such
    ''' as a printer page. It temporarily changes the zoom and restores it afterwards.
    ''' </summary>
    Public Sub Print(ByVal g As Graphics, ByVal r As Rectangle)
        Dim ratioA As Double
        Dim ratioB As Double
        Dim printZoom As Double
        Dim oldZoom As Double = mTileZoom
        Dim minX, minY, maxX, maxY As Integer
        Dim x0, y0, x1, y1 As Integer
        Dim dx, dy As Integer
        Dim hh, ww As Double
        Dim bitmap As Bitmap
        Dim bitmapGraphics As Graphics
        Dim mapRectangle As Rectangle
        Dim transform As Drawing2D.Matrix

        minX = mTileMap.MinX
        minY = mTileMap.MinY
        maxX = mTileMap.MaxX
        maxY = mTileMap.MaxY

        ' Same margin-of-one-tile extent as ZoomToFit, measured at 16 pixels per tile.
        x0 = (minX - 1) * 16
        y0 = (minY - 1) * 16
        x1 = (maxX + 1) * 16
        y1 = (maxY + 1) * 16

        If x0 < 0 Then x0 = 0
        If y0 < 0 Then y0 = 0

        dx = x1 - x0
        dy = y1 - y0

        ww = r.Width
        hh = r.Height

        ratioA = hh / dy
        ratioB = ww / dx

        printZoom = ratioA
        If (ratioA > ratioB) Then printZoom = ratioB
        ' Printing allows zoom down to 0.5, while ZoomToFit allows 1 at the lowest. The upper
        ' limit of 3 is the same.
        If (printZoom < 0.5) Then printZoom = 0.5
        If (printZoom > 3.0) Then printZoom = 3.0

        ' This reloads every sprite sheet and rebuilds the screen buffer at the print scale, and
        ' the restore at the end does it all again.
        Me.Zoom = printZoom

        x0 = (minX - 1) * mTileDX
        y0 = (minY - 1) * mTileDY
        x1 = (maxX + 1) * mTileDX
        y1 = (maxY + 1) * mTileDY

        If x0 < 0 Then x0 = 0
        If y0 < 0 Then y0 = 0

        dx = x1 - x0
        dy = y1 - y0

        ratioA = dx / dy
        ratioB = r.Width / r.Height

        ' Shrinks r to the extent's aspect ratio so the image is not distorted. For example, a 640
        ' by 320 extent (ratio 2) on an 800 by 800 page (ratio 1) reduces the height to 800 * 1 /
        ' 2 = 400.
        If (ratioA > ratioB) Then
            r.Height = r.Height * ratioB / ratioA
        Else
            r.Width = r.Width * ratioA / ratioB
        End If

        bitmap = New Bitmap(dx, dy)
        bitmapGraphics = Graphics.FromImage(bitmap)

        mapRectangle = r
        mapRectangle.X = x0
        mapRectangle.Y = y0
        mapRectangle.Width = dx
        mapRectangle.Height = dy

        ' A pure translation, so map pixel (x0, y0) lands at pixel (0, 0) of the temporary bitmap.
        ' DrawMap then draws at full size and DrawImage scales the result into r.
        transform = New Drawing2D.Matrix(1, 0, 0, 1, 0 - x0, 0 - y0)
        bitmapGraphics.Transform = transform

        Me.DrawMap(bitmapGraphics, mapRectangle)

        g.DrawImage(bitmap, r)
        g.DrawRectangle(Pens.Black, r)
        bitmapGraphics.Dispose()
        bitmap.Dispose()

        ' Restoring the zoom reloads the screen-scale sheets and rebuilds the buffer, so the view
        ' must be repainted afterwards.
        Me.Zoom = oldZoom
    End Sub

    ' Summary
    '  Draws the region defined by the input rectangle in buffer space
    '  into the underlying tile buffer, orgin at (0,0).
    ' 
    Public Sub DrawMap(ByVal g As Graphics, ByVal r As Rectangle)
        Dim dragPen As Pen

        ' An empty rectangle has nothing to paint, and returning here skips the labels and cursor
        ' as well.
        If (r.Width = 0) Then Return
        If (r.Height = 0) Then Return

        Dim x0 As Integer = 0
        Dim y0 As Integer = 0
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0

        ' Converts the region to a range of tile columns and rows. At zoom 2, a region from x 100
        ' to 300 gives columns 3 to 300 \ 32 + 1 = 10. The extra column covers tiles centred just
        ' beyond the region whose left half still falls inside it. The upper end is clipped to the
        ' last tile; the lower end is not checked.
        x0 = (r.X \ mTileDX)
        x1 = (r.X + r.Width) \ mTileDX + 1
        If (x1 > (mTileMap.Width - 1)) Then x1 = mTileMap.Width - 1

        y0 = (r.Y \ mTileDY)
        y1 = (r.Y + r.Height) \ mTileDY + 1
        If (y1 > (mTileMap.Height - 1)) Then y1 = mTileMap.Height - 1

        dragPen = New Pen(Color.White, 1)

        'Draw each tile over all the visible region in the coordinate system of the TileMap.
        'Need to iterator in (real map) coordinate space.

        For X As Integer = x0 To x1
            For Y As Integer = y0 To y1
                Dim currentTile As Tile
                Dim a As Point

                ' Each pass asks the map for the tile again and uses it without a Nothing check.
                ' The range above keeps the indices within the map's width and height.
                currentTile = mTileMap.GetTile(X, Y)

                a = currentTile.GetCartesian()

                ' Selects one of the 16 cells of a 4-by-4 sheet from the tile's own value, so each
                ' tile keeps the same grass, water or tree variant on every repaint.
                Dim randomIndex As Integer = currentTile.mChaos Mod 16

                Dim deep As Integer
                Dim water As Integer

                water = currentTile.GetWater()
                deep = currentTile.GetDeepWater()

                ' First draw water AND deep water into the tile
                If (deep > 0) Then
                    ' Layers for a tile that has deep water: full deep water first, then the
                    ' shallow-water transition on the parts without deep water, then grass over
                    ' the parts with neither. A value of 15 means all four bits are set, and
                    ' nothing else needs to be drawn over it.
                    DrawTerrainTile(g, mDeepWaterTiles, randomIndex, a)
                    If (deep < 15) Then
                        ' Xor 15 gives the complement of the 4-bit mask. For example, deep 3 gives
                        ' 12, so the transition cell for the other two bits is drawn.
                        DrawTerrainTile(g, mWaterTransitionTiles, deep Xor 15, a)
                        Dim blend As Integer = water Or deep
                        If (blend < 15) Then
                            DrawTerrainTile(g, mGrassTransitionTiles, blend Xor 15, a)
                        End If
                    End If
                ElseIf (water > 0) Then
                    ' Shallow water follows the same pattern with one fewer layer: full water,
                    ' then grass over the bits not set in the water mask.
                    DrawTerrainTile(g, mWaterTiles, randomIndex, a)
                    If (water < 15) Then
                        DrawTerrainTile(g, mGrassTransitionTiles, water Xor 15, a)
                    End If
                Else
                    DrawTerrainTile(g, mGrassTiles, randomIndex, a)
                End If

                ' Draw trees if needed.
                If (currentTile.mTrees = 15) Then
                    ' Fully wooded tiles use a random variant from the tree sheet. Partly wooded
                    ' tiles use their 1-to-14 mask as the index into the transition sheet.
                    DrawTreeTile(g, mTreeTiles, randomIndex, a)
                ElseIf (currentTile.mTrees > 0) Then
                    DrawTreeTile(g, mTreeTransitionTiles, currentTile.mTrees, a)
                End If

                ' Draw roads if needed.
                If (currentTile.mRoads > 0) Then
                    ' Roads are drawn after terrain and trees so that they cover them.
                    DrawTerrainTile(g, mRoadTiles, mRoadTranslate(currentTile.mRoads), a)
                    ' Each of the four low bits of mCars adds one colour of car, drawn in the same
                    ' cell as the road. Cars are not drawn on a tile that also holds track.
                    If (currentTile.mCars > 0 And currentTile.Track Is Nothing) Then
                        If ((currentTile.mCars And 1) <> 0) Then DrawTerrainTile(g, mCarsRedTiles, mRoadTranslate(currentTile.mRoads), a)
                        If ((currentTile.mCars And 2) <> 0) Then DrawTerrainTile(g, mCarsGreenTiles, mRoadTranslate(currentTile.mRoads), a)
                        If ((currentTile.mCars And 4) <> 0) Then DrawTerrainTile(g, mCarsBlueTiles, mRoadTranslate(currentTile.mRoads), a)
                        If ((currentTile.mCars And 8) <> 0) Then DrawTerrainTile(g, mCarsGrayTiles, mRoadTranslate(currentTile.mRoads), a)
                    End If
                End If

                ' Draw building.
                If Not (currentTile.mBuilding Is Nothing) Then
                    DrawBuildingTile(g, a, currentTile.mBuilding)
                End If

                ' Draws accessory.
                If Not (currentTile.Accessory Is Nothing) Then
                    DrawAccessory(g, a, currentTile.Accessory)
                End If
            Next
        Next

        ' Draw the track area first...
        For X As Integer = x0 To x1
            ' Track runs in its own pass after every tile's terrain. Track sprites are wider than
            ' a tile step, so drawing them in the first pass would let the terrain of tiles drawn
            ' later cover their overhang.
            For Y As Integer = y0 To y1
                Dim currentTile As Tile

                currentTile = mTileMap.GetTile(X, Y)

                ' Draw track if needed.
                If Not (currentTile.Track Is Nothing) Then
                    ' Index 0 means no sprite, and 1 to 40 map onto the 8-by-5 sheet. For example,
                    ' index 17 gives (17 - 1) Mod 8 = 0 and 16 \ 8 = 2, which is column 0, row 2.
                    If (currentTile.Track.TileIndex > 0 And currentTile.Track.TileIndex <= 40) Then
                        Dim tx As Integer = (currentTile.Track.TileIndex - 1) Mod 8
                        Dim ty As Integer = (currentTile.Track.TileIndex - 1) \ 8
                        Dim p As Point = currentTile.GetCartesian()
                        DrawTrackTile(g, tx, ty, p.X, p.Y)
                        ' With addresses shown, the state indicators of ordinary track are hidden
                        ' under the address tags; bumpers keep theirs.
                        If (currentTile.Track.IsBumper() Or mViewAddress = False) Then currentTile.Track.DrawState(g)
                    End If
                End If
            Next
        Next

        ' Grid lines come after the track so they stay visible over the sprites, but before the
        ' rolling stock so the trains cover them.
        If (Me.ViewGrid) Then
            For X As Integer = x0 To x1
                For Y As Integer = y0 To y1
                    Dim p2, p3 As Point
                    Dim p As Point = mTileMap.GetTile(X, Y).GetCartesian()

                    If mGridPen1 Is Nothing Then mGridPen1 = New Pen(Color.FromArgb(64, 255, 255, 255))
                    If mGridPen2 Is Nothing Then mGridPen2 = New Pen(Color.FromArgb(64, 0, 0, 0))

                    p2 = New Point(p.X - mTileDX / 2, p.Y - mTileDY / 2)
                    p3 = New Point(p2.X + mTileDX - 1, p2.Y + mTileDY - 1)

                    ' Only each tile's top and left edges are drawn; the neighbouring tiles' edges
                    ' close the grid. Since p3 is one pixel short of the next tile, the lines meet
                    ' without overlapping. The pens are half transparent.
                    g.DrawLine(mGridPen1, p2.X, p2.Y, p3.X, p2.Y)
                    g.DrawLine(mGridPen1, p2.X, p2.Y, p2.X, p3.Y)
                Next
            Next
        End If

        ' Next draw the track entites
        For X As Integer = x0 To x1
            ' Rolling stock is drawn after all track in the range so that a car overhanging a
            ' neighbouring tile is not covered by that tile's track.
            For Y As Integer = y0 To y1
                Dim currentTrack As Track

                currentTrack = mTileMap.GetTile(X, Y).Track
                If (currentTrack Is Nothing) Then Continue For
                Dim stock = currentTrack.Stock
                If Not (stock Is Nothing) Then stock.Draw(g)
            Next
        Next

        ' Draw the couplers above everything
        For X As Integer = x0 To x1
            ' Couplers get a pass of their own so that no car drawn afterwards can cover them.
            For Y As Integer = y0 To y1
                Dim currentTrack As Track

                currentTrack = mTileMap.GetTile(X, Y).Track
                If (currentTrack Is Nothing) Then Continue For
                Dim stock = currentTrack.Stock
                If Not (stock Is Nothing) Then stock.DrawCouplers(g)
            Next
        Next

        ' Draw device addresses
        If (mViewAddress = True) Then
            ' Address tags are the last map layer, above the stock, so they remain readable.
            For x As Integer = x0 To x1
                For y As Integer = y0 To y1

                    ' Get a reference to the current tile
                    Dim currentTile As Tile
                    currentTile = mTileMap.GetTile(x, y)

                    ' Draw rolling stock address if needed
                    If Not (currentTile.Track Is Nothing) Then
                        If Not (currentTile.Track.Stock Is Nothing) Then
                            Dim text As String = currentTile.Track.Stock.GetAddressString()
                            If Not (text Is Nothing) Then
                                Dim p As Point = currentTile.Track.Stock.GetCartesian()
                                If (currentTile.Track.Stock.Selected) Then
                                    ' Selected stock is tagged green and other stock black. Active
                                    ' sensors, curved turnouts and non-green accessories are
                                    ' tagged red, and the opposite states green.
                                    DrawAddress(g, p.X, p.Y, Color.Green, text)
                                Else
                                    DrawAddress(g, p.X, p.Y, Color.Black, text)
                                End If
                            End If
                        End If
                        If (currentTile.Track.HasSensor() Or currentTile.Track.IsTurnout()) Then
                            Dim p As Point = currentTile.GetCartesian()
                            If (currentTile.Track.HasSensor()) Then
                                Dim sensor As SensorDevice = currentTile.Track.Sensor
                                Dim text As String = "S" + sensor.Address.ToString()
                                If (sensor.Active) Then
                                    DrawAddress(g, p.X, p.Y, Color.Red, text)
                                Else
                                    DrawAddress(g, p.X, p.Y, Color.Green, text)
                                End If
                            End If
                            If (currentTile.Track.IsTurnout()) Then
                                Dim turnout As Turnout = currentTile.Track
                                Dim text As String = "T" + turnout.Device.Address.ToString()
                                If (turnout.Device.State = TurnoutDevice.STATE_ENUM.CURVED) Then
                                    DrawAddress(g, p.X, p.Y, Color.Red, text)
                                Else
                                    DrawAddress(g, p.X, p.Y, Color.Green, text)
                                End If
                            End If
                        End If
                    End If

                    ' Draw accessory address if needed.
                    If Not (currentTile.Accessory Is Nothing) Then
                        Dim p As Point = currentTile.GetCartesian()
                        Dim accessory As AccessoryDevice = currentTile.Accessory
                        Dim text As String = "A" + accessory.Address.ToString()
                        If (accessory.State = AccessoryDevice.STATE_ENUM.GREEN) Then
                            DrawAddress(g, p.X, p.Y, Color.Green, text)
                        Else
                            DrawAddress(g, p.X, p.Y, Color.Red, text)
                        End If
                    End If
                Next
            Next
        End If

        ' Draw all lables
        For Each label As Label In [Global].Layout.LabelList
            ' Every label is tested against r; DrawLabel itself skips the ones that do not
            ' intersect it.
            DrawLabel(g, r, label)
        Next

        ' Draw the final UI ovelay. Pass the mouse pointer over the correct tile for 
        '  the view port. This moving offsetted coordinate system is NOT used
        '  in this case.

        If (mContextSelect) Then
            ' While the right button is held, the cursor shows the tile the context menu will act
            ' on, whatever the drag mode.
            Dim h, p As Point
            h = CartesianToTileCoordinate(mMousePoint)
            p = TileCoordinateToCartesian(h)
            DrawCursor(g, p)
        ElseIf (mStatusBarPanel.Text <> "") Then
            ' The status panel text is empty until the mouse moves over the control and is cleared
            ' again by MouseLeave, so the hover cursor appears only while the mouse is over the
            ' view.
            Dim h, p As Point
            h = CartesianToTileCoordinate(mMousePoint)
            p = TileCoordinateToCartesian(h)
            Dim current As Tile = mTileMap.GetTile(h.X, h.Y)
            If (current Is Nothing) Then Return

            Select Case mDragMode
                Case DRAGMODEENUM.POINTER
                    DrawCursor(g, p)
                Case DRAGMODEENUM.BUILDING
                    DrawCursor(g, p)
                Case DRAGMODEENUM.CARS
                    DrawCursor(g, p)
                Case DRAGMODEENUM.LABELS
                    DrawCursor(g, p)
                Case DRAGMODEENUM.ROADS
                    ' During a road or track drag, the line and both end squares replace the hover
                    ' cursor. Both points are tile centres, so the squares sit on tiles.
                    If (mDragging) Then
                        g.DrawLine(dragPen, mDragP1, mDragP2)
                        DrawCursor(g, mDragP1)
                        DrawCursor(g, mDragP2)
                    Else
                        DrawCursor(g, p)
                    End If
                Case DRAGMODEENUM.TRACK
                    If (mDragging) Then
                        g.DrawLine(dragPen, mDragP1, mDragP2)
                        DrawCursor(g, mDragP1)
                        DrawCursor(g, mDragP2)
                    Else
                        DrawCursor(g, p)
                    End If
                Case DRAGMODEENUM.BULLDOZER
                    ' The bulldozer and scenery tools draw their cursor from the raw mouse point,
                    ' because their cursors snap to a finer grid or an offset grid rather than to
                    ' tile centres.
                    DrawMiniCursor(g, mMousePoint)
                Case DRAGMODEENUM.TREES
                    DrawSceneryCursor(g, mMousePoint)
                Case DRAGMODEENUM.WATER
                    DrawSceneryCursor(g, mMousePoint)
                Case DRAGMODEENUM.DEEP_WATER
                    DrawSceneryCursor(g, mMousePoint)
            End Select
        End If
    End Sub

    ' Summary
    '   Draws the buffer into graphics object.
    '
    ' Remarks
    '   Normalized scroll uses both the StartPointDX/DY to provide the landing point
    '   for the rendering of the factual, somewhat circular buffer view into the bitmap.
    '   In addition, the actual scroll value of this visual control is synced with the
    '   start points so that the scroll values are synced together. Thus the state
    '   machine of scroll will remain unchanged.
    Private Sub NormalPaint(ByVal g As Graphics, ByVal r As Rectangle)
        ' Repaints screen rectangle r. The rectangle is shifted by the scroll values into map
        ' pixels, and the map drawn there goes into the buffer at the same screen position. For
        ' example, with scroll (100, 50) and clip (10, 10, 20, 20), the map region starting at
        ' (110, 60) is drawn and lands at buffer (10, 10).
        Dim m As Drawing2D.Matrix
        Dim gg As Graphics

        ' Maps the realtime buffer coordinates back to the offsetted coordinates
        m = New Drawing2D.Matrix(1, 0, 0, 1, 0 - mHScroll.Value, 0 - mVScroll.Value)

        ' Maps the buffer coordinates to on the screen.
        Dim br As Rectangle = r
        br.X += mHScroll.Value
        br.Y += mVScroll.Value

        ' Create a graphics instance for painting into a bitmap buffer that
        '  is persistent. This reduses the amount of state creating passed
        '  to the drawing command.

        gg = Graphics.FromImage(mBuffer)
        ' The transform subtracts the scroll values, so map pixel (scroll.X + r.X) is drawn at
        ' buffer pixel r.X. The buffer therefore mirrors the screen one to one.
        gg.Transform = m

        ' Draw the map into the buffer
        DrawMap(gg, br)

        gg.Dispose()

        ' Whole tiles overhang r in the buffer, but only r is copied to the screen, so pixels
        ' outside the clip are never shown half-updated.
        g.DrawImage(mBuffer, r.X, r.Y, r, GraphicsUnit.Pixel)
    End Sub

    ' Summary
    ' Requests an update of the region of screen centered on point p
    Public Sub InvalidateFromPoint(ByVal p As Point)
        ' Converts a map pixel point to screen coordinates and invalidates a square two tile steps
        ' wide centred on it, enough for one tile drawn around that point.
        Dim x As Integer = p.X - mHScroll.Value
        Dim y As Integer = p.Y - mVScroll.Value
        Dim r As Rectangle

        r.X = x - mTileDX
        r.Y = y - mTileDY
        r.Width = 2 * mTileDX
        r.Height = 2 * mTileDY

        Invalidate(r)
    End Sub

    ' Summary
    ' Requests an update of the region of screen centered on point p
    Public Sub InvalidateFromPoint(ByVal p As Point, ByVal radius As Double)
        Dim x As Integer = p.X - mHScroll.Value
        Dim y As Integer = p.Y - mVScroll.Value
        Dim r As Rectangle

        ' The radius is given in tile steps. At zoom 2 a radius of 1.5 gives a 96-pixel square,
        ' and a radius of 2 gives 128 pixels.
        r.X = x - mTileDX * radius
        r.Y = y - mTileDY * radius
        r.Width = radius * 2 * mTileDX
        r.Height = radius * 2 * mTileDY

        Invalidate(r)
    End Sub

    ' Summary
    ' Requests an update of the region of screen centered on the coordinate specifed.
    Public Sub InvalidateFromTileCoordinate(ByVal p As Point)
        InvalidateFromTileCoordinate(p, 1.0#)
    End Sub

    ' Summary
    ' Requests an update of the region of screen centered on the coordinate specifed.
    Public Sub InvalidateFromTileCoordinate(ByVal p As Point, ByVal r As Double)
        Dim x As Integer
        Dim y As Integer

        ' Converts the tile to its centre in map pixels, so the invalidated square is centred on
        ' the tile.
        x = p.X * mTileDX
        y = p.Y * mTileDY

        InvalidateFromPoint(New Point(x, y), r)
    End Sub

    ' Summary
    ' Implements circular blit of the buffer into the onscreen bitmap.
    ' Draws the buffer to the screen with respect to wrap round.
    Private Sub RotaryPaint(ByVal g As Graphics)
        ' Copies the buffer to the screen as a wrapped image, one page wide and high, where the
        ' scroll value modulo the page size picks the wrap point. The four copies move the
        ' quadrants so that buffer pixel (x, y) lands at screen (0, 0).
        Dim x, y As Integer

        Dim DX = mHScroll.LargeChange
        Dim DY = mVScroll.LargeChange

        ' For example, with a page width of 500 and a horizontal scroll of 1200, the wrap point is
        ' 200: buffer columns 200 to 499 go to the left of the screen and columns 0 to 199 follow
        ' them.
        x = mHScroll.Value Mod DX
        y = mVScroll.Value Mod DY

        Dim r As Rectangle

        r = New Rectangle(x, y, DX - x, DY - y)
        g.DrawImage(mBuffer, 0, 0, r, GraphicsUnit.Pixel)

        r = New Rectangle(x, 0, DX - x, y)
        g.DrawImage(mBuffer, 0, DY - y, r, GraphicsUnit.Pixel)

        r = New Rectangle(0, y, x, DY - y)
        g.DrawImage(mBuffer, DX - x, 0, r, GraphicsUnit.Pixel)

        r = New Rectangle(0, 0, x, y)
        g.DrawImage(mBuffer, DX - x, DY - y, r, GraphicsUnit.Pixel)

        Dim p As New Pen(Color.White)

        ' White lines mark where the wrapped pieces meet.
        g.DrawLine(p, DX - x, 0, DX - x, DY)
        g.DrawLine(p, 0, DY - y, DX, DY - y)
        p.Dispose()

    End Sub

#Region " Events "

    ''' <summary>
    ''' Nothing is drawn until a map is attached.
    ''' </summary>
    Private Sub TileMapView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If (mTileMap Is Nothing) Then Return
        ' Mono can hand a clip rectangle that starts above or left of the control.
        NormalPaint(e.Graphics, Rectangle.Intersect(e.ClipRectangle, Me.ClientRectangle))
    End Sub

    ''' <summary>
    ''' Rebuilds the buffer at the visible size and places both scrollbars and the corner box. The
    ''' scroll ranges are made to match the map at the current tile step.
    ''' </summary>
    Private Sub UpdateLayout()
        Dim w As Integer = Me.Width - mVScroll.Width
        Dim h As Integer = Me.Height - mHScroll.Height

        ' A Bitmap cannot have a zero or negative size, so a control collapsed smaller than its
        ' scrollbars still gets a 1-by-1 buffer.
        If (w <= 0) Then w = 1
        If (h <= 0) Then h = 1

        If mBuffer IsNot Nothing Then
            mBuffer.Dispose()
            mBuffer = Nothing
        End If

        mBuffer = New Bitmap(w, h, Drawing.Imaging.PixelFormat.Format32bppPArgb)

        mHScroll.Top = h
        mHScroll.Left = 0
        mHScroll.Width = w
        ' A large change of one full page makes the scrollbar thumb represent the visible
        ' fraction, and clicking the track moves by one screen. A small change moves by half a
        ' tile.
        mHScroll.LargeChange = w
        mHScroll.SmallChange = mTileDX \ 2

        mVScroll.Left = w
        mVScroll.Top = 0
        mVScroll.Height = h
        mVScroll.LargeChange = h
        mVScroll.SmallChange = mTileDY \ 2

        mCorner.Top = h
        mCorner.Left = w

        If (mTileMap Is Nothing) Then
            mHScroll.Maximum = w
            mVScroll.Maximum = h
            mHScroll.Enabled = False
            mVScroll.Enabled = False
        Else
            mHScroll.Enabled = True
            mVScroll.Enabled = True
            ' The range ends at the centre of the last tile, in map pixels.
            mHScroll.Maximum = (mTileMap.Width - 1) * mTileDX
            mVScroll.Maximum = (mTileMap.Height - 1) * mTileDY

            Dim value As Integer
            Dim max As Integer

            value = mHScroll.Value
            ' After a resize or a zoom out, the current value may lie beyond the last full page.
            ' It is pulled back to Maximum minus LargeChange, never below 0. Changing Value raises
            ' ValueChanged, which refreshes the view.
            max = mHScroll.Maximum - mHScroll.LargeChange
            If (max < 0) Then max = 0
            If (value > max) Then mHScroll.Value = max

            value = mVScroll.Value
            max = mVScroll.Maximum - mVScroll.LargeChange
            If (max < 0) Then max = 0
            If (value > max) Then mVScroll.Value = max
        End If

    End Sub

    Private Sub TileMapView_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        UpdateLayout()
    End Sub

    Private Sub TileMapView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Refresh repaints immediately instead of waiting for the next paint message.
        Me.Refresh()
    End Sub

    Private Sub TileMapView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Adds the scroll values so the stored point is in map pixels, and repaints the tile under
        ' it so the cursor appears.
        mMousePoint = New Point(e.X + mHScroll.Value, e.Y + mVScroll.Value)

        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))

        ' A right click only marks the tile for the context menu and starts no tool.
        If (e.Button = MouseButtons.Right) Then
            mContextSelect = True
            Return
        End If

        ' Editing tools work only when the layout has no power. While it has power, a left click
        ' just moves the cursor.
        If (e.Button = MouseButtons.Left And [Global].Layout.HasPower = False) Then
            Select Case mDragMode
                Case DRAGMODEENUM.TRACK
                    ' The drag starts at the centre of the nearest tile. SetDragP2 then snaps the
                    ' other end onto the same straight run of tiles.
                    mDragP1 = TileCoordinateToCartesian(CartesianToTileCoordinate(mMousePoint))
                    SetDragP2(mMousePoint.X, mMousePoint.Y)
                    mDragging = True
                Case DRAGMODEENUM.BUILDING
                    OnInsertBuilding()
                    mDragging = True
                Case DRAGMODEENUM.CARS
                    OnInsertCars()
                    mDragging = True
                Case DRAGMODEENUM.ROADS
                    mDragP1 = TileCoordinateToCartesian(CartesianToTileCoordinate(mMousePoint))
                    SetDragP2(mMousePoint.X, mMousePoint.Y)
                    mDragging = True
                Case DRAGMODEENUM.WATER
                    ' Scenery tools take both the tile and the exact mouse point, and apply again
                    ' on every move while dragging. The area repainted is 1.5 tile steps around
                    ' the pointer.
                    mTileMap.AddWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
                    InvalidateFromPoint(mMousePoint, 1.5)
                    mDragging = True
                Case DRAGMODEENUM.DEEP_WATER
                    mTileMap.AddDeepWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
                    InvalidateFromPoint(mMousePoint, 1.5)
                    mDragging = True
                Case DRAGMODEENUM.TREES
                    mTileMap.AddTrees(CartesianToTileCoordinate(mMousePoint), mMousePoint)
                    InvalidateFromPoint(mMousePoint, 1.5)
                    mDragging = True
                Case DRAGMODEENUM.LABELS
                    OnInsertLabel()
                Case DRAGMODEENUM.BULLDOZER
                    ' The bulldozer passes True so that, on a tile with nothing else to remove, it
                    ' also clears water and trees.
                    OnEditDelete(True)
                    mDragging = True
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Repaints the cursor area at both the old and new mouse positions, shows the tile under the
    ''' mouse in the status bar, and advances any drag in progress.
    ''' </summary>
    Private Sub TileMapView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim p As Point
        Dim r As Rectangle

        InvalidateFromPoint(mMousePoint, 1.5)

        mMousePoint = New Point(e.X + mHScroll.Value, e.Y + mVScroll.Value)

        InvalidateFromPoint(mMousePoint, 1.5)

        p = CartesianToTileCoordinate(mMousePoint)
        mStatusBarPanel.Text = " " + p.X.ToString() + "," + p.Y.ToString() + " "

        If (mDragging And (mDragMode = DRAGMODEENUM.TRACK Or mDragMode = DRAGMODEENUM.ROADS)) Then
            ' Screen-space bounding box of the current drag line. The +1 keeps a horizontal or
            ' vertical line, whose box has zero width or height, inside a rectangle of at least
            ' one pixel.
            r.X = System.Math.Min(mDragP1.X - mHScroll.Value, mDragP2.X - mHScroll.Value)
            r.Y = System.Math.Min(mDragP1.Y - mVScroll.Value, mDragP2.Y - mVScroll.Value)
            r.Width = System.Math.Abs(mDragP1.X - mDragP2.X) + 1
            r.Height = System.Math.Abs(mDragP1.Y - mDragP2.Y) + 1

            Invalidate(r)

            InvalidateFromPoint(mDragP2)
            ' The old line and end square are invalidated before the end point moves and the new
            ' ones afterwards, so both the erased and the new line are repainted.
            SetDragP2(e.X + mHScroll.Value, e.Y + mVScroll.Value)
            InvalidateFromPoint(mDragP2)

            r.X = System.Math.Min(mDragP1.X - mHScroll.Value, mDragP2.X - mHScroll.Value)
            r.Y = System.Math.Min(mDragP1.Y - mVScroll.Value, mDragP2.Y - mVScroll.Value)
            r.Width = System.Math.Abs(mDragP1.X - mDragP2.X) + 1
            r.Height = System.Math.Abs(mDragP1.Y - mDragP2.Y) + 1

            Invalidate(r)
        End If


        ' Building, cars and bulldozer act on every move while the button is held, so dragging
        ' paints or clears a whole trail of tiles.
        If (mDragging) Then
            Select DragMode
                Case DRAGMODEENUM.BUILDING
                    OnInsertBuilding()
                Case DRAGMODEENUM.CARS
                    OnInsertCars()
                Case DRAGMODEENUM.BULLDOZER
                    OnEditDelete(True)
            End Select
        End If

        If (mDragging And Me.DragMode = DRAGMODEENUM.WATER) Then
            mTileMap.AddWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
            InvalidateFromPoint(mMousePoint, 1.5)
        End If

        If (mDragging And Me.DragMode = DRAGMODEENUM.DEEP_WATER) Then
            mTileMap.AddDeepWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
            InvalidateFromPoint(mMousePoint, 1.5)
        End If

        If (mDragging And Me.DragMode = DRAGMODEENUM.TREES) Then
            mTileMap.AddTrees(CartesianToTileCoordinate(mMousePoint), mMousePoint)
            InvalidateFromPoint(mMousePoint, 1.5)
        End If

    End Sub

    ''' <summary>
    ''' Clearing the panel text hides the hover cursor at the next paint, and the whole control is
    ''' invalidated so it disappears wherever it was.
    ''' </summary>
    Private Sub TileMapView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        mStatusBarPanel.Text = ""
        Me.Invalidate()
    End Sub

    Private Sub mHScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mHScroll.ValueChanged
        Me.Refresh()
    End Sub

    Private Sub mVScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mVScroll.ValueChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Ends a context selection or a drag. A snapshot of the map is saved once per completed drag,
    ''' whatever tool made it.
    ''' </summary>
    Private Sub TileMapView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        mMousePoint = New Point(e.X + mHScroll.Value, e.Y + mVScroll.Value)
        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))
        mContextSelect = False

        If (mDragging) Then
            ' Only road and track drags defer their work until release. All other tools have
            ' already edited the map during MouseDown and MouseMove.
            If mDragMode = DRAGMODEENUM.TRACK Or mDragMode = DRAGMODEENUM.ROADS Then
                ConnectTheDots()
            End If
            mDragging = False
            mTileMap.SaveSnapshot()
        End If

        Me.Refresh()
    End Sub

#End Region

#Region " Menu Event/Actions "

    ''' <summary>
    ''' The following actions act on the tile under the last mouse point. Each saves a snapshot of
    ''' the map after the change and repaints around that tile.
    ''' </summary>
    Public Sub OnInsertLocomotive()
        mTileMap.AddLocomotive(CartesianToTileCoordinate(mMousePoint))
        mTileMap.SaveSnapshot()
        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))
    End Sub

    Public Sub OnInsertBoxcar()
        mTileMap.AddBoxcar(CartesianToTileCoordinate(mMousePoint))
        mTileMap.SaveSnapshot()
        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))
    End Sub

    Public Sub OnInsertWater()
        mTileMap.AddWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
        InvalidateFromPoint(mMousePoint, mTileWidth * 2)
        mTileMap.SaveSnapshot()
    End Sub

    Public Sub OnInsertDeepWater()
        mTileMap.AddDeepWater(CartesianToTileCoordinate(mMousePoint), mMousePoint)
        InvalidateFromPoint(mMousePoint, mTileWidth * 2)
        mTileMap.SaveSnapshot()
    End Sub

    Public Sub OnInsertTrees()
        mTileMap.AddTrees(CartesianToTileCoordinate(mMousePoint), mMousePoint)
        InvalidateFromPoint(mMousePoint, mTileWidth * 2)
        mTileMap.SaveSnapshot()
    End Sub

    Public Sub OnInsertSensor()
        mTileMap.AddSensor(CartesianToTileCoordinate(mMousePoint))
        mTileMap.SaveSnapshot()
        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))
    End Sub

    Private Sub OnInsertAccessory()
        mTileMap.AddAccessory(CartesianToTileCoordinate(mMousePoint))
        mTileMap.SaveSnapshot()
        InvalidateFromTileCoordinate(CartesianToTileCoordinate(mMousePoint))
    End Sub

    ''' <summary>
    ''' Places the palette's current building on an empty tile, or keeps the building already there,
    ''' and clears the tile's trees either way. It does nothing where CanAddBuilding is False.
    ''' </summary>
    Private Sub OnInsertBuilding()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)

        If (Not (current Is Nothing)) Then
            If (current.CanAddBuilding()) Then
                Dim b As Building = current.mBuilding

                ' An existing building is not replaced, so dragging across buildings does not
                ' change their index or colour.
                If (current.mBuilding Is Nothing) Then
                    b = New Building
                    b.X = h.X
                    b.Y = h.Y
                    b.Index = MainForm.mBuildingPalette.GetBuildingIndex()
                End If

                current.mBuilding = b
                current.RemoveTrees()

                ' Repaints a two-step radius because the trees removed from this tile extend
                ' beyond it.
                InvalidateFromTileCoordinate(h, 2.0#)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds cars only to road tiles that have none, so holding the mouse still while dragging does
    ''' not keep re-rolling them.
    ''' </summary>
    Private Sub OnInsertCars()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)

        If (Not (current Is Nothing)) Then
            If (current.mRoads > 0 And current.mCars = 0) Then
                ' Rnd returns a value from 0 up to but not including 1, so the mask ranges from 1
                ' to 15 and at least one colour bit is always set.
                current.mCars = Int(15 * Rnd()) + 1
                InvalidateFromTileCoordinate(h, 2.0#)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty left-anchored label on a tile that has none and opens its properties
    ''' dialog. Cancelling the dialog removes the label again, while OK keeps it and saves a
    ''' snapshot.
    ''' </summary>
    Private Sub OnInsertLabel()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)

        If (Not (current Is Nothing)) Then
            Dim newlabel As Label
            newlabel = current.Label

            If (newlabel Is Nothing) Then
                newlabel = New Label
                newlabel.X = h.X
                newlabel.Y = h.Y
                newlabel.Text = ""
                newlabel.Anchor = "Left"

                current.Label = newlabel

                ' The label goes into the global list before the dialog opens, so DrawMap shows
                ' it, with its box, while it is being edited.
                [Global].Layout.LabelList.Add(newlabel)

                mEditingLabel = True
                Me.Invalidate()

                Dim form As New LabelProperties(newlabel)
                If (form.ShowDialog() = DialogResult.OK) Then
                    mTileMap.SaveSnapshot()
                Else
                    [Global].Layout.LabelList.Remove(newlabel)
                    current.Label = Nothing
                End If

                mEditingLabel = False
                Me.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hands the tile under the mouse to the map's own properties handling, then saves a snapshot
    ''' and repaints everything, since the change may affect any part of the view.
    ''' </summary>
    Public Sub OnProperties()
        mTileMap.OnProperties(CartesianToTileCoordinate(mMousePoint))
        mTileMap.SaveSnapshot()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Toggles the turnout under the mouse. It does nothing on a tile without track, on track that
    ''' is not a turnout, or on a turnout without a device.
    ''' </summary>
    Public Sub OnToggleTurnout()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim track As Track

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return

        track = current.Track
        If (track Is Nothing) Then Return

        If (track.IsTurnout()) Then
            Dim turnout As Turnout = track
            If Not (turnout.Device Is Nothing) Then
                turnout.Device.OnToggle()
                InvalidateFromTileCoordinate(h)
            End If
        End If
    End Sub

    Public Sub OnToggleAccessory()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim accessory As AccessoryDevice

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return

        accessory = current.Accessory
        If (accessory Is Nothing) Then Return

        accessory.OnToggle()
        InvalidateFromTileCoordinate(h)
    End Sub

    ''' <summary>
    ''' Uncouples the coupler nearest the mouse point on this tile's track, if there is one.
    ''' </summary>
    Public Sub OnUncoupleCars()
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim track As Track
        Dim coupler As Coupler

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return

        track = current.Track
        If (track Is Nothing) Then Return

        coupler = track.NearestCoupler(mMousePoint.X, mMousePoint.Y)
        If Not (coupler Is Nothing) Then coupler.Uncouple()

        InvalidateFromTileCoordinate(h)
    End Sub

    ''' <summary>
    ''' Removes one item from the tile under the mouse per call, in a fixed order: label, accessory,
    ''' cars, roads, building, then on track the nearest rolling stock, the sensor, and finally the
    ''' track itself. Each branch returns after its first removal, so repeated bulldozer moves peel
    ''' the layers off one at a time.
    ''' </summary>
    Public Sub OnEditDelete(ByVal bulldozer As Boolean)
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)

        If Not (current Is Nothing) Then
            Dim label As Label
            Dim accessory As AccessoryDevice
            Dim building As Building
            Dim track As Track
            Dim stock As RollingStock

            label = current.Label
            If (Not (label Is Nothing)) Then
                [Global].Layout.LabelList.Remove(label)
                current.Label = Nothing
                Me.Invalidate()
                Return
            End If

            accessory = current.Accessory
            If (Not (accessory Is Nothing)) Then
                [Global].Layout.DeviceList.AccessoryDeviceList.Remove(accessory)
                current.Accessory = Nothing
                InvalidateFromTileCoordinate(h)
                Return
            End If

            ' Cars are cleared before their road, so that deleting a road with cars takes two
            ' calls.
            If (current.mRoads > 0 And current.mCars > 0) Then
                current.mCars = 0
                InvalidateFromTileCoordinate(h)
                Return
            End If

            If (current.mRoads > 0) Then
                current.RemoveRoads()
                InvalidateFromPoint(mMousePoint, 2)
                Return
            End If

            building = current.mBuilding
            If (Not (building Is Nothing)) Then
                current.mBuilding = Nothing
                InvalidateFromTileCoordinate(h)
                Return
            End If

            track = current.Track
            If Not (track Is Nothing) Then
                If (track.IsOccupied()) Then
                    stock = track.NearestStock(mMousePoint.X, mMousePoint.Y)
                    If Not (stock Is Nothing) Then
                        stock.Delete()
                        [Global].Layout.Dirty = True
                    End If
                    InvalidateFromTileCoordinate(h)
                    Return
                End If

                If (track.HasSensor()) Then
                    track.RemoveSensor()
                    InvalidateFromTileCoordinate(h)
                    [Global].Layout.Dirty = True
                    Return
                End If

                If (track.CanDelete()) Then
                    mTileMap.RemoveTrack(h)
                    InvalidateFromTileCoordinate(h)

                    ' The tiles next to removed track are repainted too, because track sprites
                    ' overhang into them.
                    For i As Integer = 0 To mTileMap.GetMaxDirection()
                        InvalidateFromTileCoordinate(mTileMap.GetNextTileCoordinate(h, i))
                    Next

                    [Global].Layout.Dirty = True
                    Return
                End If

                ' Track that is neither occupied, nor carrying a sensor, nor deletable blocks the
                ' rest. The scenery underneath it is left untouched, and no dirty flag is set.
                Return
            End If
        End If

        ' This point is reached when the tile had none of the items above, or when GetTile
        ' returned Nothing. Only the bulldozer then goes on to clear water, deep water and trees
        ' around the mouse point.
        If (bulldozer) Then
            mTileMap.RemoveWater(h, mMousePoint)
            mTileMap.RemoveDeepWater(h, mMousePoint)
            mTileMap.RemoveTrees(h, mMousePoint)
        End If

        InvalidateFromPoint(mMousePoint, 2)
        [Global].Layout.Dirty = True
    End Sub

#End Region

#Region " Other Events "

    ''' <summary>
    ''' The menu delete passes False, so it never removes scenery, and a snapshot is saved after
    ''' every use.
    ''' </summary>
    Private Sub MenuItemEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEditDelete.Click
        OnEditDelete(False)
        mTileMap.SaveSnapshot()
    End Sub

    Private Sub MenuItemInsertTrees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnInsertTrees()
    End Sub

    Private Sub MenuItemInsertLocomotive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemInsertLocomotive.Click
        OnInsertLocomotive()
    End Sub

    Private Sub MenuItemInsertBoxcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemInsertBoxcar.Click
        OnInsertBoxcar()
    End Sub

    Private mLastTime As DateTime
    ''' <summary>
    ''' Stopping the timer while the step runs means the next interval starts when this step ends,
    ''' so a slow update or paint does not leave another tick waiting.
    ''' </summary>
    Private Sub mSimulationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mSimulationTimer.Tick
        mSimulationTimer.Stop()
        ' The full date and time, so a step across midnight stays positive.
        Dim current As DateTime = DateTime.Now
        Dim span As TimeSpan = current.Subtract(mLastTime)
        mLastTime = current
        ' / is floating-point division, so a 16 ms step passes 0.016, a late tick all the time it waited.
        mTileMap.Update(span.TotalMilliseconds / 1000)
        ' Paints any regions invalidated during the map update before the timer restarts, so
        ' movement appears on every tick.
        Me.Update()
        mSimulationTimer.Start()
    End Sub

    ''' <summary>
    ''' With power, a double-click toggles an accessory, uncouples cars on occupied track, or
    ''' toggles a turnout, tried in that order. Without power, it opens the properties of the tile.
    ''' </summary>
    Private Sub TileMapView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)

        If (current Is Nothing) Then Return

        If ([Global].Layout.HasPower) Then
            If (Not (current.Accessory Is Nothing)) Then
                OnToggleAccessory()
            ElseIf (Not (current.Track Is Nothing)) Then
                If (current.Track.IsOccupied()) Then
                    OnUncoupleCars()
                ElseIf (current.Track.IsTurnout()) Then
                    OnToggleTurnout()
                End If
            End If
        Else
            OnProperties()
        End If
    End Sub

#End Region

#Region " Context Menu "

    ''' <summary>
    ''' The checks below decide which context-menu entries are enabled for the tile under the mouse.
    ''' Each returns False when the mouse is outside the map.
    ''' </summary>
    Public Function InsertLabelEnabled() As Boolean
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim label As Label

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return False

        label = current.Label
        If (Not (label Is Nothing)) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Rolling stock can only go on track that is empty and is not a bumper.
    ''' </summary>
    Public Function InsertRollingStockEnabled() As Boolean
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim track As Track

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return False

        track = current.Track
        If (track Is Nothing) Then Return False
        If (track.IsOccupied()) Then Return False
        If (track.IsBumper()) Then Return False

        Return True
    End Function

    Public Function InsertSensorEnabled() As Boolean
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim track As Track

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return False

        track = current.Track
        If (track Is Nothing) Then Return False

        Return track.CanAddSensor()
    End Function

    Public Function InsertAccessoryEnabled() As Boolean
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return False

        Return current.IsEmpty()
    End Function

    ''' <summary>
    ''' Follows the order of OnEditDelete. Cars need no separate check, because they only exist on
    ''' road tiles, which already return True.
    ''' </summary>
    Public Function EditDeleteEnabled() As Boolean
        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile
        Dim track As Track

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return False

        If (current.mRoads > 0) Then Return True
        If Not (current.Accessory Is Nothing) Then Return True
        If Not (current.Label Is Nothing) Then Return True
        If Not (current.mBuilding Is Nothing) Then Return True

        track = current.Track
        If (track Is Nothing) Then Return False
        If (track.IsOccupied()) Then Return True
        If (track.HasSensor()) Then Return True
        If (track.CanDelete()) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Insert is offered only without power, and only if at least one of the individual insert
    ''' actions applies.
    ''' </summary>
    Public Function EditInsertEnabled() As Boolean
        If ([Global].Layout.HasPower) Then Return False

        If (InsertRollingStockEnabled()) Then Return True
        If (InsertSensorEnabled()) Then Return True
        If (InsertAccessoryEnabled()) Then Return True
        If (InsertLabelEnabled()) Then Return True

        Return False
    End Function

    Public Function EditToolsEnabled() As Boolean
        If ([Global].Layout.HasPower) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Enables each insert or delete entry from the checks above. Properties is enabled and made
    ''' the default entry when the layout has no power and the tile holds any item it can edit: a
    ''' label, a turnout, a sensor, rolling stock, a building, an accessory or a road.
    ''' </summary>
    Private Sub ContextMenuDesign_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuDesign.Popup
        MenuItemInsertLocomotive.Enabled = InsertRollingStockEnabled()
        MenuItemInsertBoxcar.Enabled = InsertRollingStockEnabled()
        MenuItemInsertSensor.Enabled = InsertSensorEnabled()
        MenuItemInsertAccessory.Enabled = InsertAccessoryEnabled()
        MenuItemInsertLabel.Enabled = InsertLabelEnabled()
        MenuItemEditDelete.Enabled = EditDeleteEnabled()

        MenuItemProperties.DefaultItem = False
        MenuItemProperties.Enabled = False

        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return

        If ([Global].Layout.HasPower = False) Then
            If Not (current.Label Is Nothing) Then
                MenuItemProperties.DefaultItem = True
                MenuItemProperties.Enabled = True
            End If

            If Not (current.Track Is Nothing) Then
                If (current.Track.IsTurnout()) Then
                    MenuItemProperties.DefaultItem = True
                    MenuItemProperties.Enabled = True
                End If

                If (current.Track.HasSensor()) Then
                    MenuItemProperties.DefaultItem = True
                    MenuItemProperties.Enabled = True
                End If

                If Not (current.Track.Stock Is Nothing) Then
                    MenuItemProperties.DefaultItem = True
                    MenuItemProperties.Enabled = True
                End If
            End If

            If Not (current.mBuilding Is Nothing) Then

                MenuItemProperties.DefaultItem = True
                MenuItemProperties.Enabled = True
            End If

            If Not (current.Accessory Is Nothing) Then
                MenuItemProperties.DefaultItem = True
                MenuItemProperties.Enabled = True
            End If

            If (current.mRoads > 0) Then
                MenuItemProperties.DefaultItem = True
                MenuItemProperties.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' With power, exactly one run action is offered, in the same order of precedence as the
    ''' double-click: accessory, then uncoupling on occupied track, then turnout.
    ''' </summary>
    Private Sub ContextMenuRun_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuRun.Popup
        MenuItemToggleTurnout.Enabled = False
        MenuItemToggleAccessory.Enabled = False
        MenuItemUncoupleCars.Enabled = False
        MenuItemToggleTurnout.DefaultItem = False
        MenuItemToggleAccessory.DefaultItem = False
        MenuItemUncoupleCars.DefaultItem = False

        Dim h As Point = CartesianToTileCoordinate(mMousePoint)
        Dim current As Tile

        current = mTileMap.GetTile(h.X, h.Y)
        If (current Is Nothing) Then Return

        If ([Global].Layout.HasPower) Then
            Dim track As Track = current.Track

            If Not (current.Accessory Is Nothing) Then
                MenuItemToggleAccessory.Enabled = True
                MenuItemToggleAccessory.DefaultItem = True
            ElseIf Not (track Is Nothing) Then
                ' Uncoupling is offered only while the data link is not connected, and only when
                ' the nearest coupler is joined to another one.
                If (track.IsOccupied() And [Global].DataLink.IsConnected = False) Then
                    Dim coupler As Coupler = track.NearestCoupler(mMousePoint.X, mMousePoint.Y)
                    If Not (coupler Is Nothing) Then
                        If Not (coupler.RemoteCoupler Is Nothing) Then
                            MenuItemUncoupleCars.Enabled = True
                            MenuItemUncoupleCars.DefaultItem = True
                        End If
                    End If
                ElseIf (track.IsTurnout()) Then
                    MenuItemToggleTurnout.Enabled = True
                    MenuItemToggleTurnout.DefaultItem = True
                End If
            End If
        End If
    End Sub

#End Region

#Region " Other Menu Events/Actions "

    Private Sub MenuItemInsertSensor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemInsertSensor.Click
        OnInsertSensor()
    End Sub

    Private Sub MenuItemProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemProperties.Click
        OnProperties()
    End Sub

    Private Sub MenuItemInsertWater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnInsertWater()
    End Sub

    Private Sub MenuItemInsertLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemInsertLabel.Click
        OnInsertLabel()
    End Sub

    Private Sub MenuItemInsertAccessory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemInsertAccessory.Click
        OnInsertAccessory()
    End Sub

    Private Sub MenuItemToggleTurnout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemToggleTurnout.Click
        OnToggleTurnout()
    End Sub

    Private Sub MenuItemToggleAccessory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemToggleAccessory.Click
        OnToggleAccessory()
    End Sub

    Private Sub MenuItemUncoupleCars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemUncoupleCars.Click
        OnUncoupleCars()
    End Sub

#End Region

End Class

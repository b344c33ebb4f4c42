' Abstract base for a piece of track on one map tile. Subclasses supply the per-path geometry: the
' heading, the screen point, and the neighbour direction of each end. This class builds on that to
' walk to neighbouring tracks, test occupancy by rolling stock, find nearby stock and couplers,
' and manage an optional sensor. Neighbour lookups go through the shared Tile.mTileMap and hand
' the neighbour's path back through a ByRef argument, so callers reset that argument before each
' lookup. Index, X and Y are XML attributes, while sensor and stock links are kept out of XML.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public MustInherit Class Track
    Inherits MapItem
    'implements tile map item but we do not wish to db serialize the following
    'so we add xmlignore attributes to all properties/attributes that would otherwise
    'be included in this persistance mechanism.
   
    'xml serialization requires parameterless constructor
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Heading 0..7 of the track; subclasses index their eight-entry tables with it, so a value of
    ''' 8 or more falls outside them.
    ''' </summary>
    <XmlAttribute()> _
    Public Overridable Property Index() As Byte
        Get
            Return mIndex
        End Get
        Set(ByVal value As Byte)
            mIndex = value
        End Set
    End Property
    Private mIndex As Byte


    ''' <summary>
    ''' GetAngle and GetCartesian map a position 0..1 along a path to a heading in degrees and a
    ''' screen point; PreviousDirection and NextDirection give the map direction 0..7 of the
    ''' neighbour beyond position 0 and position 1.
    ''' </summary>
    Public MustOverride Function GetAngle(ByVal position As Double, ByVal path As Byte) As Double
    Public MustOverride Function GetCartesian(ByVal position As Double, ByVal path As Byte) As Point
    Public MustOverride Function PreviousDirection(ByVal path As Byte) As Byte
    Public MustOverride Function NextDirection(ByVal path As Byte) As Byte


    Protected ReadOnly Property YScale() As Double
        Get
            'define an oblong
            Return TileMapView.mTileDY * 0.75 / (Math.Sin(Math.PI / 3) * TileMapView.mTileDX)
        End Get
    End Property

    ''' <summary>
    ''' Optional sensor on this track, set through AddSensor and RemoveSensor, which also keep the
    ''' global sensor list and the sensor's back link in step.
    ''' </summary>
    Private mSensor As SensorDevice = Nothing
    <XmlIgnore()> _
    Public Property Sensor() As SensorDevice
        Get
            Return mSensor
        End Get
        Set(ByVal value As SensorDevice)
            mSensor = value
        End Set
    End Property

    ''' <summary>
    ''' Rolling stock linked to this track, or Nothing; the occupancy and nearest-item searches read
    ''' it here and on neighbouring tracks.
    ''' </summary>
    Private mStock As RollingStock
    <XmlIgnore()> _
    Public Property Stock() As RollingStock
        Get
            Return mStock
        End Get
        Set(ByVal value As RollingStock)
            mStock = value
        End Set
    End Property

    ''' <summary>
    ''' Path of this track that a neighbour lying in direction d connects to; single-path tracks
    ''' answer 0 for any d, and clusters override this.
    ''' </summary>
    Public Overridable Function ConnectedPath(ByVal d As Byte) As Byte
        Return 0
    End Function

    Public Sub Invalidate()
        Tile.mTileMapView.InvalidateFromTileCoordinate(New Point(X, Y))
    End Sub


    ''' <summary>
    ''' Returns the track beyond the position-0 end of the given path. On success, path is replaced
    ''' with the neighbour's path, taken from its ConnectedPath for the direction back here, d+4 mod
    ''' 8; e.g. an end facing direction 0 asks the neighbour about direction 4. When the map has no
    ''' tile or no track there, Nothing is returned and path keeps its value.
    ''' </summary>
    Public Function PreviousTrack(ByRef path As Byte) As Track
        Dim d As Byte
        d = PreviousDirection(path)
        ' 255 marks an end with no direction, and path is then reset to 0.
        If d = 255 Then
            path = 0
            Return Nothing
        End If

        Dim tn As Track
        Dim n As Tile
        Dim c As Point
        c = Tile.mTileMap.GetNextTileCoordinate(New Point(X, Y), d)
        n = Tile.mTileMap.GetTile(c.X, c.Y)
        ' An end that faces the map edge or a tile without track leads nowhere.
        If n Is Nothing OrElse n.Track Is Nothing Then Return Nothing
        tn = n.Track
        path = tn.ConnectedPath((d + 4) Mod 8)

        Return tn
    End Function


    ''' <summary>
    ''' Same walk as PreviousTrack over the position-1 end, except that a bumper never has a next
    ''' track and leaves path untouched.
    ''' </summary>
    Public Function NextTrack(ByRef path As Byte) As Track
        Dim d As Byte

        If IsBumper() Then
            Return Nothing
        End If

        d = NextDirection(path)
        If d = 255 Then
            path = 0
            Return Nothing
        End If

        Dim tn As Track
        Dim n As Tile
        Dim c As Point
        c = Tile.mTileMap.GetNextTileCoordinate(New Point(X, Y), d)
        n = Tile.mTileMap.GetTile(c.X, c.Y)
        ' An end that faces the map edge or a tile without track leads nowhere.
        If n Is Nothing OrElse n.Track Is Nothing Then Return Nothing
        tn = n.Track
        path = tn.ConnectedPath((d + 4) Mod 8)

        Return tn
    End Function

    ''' <summary>
    ''' True when stock sits on this path of this track, or when stock on the track just past either
    ''' end is on the connecting path and closer than 1.0 to this track's midpoint; otherwise it
    ''' falls through to the Boolean default, False.
    ''' </summary>
    Public Function PathIsOccupied(ByVal path As Byte) As Boolean

        If Not (Stock Is Nothing) Then
            If Stock.IsOnPath(path) Then Return True
        End If

        ' Reference point for the neighbour checks: the middle of this path, in the track's own
        ' polarity.
        Dim t As New Tracker
        t.Position = 0.5
        t.Path = path
        t.Polarity = 1.0
        t.Track = Me
        'look for rolling stock just beyond the end of this track.
        'used to prevent derailments at excessive speed.
        Dim p As Byte
        Dim tn As Track
        ' p is reset before each lookup because NextTrack and PreviousTrack overwrite it with the
        ' neighbour's path, which IsOnPath then needs.
        p = path
        tn = NextTrack(p)
        If Not (tn Is Nothing) Then
            If Not (tn.Stock Is Nothing) Then
                If tn.Stock.IsOnPath(p) Then
                    If tn.Stock.DistanceToTracker(t) < 1.0 Then
                        Return True
                    End If
                End If
            End If
        End If

        Dim tp As Track
        p = path
        tp = PreviousTrack(p)
        If Not (tp Is Nothing) Then
            If Not (tp.Stock Is Nothing) Then
                If tp.Stock.IsOnPath(p) Then
                    If tp.Stock.DistanceToTracker(t) < 1.0 Then
                        Return True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Occupied if path 0 or path 1 is occupied; when neither is, the function returns the default
    ''' False.
    ''' </summary>
    Public Function IsOccupied() As Boolean
        If PathIsOccupied(0) Then Return True
        If PathIsOccupied(1) Then Return True
    End Function

    ''' <summary>
    ''' Deletion is allowed only when neither this track nor any neighbour reached over paths 0 and
    ''' 1 at either end is occupied or carries a sensor; p is reset before each of the four lookups
    ''' because the call overwrites it.
    ''' </summary>
    Public Overridable Function CanDelete() As Boolean
        Dim p As Byte
        Dim t As Track
        If IsOccupied() Then Return False
        p = 0 : t = PreviousTrack(p)
        If Not (t Is Nothing) Then
            If t.IsOccupied() Then Return False
            If t.HasSensor Then Return False
        End If
        p = 0 : t = NextTrack(p)
        If Not (t Is Nothing) Then
            If t.IsOccupied() Then Return False
            If t.HasSensor Then Return False
        End If

        p = 1 : t = PreviousTrack(p)
        If Not (t Is Nothing) Then
            If t.IsOccupied() Then Return False
            If t.HasSensor Then Return False
        End If
        p = 1 : t = NextTrack(p)
        If Not (t Is Nothing) Then
            If t.IsOccupied() Then Return False
            If t.HasSensor Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares the stock on this track with the stock on up to four neighbours over paths 0 and 1,
    ''' keeping the closest one. Squared distances keep the same order without a square root.
    ''' Returns Nothing if there is no stock. A neighbour reached twice cannot change the result,
    ''' because only a strictly smaller distance replaces the best.
    ''' </summary>
    Public Function NearestStock(ByVal x As Integer, ByVal y As Integer) As RollingStock
        'given an arbitrary set of coordinates  find the nearest item of rolling stock.
        Dim s As RollingStock
        Dim p As Point
        Dim dx As Integer
        Dim dy As Integer
        Dim r As Double
        Dim min_r As Double
        NearestStock = Nothing
        min_r = Double.MaxValue
        Dim t As Track
        Dim path As Byte

        'check each item
        s = Stock
        If Not (s Is Nothing) Then
            p = s.GetCartesian
            dx = p.X - x
            dy = p.Y - y
            ' e.g. stock at (10,4) and a query at (7,0) gives 9+16=25.
            r = dx * dx + dy * dy
            If r < min_r Then
                NearestStock = s
                min_r = r
            End If
        End If

        path = 0
        t = PreviousTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (s Is Nothing) Then
                p = s.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestStock = s
                    min_r = r
                End If
            End If
        End If

        path = 0
        t = NextTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                p = s.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestStock = s
                    min_r = r
                End If
            End If
        End If


        path = 1
        t = PreviousTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                p = s.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestStock = s
                    min_r = r
                End If
            End If
        End If

        path = 1
        t = NextTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                p = s.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestStock = s
                    min_r = r
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same search as NearestStock, but each stock is measured at two points from
    ''' CreateAdjustedTracker, at +0.5 and -0.5, which stand for its front and rear coupler; the
    ''' coupler at the closest point wins.
    ''' </summary>
    Public Function NearestCoupler(ByVal x As Integer, ByVal y As Integer) As Coupler
        'given an arbitrary set of coordinates find the nearest item of rolling stock, but be sure rolling stock has couplers in near vacinity
        Dim s As RollingStock
        Dim p As Point
        Dim dx As Integer
        Dim dy As Integer
        Dim r As Double
        Dim min_r As Double
        NearestCoupler = Nothing
        min_r = Double.MaxValue
        Dim tp As Tracker
        Dim t As Track
        Dim path As Byte


        'Check each item
        s = Stock
        If Not (s Is Nothing) Then
            tp = s.CreateAdjustedTracker(0.5)
            p = tp.GetCartesian
            dx = p.X - x
            dy = p.Y - y
            r = dx * dx + dy * dy
            If r < min_r Then
                NearestCoupler = s.FrontCoupler
                min_r = r
            End If
            tp = s.CreateAdjustedTracker(-0.5)
            p = tp.GetCartesian
            dx = p.X - x
            dy = p.Y - y
            r = dx * dx + dy * dy
            If r < min_r Then
                NearestCoupler = s.RearCoupler
                min_r = r
            End If
        End If

        path = 0
        t = PreviousTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (s Is Nothing) Then
                tp = s.CreateAdjustedTracker(0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.FrontCoupler
                    min_r = r
                End If
                tp = s.CreateAdjustedTracker(-0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.RearCoupler
                    min_r = r
                End If
            End If
        End If

        path = 0
        t = NextTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                tp = s.CreateAdjustedTracker(0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.FrontCoupler
                    min_r = r
                End If
                tp = s.CreateAdjustedTracker(-0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.RearCoupler
                    min_r = r
                End If
            End If
        End If


        path = 1
        t = PreviousTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                tp = s.CreateAdjustedTracker(0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.FrontCoupler
                    min_r = r
                End If
                tp = s.CreateAdjustedTracker(-0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.RearCoupler
                    min_r = r
                End If
            End If
        End If

        path = 1
        t = NextTrack(path)
        If Not (t Is Nothing) Then
            s = t.Stock
            If Not (t.Stock Is Nothing) Then
                tp = s.CreateAdjustedTracker(0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.FrontCoupler
                    min_r = r
                End If
                tp = s.CreateAdjustedTracker(-0.5)
                p = tp.GetCartesian
                dx = p.X - x
                dy = p.Y - y
                r = dx * dx + dy * dy
                If r < min_r Then
                    NearestCoupler = s.RearCoupler
                    min_r = r
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Plain tracks never block a path; bumpers, crossings and turnouts override this.
    ''' </summary>
    Public Overridable Function IsBlocked(ByVal path As Byte) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Only a track with a sensor draws anything: a marker at the middle of path 0, red while the
    ''' sensor is active and green otherwise.
    ''' </summary>
    Public Overridable Sub DrawState(ByVal g As Graphics)
        If HasSensor Then
            Dim p As Point
            p = GetCartesian(0.5, 0)
            If Sensor.Active Then
                TileMapView.DrawIndicator(g, p.X, p.Y, Color.Red)
            Else
                TileMapView.DrawIndicator(g, p.X, p.Y, Color.Green)
            End If
        End If
    End Sub

    Public Function HasSensor() As Boolean
        Return Sensor IsNot Nothing
    End Function

    ''' <summary>
    ''' Only a track without a sensor that reports straight or curved qualifies; clusters inherit
    ''' False from both tests.
    ''' </summary>
    Public Function CanAddSensor() As Boolean
        If HasSensor Then
            Return False
        Else
            Return (IsStraight() Or IsCurved())
        End If
    End Function

    ''' <summary>
    ''' The address is taken from the global list before the sensor joins it, so the new sensor gets
    ''' an address not already in use; the back link to this track is set first.
    ''' </summary>
    Public Sub AddSensor()
        If CanAddSensor() Then
            Sensor = New SensorDevice
            Sensor.Track = Me
            Sensor.Address = [Global].Layout.DeviceList.SensorDeviceList.FindUnusedAddress()
            [Global].Layout.DeviceList.SensorDeviceList.Add(Sensor)
        End If
    End Sub

    ''' <summary>
    ''' Removes the sensor from the global list and clears the link in both directions; nothing
    ''' happens when there is no sensor.
    ''' </summary>
    Public Sub RemoveSensor()
        If HasSensor Then
            [Global].Layout.DeviceList.SensorDeviceList.Remove(Sensor)
            Sensor.Track = Nothing
            Sensor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stock takes precedence: the sensor dialog opens only when the track holds no stock, and
    ''' nothing opens when it has neither.
    ''' </summary>
    Public Overridable Sub OnProperties()
        If Not (Stock Is Nothing) Then
            Stock.OnProperties()
        ElseIf HasSensor Then
            Sensor.OnProperties()
        End If
    End Sub

    ''' <summary>
    ''' Type tests that subclasses override; they decide sensor eligibility and stop NextTrack at
    ''' bumpers.
    ''' </summary>
    Public Overridable Function IsCurved() As Boolean
        Return False
    End Function

    Public Overridable Function IsTurnout() As Boolean
        Return False
    End Function

    Public Overridable Function IsStraight() As Boolean
        Return False
    End Function

    Public Overridable Function IsCrossing() As Boolean
        Return False
    End Function


    Public Overridable Function IsBumper() As Boolean
        Return False
    End Function


End Class

Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Soap

''' <summary>
''' Base for every car on the layout. Position lives in the Tracker, while X, Y and the home path,
''' position and polarity are what gets saved and used to put the car back on its track when loaded.
''' Each car owns exactly two couplers.
''' </summary>
Public Class RollingStock
    'Encapsulates the functionality you want to base all rolling stock on.

    'Remember the three/four critical pieces of data for position of rolling stock (relating to stock, which is
    'sufficiently complicated to bookmark placement info.
    'Track
    'Path
    'Location on Path
    'Polarity

    '----------------------------------------------------------------
    'Position-related members.
    Private mTracker As New Tracker
    '----------------------------------------------------------------

    '----------------------------------------------------------------
    'Save/Load members.
    Private mX As Integer
    Private mY As Integer
    Private mFillColor As Color = Color.Black
    'Location on Track.
    Private mHomePath As Integer = 0
    ''' <summary>
    ''' Defaults 0.5 and 1 are left out of the saved XML by the string properties below, so they
    ''' must stay in step with those checks.
    ''' </summary>
    Private mHomePosition As Single = 0.5
    Private mHomePolarity As Integer = 1
    '----------------------------------------------------------------

    '----------------------------------------------------------------
    'Couplers.
    Private mFrontCoupler As Coupler
    Private mRearCoupler As Coupler
    '----------------------------------------------------------------

    Private mSelected As Boolean = False

    protected shared mHugCurves As Boolean = False
    <XmlIgnore()> Public Shared mDebugMode As Boolean = False


    'Utility setup to move a RollingStock to the default location,
    Public Sub Home()
        ' Requires the car to be on a track. HomePolarity is set last because its setter re-places
        ' the car using the home path and position, which must already be current.
        X = mTracker.Track.X
        Y = mTracker.Track.Y
        HomePath = mTracker.Path
        HomePosition = mTracker.Position
        HomePolarity = mTracker.Polarity
    End Sub

    '-----------------------------------------------------------------------
    '-----------------------------------------------------------------------
    'Save/Load-related code.

    <XmlAttribute()> Public Overridable Property X() As Integer
        Get
            Return mX
        End Get
        Set(ByVal newX As Integer)
            mX = newX
        End Set
    End Property

    <XmlAttribute()> Public Overridable Property Y() As Integer
        Get
            Return mY
        End Get
        Set(ByVal newY As Integer)
            mY = newY
        End Set
    End Property

    <XmlIgnore()> Public Property FillColor() As Color
        Get
            Return mFillColor
        End Get
        Set(ByVal NewFillColor As Color)
            mFillColor = NewFillColor
        End Set
    End Property

    ''' <summary>
    ''' Color.Name returns a known name, or for other colours eight hex digits of ARGB.
    ''' Color.FromName gives alpha 0 for an unknown name, so an eight-character string with alpha 0
    ''' is parsed as hex. For example "80FF0000" gives A=128, R=255, G=0, B=0.
    ''' </summary>
    <XmlAttribute("Color")> Public Property FillColorAsString() As String
        Get
            Return mFillColor.Name
        End Get
        Set(ByVal newName As String)
            'Some named colors in the net framework, when converted to a named color
            'yield a mostly transparent color, and the color is no longer recognized
            'as a named color. Detect those cases and convert them into a solid color
            'based on the argb code.

            mFillColor = Color.FromName(newName)

            'Handle the case of an invalid or unknown color name, and the case where
            'the color name is converted into a nearly transparent color configuration.
            If mFillColor.A = 0 And newName.Length = 8 Then
                Dim aVal As Integer
                Dim rVal As Integer
                Dim gVal As Integer
                Dim bVal As Integer
                aVal = Val("&H" & newName.Substring(0, 2))
                rVal = Val("&H" & newName.Substring(2, 2))
                gVal = Val("&H" & newName.Substring(4, 2))
                bVal = Val("&H" & newName.Substring(6, 2))

                mFillColor = Color.FromArgb(aVal, rVal, gVal, bVal)
            End If
        End Set
    End Property

    '------ home path, position, configuration. ------
    <XmlIgnore()> Public Property HomePath() As Integer
        Get
            Return mHomePath
        End Get
        Set(ByVal DesiredHomePath As Integer)
            ' Only paths 0 and 1 exist; any nonzero value becomes 1.
            If DesiredHomePath <> 0 Then
                mHomePath = 1
            Else
                mHomePath = 0
            End If
        End Set
    End Property

    <XmlAttribute("Path")> Public Property XmlPathString() As String
        Get
            If HomePath = 0 Then
                Return Nothing
            Else
                Return HomePath.ToString
            End If
        End Get
        Set(ByVal NewPath As String)
            HomePath = NewPath
        End Set
    End Property

    <XmlIgnore()> Public Property HomePosition() As Single
        Get
            Return mHomePosition
        End Get
        Set(ByVal Position As Single)
            mHomePosition = Position
        End Set
    End Property

    <XmlAttribute("Position")> Public Property XmlPositionString() As String
        Get
            If HomePosition = 0.5 Then
                Return Nothing
            Else
                Return HomePosition.ToString
            End If
        End Get
        Set(ByVal Position As String)
            HomePosition = Position
        End Set
    End Property

    <XmlIgnore()> Public Property HomePolarity() As Integer
        Get
            Return mHomePolarity
        End Get
        Set(ByVal DesiredHomePolarity As Integer)
            Dim Old As Integer = mHomePolarity
            ' Zero or positive becomes 1, negative becomes -1.
            If DesiredHomePolarity < 0 Then
                mHomePolarity = -1
            Else
                mHomePolarity = 1
            End If
            ' A change while attached re-places the car, which drops its couplings and
            ' auto-couples again at the new facing.
            If mHomePolarity <> Old Then
                If IsAttachedToTrack Then
                    Dim SaveTrack As Track = mTracker.Track
                    DetachFromTrack()
                    PlaceOnTrack(SaveTrack)
                End If
            End If
        End Set
    End Property

    <XmlAttribute("Polarity")> Public Property XmlPolarityString() As String
        Get
            If HomePolarity = 1 Then
                Return Nothing
            Else
                Return HomePolarity.ToString
            End If
        End Get
        Set(ByVal NewPolarity As String)
            HomePolarity = NewPolarity
        End Set
    End Property

    Public Function CoordinateString() As String
        'Return the coordinates as a string.
        Return "(" & X.ToString & "," & Y.ToString & ")"
    End Function

    <XmlIgnore()> Public Property FrontCoupler() As Coupler
        Get
            Return (mFrontCoupler)
        End Get
        Set(ByVal Value As Coupler)
            mFrontCoupler = Value
        End Set
    End Property

    <XmlIgnore()> Public Property RearCoupler() As Coupler
        Get
            Return (mRearCoupler)
        End Get
        Set(ByVal Value As Coupler)
            mRearCoupler = Value
        End Set
    End Property

    ''' <summary>
    ''' Never below 3; zoom 4 gives 8, zoom 1 gives 3 rather than 2.
    ''' </summary>
    Protected Shared Function Width() As Double
        If Tile.mTileMapView.Zoom < 2 Then
            Return 3
        Else
            Return Tile.mTileMapView.Zoom * 2
        End If
    End Function

    <XmlIgnore()> Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal NewSelected As Boolean)
            If NewSelected <> mSelected Then
                mSelected = NewSelected
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new brush on every call; the caller owns it.
    ''' </summary>
    Protected Function GetFillBrush() As Brush
        Return New SolidBrush(mFillColor)
    End Function

    Public Overridable Function GetAddressString() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Each coupler's LocalCoupler is the other end of the same car. The chain walk in Move depends
    ''' on this.
    ''' </summary>
    Public Sub New()
        mFrontCoupler = New Coupler(Me)
        mRearCoupler = New Coupler(Me)
        mFrontCoupler.LocalCoupler = mRearCoupler
        mRearCoupler.LocalCoupler = mFrontCoupler
    End Sub

    ''' <summary>
    ''' Invalidate runs while the track is still set, since it reads the tracker's screen position.
    ''' Couplings are broken before the car leaves the track, and the track's reference is cleared
    ''' before the tracker's.
    ''' </summary>
    Public Sub DetachFromTrack()
        If IsAttachedToTrack() Then
            Invalidate()
            'When the rolling stock is deleted from the track, it must uncouple itself from the
            'consists, this is done by copulers.
            mFrontCoupler.Uncouple()
            mRearCoupler.Uncouple()

            'Detach rolling stock from the track.
            mTracker.Track.Stock = Nothing
            mTracker.Track = Nothing
        End If
    End Sub

    Public Function IsAttachedToTrack() As Boolean
        If mTracker Is Nothing Then Return False
        If mTracker.Track Is Nothing Then Return False
        Return True
    End Function

    Public Function DistanceToTracker(ByVal otherTracker As Tracker) As Double
        Return mTracker.Distance(otherTracker)
    End Function

    Public Function GetCartesian() As Point
        Return mTracker.GetCartesian
    End Function

    Public Function CreateAdjustedTracker(ByVal distance As Double) As Tracker
        Return (mTracker.GetAdjustedCopy(distance))
    End Function

    Public Function IsOnPath(ByVal path As Byte) As Boolean
        Return (mTracker.Path = path)
    End Function

    Public Function RelativePolarity(ByVal otherStock As RollingStock) As Double
        Return mTracker.RelativePolarity(otherStock.mTracker)
    End Function

    Public Overridable Sub Delete()
        DetachFromTrack()
        [Global].Layout.StockList.Remove(Me)
    End Sub

    ''' <summary>
    ''' Looks two half-tile steps ahead to the next tile. It couples only when the car there is one
    ''' unit away, within 0.001; at 0.9995 it couples, at 0.998 it does not. Both couplers are set
    ''' so the link is symmetric.
    ''' </summary>
    Private Sub AutoCoupleFront()
        'Check the tracks in this rolling stock's immediate vicinity to see if
        'it is near a rolling stock, to see if it is appropriate to form a coupling.

        'Get an approximation of the location of the coupler on the track, will assume coupler.position = 1.0.
        Dim t1 As Tracker = mTracker.GetAdjustedCopy(0.0)

        'Move up, about half a tile.
        Dim t2 As Tracker = t1.GetAdjustedCopy(0.5)

        'Might run off the end of the track.
        Dim t3 As Tracker = t2.GetAdjustedCopy(0.5)

        ' Stepping past the end of the track leaves Track Nothing, and no coupling is made.
        If t3.Track Is Nothing = False AndAlso t3.Track.Stock Is Nothing = False Then
            'If there is stock on the next tile unbroken,
            Dim otherStock As RollingStock = t3.Track.Stock
            Dim t4 As Tracker = otherStock.mTracker

            'and if it is close to the end of this tracker'
            If Math.Abs(1 - t1.Distance(t4)) < 0.001 Then
                'Coupling has been fulfilled. Attach the couplers.
                'was the coupler accepting?

                'couple!
                If t1.RelativePolarity(t4) > 0 Then
                    mFrontCoupler.RemoteCoupler = otherStock.mRearCoupler
                    otherStock.RearCoupler.RemoteCoupler = Me.mFrontCoupler
                Else
                    mFrontCoupler.RemoteCoupler = otherStock.mFrontCoupler
                    otherStock.FrontCoupler.RemoteCoupler = Me.mFrontCoupler
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of AutoCoupleFront, stepping backwards and joining the rear coupler.
    ''' </summary>
    Private Sub AutoCoupleRear()
        'Check the tracks in this rolling stock's immediate vicinity to see if
        'it is near a rolling stock, to see if it is appropriate to form a coupling.

        'Get an approximation of the location of the coupler on the track, will assume coupler.position = 1.0.
        Dim t1 As Tracker = mTracker.GetAdjustedCopy(0.0)

        'Move up, about half a tile.
        Dim t2 As Tracker = t1.GetAdjustedCopy(-0.5)

        'Might run off the end of the track.
        Dim t3 As Tracker = t2.GetAdjustedCopy(-0.5)

        If t3.Track Is Nothing = False AndAlso t3.Track.Stock Is Nothing = False Then
            'If there is stock on the next tile unbroken,
            Dim otherStock As RollingStock = t3.Track.Stock
            Dim t4 As Tracker = otherStock.mTracker

            'and if it is close to the end of this tracker'
            If Math.Abs(1 - t1.Distance(t4)) < 0.001 Then
                'Coupling has been fulfilled. Attach the couplers.
                'was the coupler accepting?

                'couple!
                If t1.RelativePolarity(t4) > 0 Then
                    mRearCoupler.RemoteCoupler = otherStock.FrontCoupler
                    otherStock.FrontCoupler.RemoteCoupler = Me.mRearCoupler
                Else
                    mRearCoupler.RemoteCoupler = otherStock.RearCoupler
                    otherStock.RearCoupler.RemoteCoupler = Me.mRearCoupler
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the car at its home path, position and polarity on the given track. It does not check
    ''' whether the track is already occupied; Resolve does that first.
    ''' </summary>
    Public Sub PlaceOnTrack(ByVal track As Track)
        'Check for intended home location.
        mTracker.Track = track
        mTracker.Path = mHomePath
        mTracker.Position = mHomePosition
        mTracker.Polarity = mHomePolarity

        X = track.X
        Y = track.Y

        If track.IsTurnout Then
            Dim tOut As Turnout = CType(track, Turnout)
            If tOut.Device Is Nothing = False Then
                ' On a turnout, path 1 is reported as curved and any other path as straight.
                If mTracker.Path = 1 Then
                    tOut.Device.OnCurved()
                Else
                    tOut.Device.OnStraight()
                End If
            End If
        End If
        track.Stock = Me

        ' Both ends are tried, so a car dropped between two cars joins both.
        AutoCoupleFront()
        AutoCoupleRear()

        Invalidate()
    End Sub

    Public Overridable Sub Draw(ByVal g As Graphics)
    End Sub


    ''' <summary>
    ''' Draws an indicator only at ends that are coupled, half a tile from the car's centre.
    ''' </summary>
    Public Sub DrawCouplers(ByVal g As Graphics)
        'Find out the location of the couplers, and draw indicators over the
        'track to show that a coupler is active.

        '-----------------------------------------------------------------
        'Draw the indicators.
        Dim frontBrush As SolidBrush
        Dim rearBrush As SolidBrush

        'Figure out if and where to draw the coupler indicators.
        If mFrontCoupler.RemoteCoupler Is Nothing = False Then
            Dim t1 As Tracker
            'Approximate location of the coupler on the track. Will assume coupler.position = 1 (end of track.)
            t1 = mTracker.GetAdjustedCopy(0.5)
            'Convert to screen coordinates.
            Dim center As Point = t1.GetCartesian

            'Setup the brush
            frontBrush = New SolidBrush(Color.FromArgb(128, 0, 0, 0)) 'Partially transparent black.


            'Draw the indicator. Note: this is getting drawn twice for each coupler, once for each track.
            Dim r As Integer

            r = TileMapView.mIndicatorRadius
            g.FillEllipse(frontBrush, center.X - r, center.Y - r, r * 2, r * 2)
            g.DrawEllipse(Pens.White, center.X - r, center.Y - r, r * 2, r * 2)
            frontBrush.Dispose()

        End If

        If mRearCoupler.RemoteCoupler Is Nothing = False Then
            'Approximate location of the coupler on the track. Will assume coupler.position = 1 (end of track.)
            Dim t1 As Tracker
            t1 = mTracker.GetAdjustedCopy(-0.5)

            'Convert to screen coordinates.
            Dim center As Point = t1.GetCartesian

            'Setup the brush
            rearBrush = New SolidBrush(Color.FromArgb(128, 0, 0, 0)) 'Partially transparent black.

            'Draw the indicator. Note: this is getting drawn twice for each coupler, once for each track.
            Dim r As Integer

            r = TileMapView.mIndicatorRadius
            g.FillEllipse(rearBrush, center.X - r, center.Y - r, r * 2, r * 2)
            g.DrawEllipse(Pens.White, center.X - r, center.Y - r, r * 2, r * 2)
            rearBrush.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Moves this car by dx along its tracker and drags every car coupled behind it. For dx &gt; 0
    ''' the leading end is the front, and the chain is walked from the rear coupler; for dx &lt; 0
    ''' it is the reverse.
    ''' </summary>
    Public Sub Move(ByVal dx As Double)
        'Nothing to do.
        If dx = 0 Then Exit Sub

        Dim wayAhead As Tracker
        wayAhead = mTracker.GetAdjustedCopy(dx)

        Dim processedCoupler As Coupler
        Dim farAhead As Tracker
        Dim immediatelyAhead As Tracker
        Dim beyondCoupling As Tracker

        '---------------PROCESS FIRST COUPLER-------------------------
        'First couple, forward or backwards?
        If dx > 0 Then
            'The first coupler is the Rear Coupler.
            processedCoupler = RearCoupler

            'If we start moving a train forwards, it begins it's journey using the root coupler.
            farAhead = wayAhead.GetAdjustedCopy(0.5)
            immediatelyAhead = farAhead.GetAdjustedCopy(0.5)

            If (farAhead.Track Is mTracker.Track = False) AndAlso (farAhead.Track Is Nothing OrElse farAhead.Track.IsBlocked(farAhead.Path)) Then
                'If we move on a different track, is it blocked? Past an open end there is none, which blocks too.
                wayAhead = mTracker
                ' wayAhead is now the same object as mTracker, so this sets the car's own
                ' position: it stays at the centre of its tile.
                wayAhead.Position = 0.5
            ElseIf immediatelyAhead.Track Is Nothing Then
                wayAhead = mTracker
                ' Dead end: run up to the end of the tile in the direction of travel. Polarity 1
                ' gives 1.0 and polarity -1 gives 0.0.
                wayAhead.Position = 0.5 + 0.5 * wayAhead.Polarity
            ElseIf immediatelyAhead.Track.Stock Is Nothing = False Then
                'If we move forward, and run into something on the path ahead, we stop.
                'Is there an issue with using train stock as blocking devices, that are for manipulating the flow of rolling stock? If so, need to check with platforms.
                Dim otherStock As RollingStock = immediatelyAhead.Track.Stock
                beyondCoupling = otherStock.mTracker

                'If we are close enough to link together
                If wayAhead.Distance(beyondCoupling) <= 1 Then
                    'Try to join forward, to a car behind it or a car in front of it.
                    wayAhead.MatchPosition(beyondCoupling)

                    If wayAhead.RelativePolarity(beyondCoupling) > 0 Then
                        FrontCoupler.RemoteCoupler = otherStock.RearCoupler
                        otherStock.RearCoupler.RemoteCoupler = FrontCoupler
                    Else
                        FrontCoupler.RemoteCoupler = otherStock.FrontCoupler
                        otherStock.FrontCoupler.RemoteCoupler = FrontCoupler
                    End If
                End If
            End If
        Else
            'The first coupler is the Front Coupler.
            processedCoupler = FrontCoupler

            farAhead = wayAhead.GetAdjustedCopy(-0.5)
            immediatelyAhead = farAhead.GetAdjustedCopy(-0.5)

            If (farAhead.Track Is mTracker.Track) = False AndAlso (farAhead.Track Is Nothing OrElse farAhead.Track.IsBlocked(farAhead.Path)) Then
                wayAhead = mTracker
                wayAhead.Position = 0.5
            ElseIf immediatelyAhead.Track Is Nothing Then
                'If we hit a bumper, bring up to the dead end of the track.
                wayAhead = mTracker
                wayAhead.Position = 0.5 - 0.5 * wayAhead.Polarity
            ElseIf immediatelyAhead.Track.Stock Is Nothing = False Then
                'If we move backwards, and run into something on the path ahead, we stop.
                'Reverse the rear and front couplers to deal with the prev item just like a next item.
                Dim otherStock As RollingStock
                otherStock = immediatelyAhead.Track.Stock
                beyondCoupling = otherStock.mTracker

                'If we are close enough to link together
                If wayAhead.Distance(beyondCoupling) <= 1 Then
                    'Try to join forward, to a car behind it or a car in front of it.
                    wayAhead.MatchPosition(beyondCoupling)

                    If wayAhead.RelativePolarity(beyondCoupling) > 0 Then
                        RearCoupler.RemoteCoupler = otherStock.FrontCoupler
                        otherStock.FrontCoupler.RemoteCoupler = RearCoupler
                    Else
                        RearCoupler.RemoteCoupler = otherStock.RearCoupler
                        otherStock.RearCoupler.RemoteCoupler = RearCoupler
                    End If
                End If
            End If
        End If


        'Move the stock, wayAhead, then work out the couplings.
        Dim stockAhead As Tracker
        'No track exchange.
        If mTracker.Track Is wayAhead.Track Then
            'Couler is some tracker.
            processedCoupler.Stock.mTracker.MatchPosition(wayAhead)

            'Then couple from there, repeat for the other couplers.
            While Not (processedCoupler.RemoteCoupler Is Nothing)
                stockAhead = processedCoupler.Stock.mTracker
                beyondCoupling = processedCoupler.RemoteCoupler.Stock.mTracker

                'Adjust the tracker after it to be in the right position.
                beyondCoupling.MatchPosition(stockAhead)

                processedCoupler = processedCoupler.RemoteCoupler.LocalCoupler
            End While
        Else
            'There is a track exchange.
            stockAhead = wayAhead
            beyondCoupling = processedCoupler.Stock.mTracker

            While Not (processedCoupler.RemoteCoupler Is Nothing)
                farAhead = processedCoupler.RemoteCoupler.Stock.mTracker

                'Adjust the tracker after it to be in the right position.
                beyondCoupling.MatchPosition(stockAhead)
                ' The handed-back tracker takes the next car's polarity, corrected by
                ' TrackPolarity, so that car keeps its facing on the new tile.
                beyondCoupling.Polarity = farAhead.Polarity * beyondCoupling.TrackPolarity(farAhead)

                'Not concerned with the history of stock relative to any particular piece of track
                'made in the past, we can just arbitrarily clean up. Deal with tracks as-needed as opposed
                'to the cleanup pass which clears things with the history stuff. Deal with tiles here,
                'on-the-fly, if needed. Interesting thought.

                'Then couple from there, repeat for the other couplers.
                'Because this piece of track is leaving, remove the reference.
                beyondCoupling.Track.Stock = Nothing

                'Place the loop at the next piece in the path.
                processedCoupler.Stock.mTracker = stockAhead
                stockAhead.Track.Stock = processedCoupler.Stock

                'Moviw forward one rolling stock.
                stockAhead = beyondCoupling
                beyondCoupling = farAhead

                'Move up one coupler.
                processedCoupler = processedCoupler.RemoteCoupler.LocalCoupler
            End While

            ' After the chain, the last car's old tile is freed and it takes the last tracker
            ' passed back.
            beyondCoupling.Track.Stock = Nothing
            'Clean up. The last piece in sequence gets moved into place, the rest are cleared in the loop.
            processedCoupler.Stock.mTracker = stockAhead
            stockAhead.Track.Stock = processedCoupler.Stock
            mTracker = wayAhead
        End If
    End Sub

    ''' <summary>
    ''' Modal; the colour is applied only when the dialog is confirmed.
    ''' </summary>
    Public Overridable Sub OnProperties()
        Dim d As RollingStockProperties
        d = New RollingStockProperties(Me)
        d.ShowDialog()
        d.Dispose()
    End Sub

    ''' <summary>
    ''' Repaints a radius of 1 around the car's screen position.
    ''' </summary>
    Public Overridable Sub Invalidate()
        Tile.mTileMapView.InvalidateFromPoint(mTracker.GetCartesian, 1)
    End Sub
End Class

''' <summary>
''' Typed list of cars stored in a CollectionBase.
''' </summary>
Public Class StockList
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As RollingStock
        Get
            Return (CType(List(Index), RollingStock))
        End Get
        Set(ByVal Value As RollingStock)
            List(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal RollingStock As RollingStock)
        List.Add(RollingStock)
    End Sub

    Public Sub Remove(ByVal RollingStock As RollingStock)
        List.Remove(RollingStock)
    End Sub

    ''' <summary>
    ''' Attaches each loaded car to the track at its saved X, Y. Cars are skipped when there is no
    ''' track there, the track is a bumper, or it is already occupied. Each placement couples both
    ''' sides, so a pair links when the second of the two is placed, whatever the list order.
    ''' </summary>
    Public Sub Resolve(ByVal map As TileMap)
        'Attach the rolling stock to the tracks of the map's grid.
        Dim t As Track
        Dim r As RollingStock
        Dim trackType As Type = GetType(Track)

        For Each r In List
            If [Global].DebugSaveLoad Then Console.WriteLine("Attaching " + r.GetType.ToString + r.CoordinateString + " to " + trackType.ToString + r.CoordinateString)

            t = map.GetTrack(r.X, r.Y)
            If t Is Nothing = False Then
                'Make sure there isn't a bumper crash.
                If t.IsBumper = False Then
                    'Check for collision, though other problems may be possible with conflicting things that I haven't
                    'thought of yet but that's how it is.
                    If t.Stock Is Nothing Then
                        r.PlaceOnTrack(t)
                    Else
                        If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: Something already on track at this location.")
                    End If
                Else
                    If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: Can't place rolling stock on bumper tracks.")
                End If
            Else
                If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: No track at this location.")
            End If
        Next

        ' Runs after the loop so skipped cars are removed without changing the list while it is
        ' being enumerated.
        RemoveOrphans()
    End Sub


    ''' <summary>
    ''' Only cars whose exact type is Locomotive are checked; subclasses are not. The unused address
    ''' is found before the device is added to the list.
    ''' </summary>
    Public Sub CheckForMissingDevices()
        For Each r As RollingStock In List
            If r.GetType Is GetType(Locomotive) Then
                Dim l As Locomotive
                l = CType(r, Locomotive)
                If l.Device Is Nothing Then
                    If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: " + r.GetType.ToString + r.CoordinateString + " unassigned, adding default device. ")
                    l.Device = New LocomotiveDevice
                    l.Device.Locomotive = l
                    l.Device.Address = [Global].Layout.DeviceList.LocomotiveDeviceList.FindUnusedAddress
                    [Global].Layout.DeviceList.LocomotiveDeviceList.Add(l.Device)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The search restarts after each removal because the list cannot be changed inside a For Each.
    ''' </summary>
    Private Sub RemoveOrphans()
        Dim r As RollingStock
        r = FindFirstOrphan()
        While r Is Nothing = False
            If [Global].DebugSaveLoad Then Console.WriteLine("ERROR: " + r.GetType.ToString + r.CoordinateString + " is orphaned, removing from list. ")
            Remove(r)
            r = FindFirstOrphan()
        End While
    End Sub

    Private Function FindFirstOrphan() As RollingStock
        For Each s As RollingStock In List
            If s.IsAttachedToTrack = False Then Return s
        Next
        Return Nothing
    End Function
End Class

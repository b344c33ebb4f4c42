Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' A point on one path of one piece. Polarity +1 means moving forward raises Position, and -1 means
''' it lowers it.
''' </summary>
Public Class Tracker
    '
    'Used to identify the position of an object along a specific path of a specific track
    '

    Public Property Track() As Track
        Get
            Return mTrack
        End Get
        Set(ByVal value As Track)
            mTrack = value
        End Set
    End Property
    Private mTrack As Track

    Public Property Path() As Byte
        Get
            Return mPath
        End Get
        Set(ByVal value As Byte)
            mPath = value
        End Set
    End Property
    Private mPath As Byte

    Public Property Position() As Double
        Get
            Return mPosition
        End Get
        Set(ByVal value As Double)
            mPosition = value
        End Set
    End Property
    Private mPosition As Double

    Public Property Polarity() As Double
        Get
            Return mPolarity
        End Get
        Set(ByVal value As Double)
            mPolarity = value
        End Set
    End Property
    Private mPolarity As Double

    'Default locator
    Public Sub New()
        Me.Track = Nothing
        Path = 0
        Position = 0.5
        ' In the track's polarity, as the other trackers start.
        Polarity = 1.0
    End Sub

    ' Copy contents of another locator object.
    Public Sub New(ByVal t As Tracker)
        Me.Track = t.Track
        Path = t.Path
        Position = t.Position
        Polarity = t.Polarity
    End Sub

    Public Function GetCartesian() As Point
        Return Track.GetCartesian(Position, Path)
    End Function

    ''' <summary>
    ''' theta is in degrees relative to the tracker's heading. Y is subtracted because screen Y
    ''' grows downward. For example, heading 90 with r = 10 and theta = 0 moves the point 10 pixels
    ''' up. The offsets are rounded into integer pixels.
    ''' </summary>
    Public Function GetCartesian(ByVal r As Double, ByVal theta As Double) As Point
        'return the cartesian coordinates of a point specified in polar coordinates
        'relative to this tracker.
        'r="distance from tracker"   theta="relative angle from tracker"
        GetCartesian = GetCartesian()
        'convert relative angle to angle within range 0..360
        theta = (GetAngle() + theta) * 2 * Math.PI / 360.0
        'add relative vector to cartsian coordinates of tracker position
        GetCartesian.X += r * Math.Cos(theta)
        GetCartesian.Y -= r * Math.Sin(theta)
    End Function

    ''' <summary>
    ''' Polarity +1 gives the track heading, and -1 gives it less 180. For example, track 90 at -1
    ''' gives -90.
    ''' </summary>
    Public Function GetAngle() As Double
        Return Track.GetAngle(Position, Path) - 90.0 + 90.0 * Polarity
    End Function

    ''' <summary>
    ''' The copy moves and this tracker stays where it is.
    ''' </summary>
    Public Function GetAdjustedCopy(ByVal distance As Double) As Tracker
        'locators are in the track's polarity by default
        GetAdjustedCopy = New Tracker(Me)
        GetAdjustedCopy.Adjust(distance)
    End Function

    ''' <summary>
    ''' Gives a finite result only when the two pieces link to each other in both directions.
    ''' Otherwise it returns Double.MaxValue. p and tp are reset before each test because the
    ''' lookups rewrite them.
    ''' </summary>
    Public Function Distance(ByVal t As Tracker) As Double
        Dim p As Byte
        Dim tp As Byte
        Dim d As Track
        Dim dp As Track
        d = Me.Track
        dp = t.Track

        p = Path
        tp = t.Path
        If d.NextTrack(p) Is dp And dp.PreviousTrack(tp) Is d Then
            ' For example, this at 0.8 and the other at 0.3 from its start gives 0.2 + 0.3 = 0.5.
            Distance = 1.0 - Position + t.Position
            Exit Function
        End If
        p = Path
        tp = t.Path
        If d.NextTrack(p) Is dp And dp.NextTrack(tp) Is d Then
            Distance = 1.0 - Position + (1.0 - t.Position)
            Exit Function
        End If

        p = Path
        tp = t.Path
        If d.PreviousTrack(p) Is dp And dp.PreviousTrack(tp) Is d Then
            Distance = Position + t.Position
            Exit Function
        End If
        p = Path
        tp = t.Path
        If d.PreviousTrack(p) Is dp And dp.NextTrack(tp) Is d Then
            Distance = Position + (1.0 - t.Position)
            Exit Function
        End If
        Return Double.MaxValue
    End Function

    ''' <summary>
    ''' Returns -1 when the two pieces meet end to end at like ends, next to next or previous to
    ''' previous. In that case their position scales run opposite ways.
    ''' </summary>
    Public Function TrackPolarity(ByVal t As Tracker) As Double
        'return the polarity of this tracker relative to
        'the tracker passed in.
        If (t Is Me) Then Return 1.0
        Dim p As Byte
        Dim tp As Byte
        TrackPolarity = 1.0

        p = Path
        tp = t.Path
        If (Track.NextTrack(p) Is t.Track) And (t.Track.NextTrack(tp) Is Track) Then
            TrackPolarity = -TrackPolarity
        End If

        p = Path
        tp = t.Path
        If (Track.PreviousTrack(p) Is t.Track) And (t.Track.PreviousTrack(tp) Is Track) Then
            TrackPolarity = -TrackPolarity
        End If
    End Function

    Public Sub MatchPosition(ByVal t As Tracker)
        Dim v As Double
        v = t.Position
        'Is other tracker's track in a different polarity than this one?
        If TrackPolarity(t) < 0 Then
            ' For example, 0.3 on an opposed piece becomes 0.7 here.
            v = 1.0 - v
        End If
        Position = v
    End Sub

    ''' <summary>
    ''' The product of both polarities, flipped when the pieces meet at like ends.
    ''' </summary>
    Public Function RelativePolarity(ByVal t As Tracker) As Double
        'Return 1 if this tracker and the one specified have the same polarity
        'relative to the track they currently occupy.
        If (t Is Me) Then Return 1.0

        Dim p As Byte
        Dim tp As Byte

        RelativePolarity = Polarity * t.Polarity

        'should the polarities be inverted because the brother locator
        'in currently on a different track that is in opposite polarity with this one.
        p = Path
        tp = t.Path
        If (Track.NextTrack(p) Is t.Track) And (t.Track.NextTrack(tp) Is Track) Then
            RelativePolarity = -RelativePolarity
        End If

        p = Path
        tp = t.Path
        If (Track.PreviousTrack(p) Is t.Track) And (t.Track.PreviousTrack(tp) Is Track) Then
            RelativePolarity = -RelativePolarity
        End If
    End Function

    ''' <summary>
    ''' Crosses at most one piece boundary per call, so the distance should not exceed one piece
    ''' length. Running off an open end sets Track to Nothing and leaves Position unchanged.
    ''' </summary>
    Public Sub Adjust(ByVal distance As Double)
        'move the tracker along its path within its polarity
        'until it spans an adjacent track then
        'it's position and polarity will rebase, even change tracks

        Dim cp As Double
        Dim t As Track
        Dim tp As Byte
        Dim n As Track
        Dim np As Byte

        ' A tracker that has run off an open end has no track to move along.
        If Track Is Nothing Then Exit Sub

        'this tracker's potential new position
        cp = Position + (distance * Polarity)
        'determine if this position is outside the scope of the track
        If cp < 0 Then
            'move to previous track
            t = Track.PreviousTrack(Path)
            If (t Is Nothing) Then
                'cannot move forward: set track to nothing
                Track = Nothing
                Exit Sub
            End If
            'moving to  a new locaiton on a potentially different track
            tp = Path
            cp = cp + 1.0
            'is the next track connected to this track via the next track and path?
            If Not (t.NextTrack(tp) Is Track) Then
                'no: reverse this trackers position and polarity
                cp = 1.0 - cp
                Polarity = -Polarity
            End If
            'set the new track and its new position
            Track = t
        Else
            If cp > 1 Then
                'move to next track
                n = Track.NextTrack(Path)
                If n Is Nothing Then
                    'cannot move forward: set track to nothing
                    Track = Nothing
                    Exit Sub
                End If
                'moving to  a new locaiton on a potentially different track
                np = Path
                cp = cp - 1.0
                'is the previous track connected to this track via the previous track and path?
                If Not (n.PreviousTrack(np) Is Track) Then
                    'no: reverse this trackers position and polarity
                    cp = 1.0 - cp
                    Polarity = -Polarity
                End If
                'set the new track and its new position
                Track = n
            End If
        End If
        'update the position
        Position = cp
    End Sub

End Class

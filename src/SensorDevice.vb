Option Strict Off
Option Explicit On

''' <summary>
''' Occupancy sensor tied to one track cell. Active is shown on that track.
''' </summary>
Public Class SensorDevice
    Inherits Device

    Public Sub New()

        MyBase.new()

    End Sub

    Private mTrack As Track
    <System.Xml.Serialization.XmlIgnore()> Public Property Track() As Track
        Get
            Track = mTrack
        End Get
        Set(ByVal Value As Track)
            mTrack = Value
            If Value Is Nothing Then Exit Property
            X = Value.X
            Y = Value.Y
        End Set
    End Property

    Private mActive As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> Public Property Active() As Boolean
        Get
            Active = mActive
        End Get
        Set(ByVal Value As Boolean)
            ' Repaint the track only on a change.
            If Value = mActive Then Exit Property
            mActive = Value
            Invalidate()
        End Set
    End Property

    Public Sub Invalidate()
        If Me.Track Is Nothing Then Exit Sub
        Me.Track.Invalidate()
    End Sub

    Public Overrides Sub UpdateSimulator(ByVal dt As Double)

        'dont update if connected to datalink
        If [Global].DataLink.IsConnected Then Exit Sub

        'dont update if disconnected
        If mTrack Is Nothing Then Exit Sub

        ' Without a link, the sensor mirrors whether any stock stands on its track.
        If Active Then

            'dont go inactive if train is present
            If mTrack.Stock IsNot Nothing Then Exit Sub

            'become inactive if train is not present
            Active = False

        Else

            'dont go active if train is absent
            If mTrack.Stock Is Nothing Then Exit Sub

            'become active if train is detected
            Active = True

        End If

    End Sub

    Public Sub OnProperties()
        Dim form As New DeviceProperties(Me)
        form.Text = "Sensor Properties"
        form.ShowDialog()
        form.Dispose()
    End Sub

    Public Overrides Sub RestoreDefaults()
        ' Sets the field directly, so the repaint happens even when the sensor is already
        ' inactive.
        mActive = False
        Invalidate()
    End Sub

End Class

' Base for curves; it only reports the track as curved, which Track.CanAddSensor accepts.
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

Public MustInherit Class CurvedTrack
    Inherits Track

    Public Overrides Function IsCurved() As Boolean
        Return True
    End Function
End Class

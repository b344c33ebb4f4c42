''' <summary>
''' Checks the View menu commands on the map view: the grid and address toggles, zoom limits and
''' steps, and zoom to fit. Each toggle is issued twice, so the shared fixture's view goes back to
''' its earlier state for later tests.
''' </summary>
<Collection("Program")>
Public Class ViewTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub GridRepaintsTheWholeMapAndZoomStaysInRange()
        P.NewLayout()
        Dim painted As New List(Of Rectangle)
        Dim onPaint As New PaintEventHandler(Sub(s, e) painted.Add(e.ClipRectangle))
        AddHandler P.View.Paint, onPaint
        Dim grid As Boolean = P.View.ViewGrid
        P.Command("OnViewGrid")
        RemoveHandler P.View.Paint, onPaint
        Assert.NotEqual(grid, P.View.ViewGrid)
        ' Some painted clip must cover a rectangle as wide as the horizontal scrollbar and as tall
        ' as the vertical one, starting at the origin.
        Assert.Contains(painted, Function(r) r.Contains(New Rectangle(0, 0, P.View.mHScroll.Width, P.View.mVScroll.Height)))
        P.Command("OnViewGrid")

        Dim address As Boolean = P.View.mViewAddress
        P.Command("OnViewAddress")
        Assert.NotEqual(address, P.View.mViewAddress)
        P.Command("OnViewAddress")

        P.Command("OnViewZoom3")
        Assert.Equal(3.0, P.View.Zoom)
        P.Command("OnViewZoomIn")
        ' Zoom In at 3.0 stays at 3.0, Zoom Out steps down by 0.5 to 2.5, and at 1.0 Zoom Out
        ' stays at 1.0.
        Assert.Equal(3.0, P.View.Zoom)
        P.Command("OnViewZoomOut")
        Assert.Equal(2.5, P.View.Zoom)
        P.Command("OnViewZoom1")
        P.Command("OnViewZoomOut")
        Assert.Equal(1.0, P.View.Zoom)
        P.Command("OnViewZoom2")
        Assert.Equal(2.0, P.View.Zoom)
    End Sub

    <Fact>
    Public Sub ZoomToFitBringsTheTrackIntoView()
        P.NewLayout()
        P.Drag("Track", New Point(60, 60), New Point(70, 60))
        P.Command("OnViewZoomToFit")
        Dim p60 As Point = P.Ui(Function() P.View.TileCoordinateToCartesian(New Point(65, 60)))
        ' Subtracting the scroll offsets turns the map position of tile 65, the middle of the
        ' track, into client coordinates.
        Dim onScreen As New Point(p60.X - P.View.mHScroll.Value, p60.Y - P.View.mVScroll.Value)
        Assert.True(P.Ui(Function() P.View.ClientRectangle.Contains(onScreen)))
    End Sub
End Class

''' <summary>
''' Checks that every drawing tool can be picked, and that the tools change tiles on the map. The
''' first test walks a table of menu item, toolbar button and expected drag mode. Before each pick
''' it resets to the pointer, so a mode left over from an earlier pick cannot satisfy the assertion.
''' The second test lays scenery with P.Drag at tile coordinates and reads the tiles back through
''' P.TileAt. It fills in the label dialog, then bulldozes each spot and checks that it is empty.
''' </summary>
<Collection("Program")>
Public Class ToolTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub EachToolIsPickedByItsMenuItemAndToolbarButton()
        P.NewLayout()
        ' Deep water has no menu item in this table, so its row passes Nothing and is checked
        ' through the toolbar only.
        Dim tools As New List(Of Tuple(Of MenuItem, MainForm.TOOLBAR_BUTTONS, TileMapView.DRAGMODEENUM)) From {
            Tuple.Create(P.Form.MenuItemToolsTrack, MainForm.TOOLBAR_BUTTONS.TOOLS_TRACK, TileMapView.DRAGMODEENUM.TRACK),
            Tuple.Create(P.Form.MenuItemToolsBuilding, MainForm.TOOLBAR_BUTTONS.TOOLS_BUILDING, TileMapView.DRAGMODEENUM.BUILDING),
            Tuple.Create(P.Form.MenuItemToolsRoads, MainForm.TOOLBAR_BUTTONS.TOOLS_ROADS, TileMapView.DRAGMODEENUM.ROADS),
            Tuple.Create(P.Form.MenuItemToolsCars, MainForm.TOOLBAR_BUTTONS.TOOLS_CARS, TileMapView.DRAGMODEENUM.CARS),
            Tuple.Create(P.Form.MenuItemToolsWater, MainForm.TOOLBAR_BUTTONS.TOOLS_WATER, TileMapView.DRAGMODEENUM.WATER),
            Tuple.Create(CType(Nothing, MenuItem), MainForm.TOOLBAR_BUTTONS.TOOLS_DEEP_WATER, TileMapView.DRAGMODEENUM.DEEP_WATER),
            Tuple.Create(P.Form.MenuItemToolsTrees, MainForm.TOOLBAR_BUTTONS.TOOLS_TREES, TileMapView.DRAGMODEENUM.TREES),
            Tuple.Create(P.Form.MenuItemToolsLabels, MainForm.TOOLBAR_BUTTONS.TOOLS_LABELS, TileMapView.DRAGMODEENUM.LABELS),
            Tuple.Create(P.Form.MenuItemToolsBulldozer, MainForm.TOOLBAR_BUTTONS.TOOLS_BULLDOZER, TileMapView.DRAGMODEENUM.BULLDOZER),
            Tuple.Create(P.Form.MenuItemToolsPointer, MainForm.TOOLBAR_BUTTONS.TOOLS_POINTER, TileMapView.DRAGMODEENUM.POINTER)}
        For Each tool In tools
            If tool.Item1 IsNot Nothing Then
                ' Resetting to the pointer first means the assertion shows that this click itself
                ' set the mode.
                P.Command("OnToolsPointer")
                P.Ui(Sub() tool.Item1.PerformClick())
                Assert.Equal(tool.Item3, P.View.DragMode)
            End If
            P.Command("OnToolsPointer")
            P.ToolbarClick(tool.Item2)
            Assert.Equal(tool.Item3, P.View.DragMode)
            ' The building palette shows only while the toolbar's building tool is picked.
            Assert.Equal(tool.Item3 = TileMapView.DRAGMODEENUM.BUILDING, P.Ui(Function() MainForm.mBuildingPalette.Visible))
        Next
    End Sub

    <Fact>
    Public Sub ToolsLaySceneryAndTheBulldozerClearsIt()
        P.NewLayout()
        P.Drag("Roads", New Point(4, 12), New Point(8, 12))
        ' The car goes onto the road just drawn along row 12, from x 4 to 8, at x 6.
        P.Drag("Cars", New Point(6, 12), New Point(6, 12))
        P.Drag("Water", New Point(12, 4), New Point(12, 4))
        P.Drag("DeepWater", New Point(16, 4), New Point(16, 4))
        P.Drag("Trees", New Point(20, 4), New Point(20, 4))
        P.Ui(Sub() MainForm.mBuildingPalette.CheckBoxRandomBuilding.Checked = False)
        P.Drag("Building", New Point(24, 8), New Point(24, 8))
        ' A short alias for P.TileAt, which takes x then y.
        Dim t As Func(Of Integer, Integer, Tile) = AddressOf P.TileAt
        Assert.True(t(6, 12).mRoads > 0 AndAlso t(6, 12).mCars > 0)
        Assert.True(t(12, 4).mWater > 0)
        Assert.True(t(16, 4).mDeepWater > 0)
        Assert.True(t(20, 4).mTrees > 0)
        Assert.Equal(P.Ui(Function() MainForm.mBuildingPalette.GetBuildingIndex()), t(24, 8).mBuilding.Index)

        ' The label tool asks for the text.
        P.Command("OnToolsLabels")
        ' Sent asynchronously because pressing the mouse opens the label dialog, which the test
        ' then waits for and fills in.
        P.MouseAsync("Down", MouseButtons.Left, New Point(10, 16))
        Dim dialog As LabelProperties = ProgramFixture.WaitFor(Of LabelProperties)()
        P.Ui(Sub()
                 dialog.TextBoxText.Text = "Central"
                 dialog.ButtonOk.PerformClick()
             End Sub)
        ProgramFixture.WaitUntil(Function() t(10, 16).Label IsNot Nothing AndAlso t(10, 16).Label.Text = "Central")

        ' Spot (6,12) holds both a road and cars and is bulldozed twice; afterwards only its road
        ' count is checked.
        For Each spot As Point In New Point() {New Point(6, 12), New Point(6, 12), New Point(12, 4), New Point(16, 4), New Point(20, 4), New Point(24, 8), New Point(10, 16)}
            P.Drag("Bulldozer", spot, spot)
        Next
        Assert.Equal(0, t(6, 12).mRoads)
        ' A single assertion covering the water, deep water and tree counts, which were all above
        ' zero before bulldozing.
        Assert.Equal(0, t(12, 4).mWater + t(16, 4).mDeepWater + t(20, 4).mTrees)
        Assert.Null(t(24, 8).mBuilding)
        Assert.Null(t(10, 16).Label)
    End Sub
End Class

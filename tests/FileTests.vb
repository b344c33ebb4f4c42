Imports System.IO

<Collection("Program")>
Public Class FileTests
    ''' <summary>
    ''' Shared by every test class in the Program collection, so each test starts with NewLayout.
    ''' </summary>
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenBringsTheLayoutBack()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(12, 10))
        ' A locomotive, a sensor, roads and trees are added, so each kind of content must survive
        ' saving and opening.
        P.RightClick(New Point(6, 10), Sub(v) v.OnInsertLocomotive())
        P.RightClick(New Point(9, 10), Sub(v) v.OnInsertSensor())
        P.Drag("Roads", New Point(4, 14), New Point(9, 14))
        P.Drag("Trees", New Point(15, 4), New Point(16, 4))
        ' A new unique name means the file cannot exist until the save writes it.
        Dim file As String = Path.Combine(Path.GetTempPath(), "layout-" & Guid.NewGuid().ToString() & ".xml")
        ' The command runs asynchronously, so the test can answer its file dialog.
        P.CommandAsync("OnFileSaveAs")
        P.AnswerFileDialog(file)
        ProgramFixture.WaitUntil(Function() IO.File.Exists(file))
        P.NewLayout()
        ' The new layout clears this tile, so track found here later can only have come from the
        ' file.
        Assert.Null(P.Ui(Function() Tile.mTileMap.GetTile(8, 10).Track))
        P.CommandAsync("OnFileOpen")
        P.AnswerFileDialog(file)
        ProgramFixture.WaitUntil(Function() P.Ui(Function() Tile.mTileMap.GetTile(8, 10).Track) IsNot Nothing)
        Assert.Equal(1, [Global].Layout.DeviceList.LocomotiveDeviceList.Count)
        Assert.Equal(1, [Global].Layout.DeviceList.SensorDeviceList.Count)
        Assert.True(P.Ui(Function() Tile.mTileMap.GetTile(6, 14).mRoads) > 0)
        Assert.True(P.Ui(Function() Tile.mTileMap.GetTile(15, 4).mTrees) > 0)
        ' After opening, the window title ends with the opened file's name.
        Assert.EndsWith(Path.GetFileName(file), P.Ui(Function() P.Form.Text))
    End Sub

    ''' <summary>
    ''' Saves to a new temp file and waits until both the file exists and Dirty is cleared, so the
    ''' save has finished before the caller goes on.
    ''' </summary>
    Private Function SaveAs() As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "layout-" & Guid.NewGuid().ToString() & ".xml")
        P.CommandAsync("OnFileSaveAs")
        P.AnswerFileDialog(file)
        ProgramFixture.WaitUntil(Function() IO.File.Exists(file) AndAlso Not [Global].Layout.Dirty)
        Return file
    End Function

    <Fact>
    Public Sub OpeningAFileThatIsNoLayoutGivesAMessageAndAnEmptyLayout()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(8, 10))
        Dim bad As String = Path.GetTempFileName()
        IO.File.WriteAllText(bad, "not a layout")
        P.CommandAsync("LoadFile", bad)
        ' A file that is not a layout gives a load error naming 'layout', and the layout is left
        ' empty.
        Assert.Contains("Could not load 'layout'", P.AnswerMessage("OK"))
        ProgramFixture.WaitUntil(Function() P.TileAt(6, 10).Track Is Nothing)
    End Sub

    <Fact>
    Public Sub RecentFilesListSavedFilesAndOpenOne()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(8, 10))
        Dim first As String = SaveAs()
        P.NewLayout()
        Dim second As String = SaveAs()
        ' The File popup handler enables the recent files menu once there are saved files.
        P.Handler(P.Form, "MenuItemFile_Popup")
        Assert.True(P.Ui(Function() P.Form.MenuItemFileMRU.Enabled))
        ' The recent files submenu's popup handler is private, so it is found by reflection and
        ' invoked on the UI thread to fill the item texts.
        Dim popup As Reflection.MethodInfo = GetType(MainForm).GetMethod("MenuItemFileMRU_Popup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        P.Ui(Sub() popup.Invoke(P.Form, New Object() {P.Form.MenuItemFileMRU, EventArgs.Empty}))
        ' The newest file comes first, so the second save is item &0 and the first save is item
        ' &1.
        Assert.Equal("&0 " & second, P.Ui(Function() P.Form.MenuItemFileMRU0.Text))
        Assert.Equal("&1 " & first, P.Ui(Function() P.Form.MenuItemFileMRU1.Text))
        P.Ui(Sub() P.Form.MenuItemFileMRU1.PerformClick())
        ' Only the first saved layout has track at (6, 10), so this shows that the older file was
        ' opened.
        Assert.NotNull(P.TileAt(6, 10).Track)
    End Sub

    <Fact>
    Public Sub NewAndExitAskToSaveAChangedLayout()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(8, 10))
        P.CommandAsync("OnFileExit")
        ' Cancel on Exit keeps the program open, and Cancel on New keeps the layout.
        Assert.Contains("Save changes?", P.AnswerMessage("Cancel"))
        P.CommandAsync("OnFileNew")
        Assert.Contains("Save changes?", P.AnswerMessage("Cancel"))
        ' After the cancelled New, the track must still be there. Answering No then drops the
        ' changes and clears it.
        P.Pump(100)
        Assert.NotNull(P.TileAt(6, 10).Track)
        P.CommandAsync("OnFileNew")
        P.AnswerMessage("No")
        ProgramFixture.WaitUntil(Function() P.TileAt(6, 10).Track Is Nothing)
    End Sub
End Class

''' <summary>
''' Drives the shared program through tool drags and menu commands to check that laying and deleting
''' track can be undone and redone, and that a saved layout counts as changed again after an undo
''' and a fresh edit. Tiles are read on the UI thread through TrackAt, which gives Nothing where a
''' tile has no track.
''' </summary>
<Collection("Program")>
Public Class DesignTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    Private Function TrackAt(ByVal x As Integer, ByVal y As Integer) As Track
        Return P.Ui(Function() Tile.mTileMap.GetTile(x, y).Track)
    End Function

    <Fact>
    Public Sub UndoAndRedoTrackLayingAndDeletion()
        P.NewLayout()
        ' A new layout has nothing to undo, so Undo starts disabled.
        Assert.False(P.Ui(Function() P.Form.MenuItemEditUndo.Enabled))
        P.Drag("Track", New Point(4, 10), New Point(10, 10))
        Assert.NotNull(TrackAt(7, 10))
        P.Ui(Sub() P.Form.MenuItemEdit.PerformSelect())
        P.Command("OnEditUndo")
        Assert.Null(TrackAt(7, 10))
        P.Command("OnEditRedo")
        Assert.NotNull(TrackAt(7, 10))
        P.Command("OnToolsPointer")
        ' Deletes through the right-click menu on the track's end tile at (10, 10).
        P.RightClick(New Point(10, 10), Sub(v) v.MenuItemEditDelete.PerformClick())
        Assert.Null(TrackAt(10, 10))
        P.Command("OnEditUndo")
        Assert.NotNull(TrackAt(10, 10))

        ' Saved, undone and edited otherwise, the layout has changes again.
        P.Ui(Sub() Tile.mTileMap.SaveFile(IO.Path.GetTempFileName()))
        P.Command("OnEditUndo")
        P.Drag("Track", New Point(4, 12), New Point(8, 12))
        ' Both the undo after the save and the new drag change the layout, so Dirty must be set.
        Assert.True([Global].Layout.Dirty)
    End Sub
End Class

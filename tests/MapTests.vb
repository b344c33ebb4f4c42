''' <summary>
''' Drives the map's design context menu and properties dialogs against the single program run by
''' the shared "Program" collection fixture, so all classes in that collection run one after another
''' and each test starts from a fresh layout. Menu items are read after the popup handler has set
''' their Enabled state. Dialogs are opened with BeginInvoke, so the test thread can find them, fill
''' them in on the UI thread and then poll the layout for the change.
''' </summary>
<Collection("Program")>
Public Class MapTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    ''' <summary>
    ''' Right-clicks a tile and opens the design menu there, as the map does before it shows it.
    ''' </summary>
    Private Function Menu(ByVal x As Integer, ByVal y As Integer) As TileMapView
        ' Down then Up marks the tile as the menu's target, and the popup handler then sets each
        ' item's Enabled for that tile; returning the view lets a caller read an item in one
        ' expression.
        P.Mouse("Down", MouseButtons.Right, New Point(x, y))
        P.Mouse("Up", MouseButtons.Right, New Point(x, y))
        P.Handler(P.View, "ContextMenuDesign_Popup")
        Return P.View
    End Function

    <Fact>
    Public Sub DesignMenuInsertsAndDeletes()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(14, 10))
        P.Command("OnToolsPointer")
        ' The track laid from (4, 10) to (14, 10) covers (6, 10), so a locomotive may go there.
        Assert.True(P.Ui(Function() Menu(6, 10).MenuItemInsertLocomotive.Enabled))
        P.Ui(Sub() P.View.MenuItemInsertLocomotive.PerformClick())
        ' With the locomotive on (6, 10), a boxcar is refused there, so it goes on the
        ' neighbouring tile (7, 10).
        Assert.False(P.Ui(Function() Menu(6, 10).MenuItemInsertBoxcar.Enabled))
        Menu(7, 10)
        P.Ui(Sub() P.View.MenuItemInsertBoxcar.PerformClick())
        Menu(11, 10)
        P.Ui(Sub() P.View.MenuItemInsertSensor.PerformClick())
        ' (6, 14) lies off the track: a sensor is refused there, yet the same menu state still
        ' lets an accessory be inserted.
        Assert.False(P.Ui(Function() Menu(6, 14).MenuItemInsertSensor.Enabled))
        P.Ui(Sub() P.View.MenuItemInsertAccessory.PerformClick())
        Assert.Equal(2, [Global].Layout.StockList.Count)
        Assert.Equal(1, [Global].Layout.DeviceList.SensorDeviceList.Count)
        Assert.Equal(1, [Global].Layout.DeviceList.AccessoryDeviceList.Count)

        Menu(8, 14)
        ' The label item opens a modal dialog, so the click is queued with BeginInvoke; a plain
        ' Invoke would block the test thread until the dialog closed, and nothing could fill it
        ' in.
        P.Ui(Sub() P.View.BeginInvoke(New MethodInvoker(Sub() P.View.MenuItemInsertLabel.PerformClick())))
        Dim dialog As LabelProperties = ProgramFixture.WaitFor(Of LabelProperties)()
        P.Ui(Sub()
                 dialog.TextBoxText.Text = "Yard"
                 dialog.ButtonOk.PerformClick()
             End Sub)
        ' The label is set only after OK returns inside the UI thread's handler, so the test polls
        ' for it.
        ProgramFixture.WaitUntil(Function() P.TileAt(8, 14).Label IsNot Nothing)

        ' Delete takes one thing a time: the sensor first, then the track under it.
        Assert.True(P.Ui(Function() Menu(11, 10).MenuItemEditDelete.Enabled))
        P.Ui(Sub() P.View.MenuItemEditDelete.PerformClick())
        Assert.Equal(0, [Global].Layout.DeviceList.SensorDeviceList.Count)
        ' The same tile again: with the sensor gone, delete now takes the track.
        P.Ui(Sub() Menu(11, 10).MenuItemEditDelete.PerformClick())
        Assert.Null(P.TileAt(11, 10).Track)
        P.Ui(Sub() Menu(6, 14).MenuItemEditDelete.PerformClick())
        Assert.Equal(0, [Global].Layout.DeviceList.AccessoryDeviceList.Count)
    End Sub

    <Fact>
    Public Sub PropertiesDialogsChangeWhatIsSaved()
        P.LayTurnout()
        P.RightClick(New Point(6, 10), Sub(v) v.OnInsertLocomotive())
        P.RightClick(New Point(8, 10), Sub(v) v.OnInsertSensor())

        ' Queued without waiting, because Properties opens a modal dialog that the test must find
        ' and fill in.
        P.RightClickAsync(New Point(6, 10), Sub(v) v.MenuItemProperties.PerformClick())
        Dim loco As LocomotiveProperties = ProgramFixture.WaitFor(Of LocomotiveProperties)()
        P.Ui(Sub()
                 loco.NumericUpDownAddress.Value = 12
                 loco.ButtonOK.PerformClick()
             End Sub)
        ' The address is stored only when the modal dialog returns on the UI thread, so it is
        ' polled rather than asserted at once.
        ProgramFixture.WaitUntil(Function() [Global].Layout.DeviceList.LocomotiveDeviceList(0).Address = 12)

        P.RightClickAsync(New Point(8, 10), Sub(v) v.MenuItemProperties.PerformClick())
        Dim sensor As DeviceProperties = ProgramFixture.WaitFor(Of DeviceProperties)()
        P.Ui(Sub()
                 sensor.NumericUpDownAddress.Value = 7
                 sensor.ButtonOK.PerformClick()
             End Sub)
        ProgramFixture.WaitUntil(Function() [Global].Layout.DeviceList.SensorDeviceList(0).Address = 7)

        ' A double-click on the turnout opens its properties too.
        P.Mouse("Down", MouseButtons.Left, New Point(10, 10))
        P.Mouse("Up", MouseButtons.Left, New Point(10, 10))
        Dim handled As Boolean = False
        ' The flag is set only after the double-click handler returns, which is after its dialog
        ' has closed and its later work is done.
        P.Ui(Sub() P.View.BeginInvoke(New MethodInvoker(Sub()
                                                            P.Handler(P.View, "TileMapView_DoubleClick")
                                                            handled = True
                                                        End Sub)))
        ' The earlier sensor dialog has the same type and may still be listed among open forms, so
        ' it is excluded by reference.
        Dim turnout As DeviceProperties = ProgramFixture.WaitForForm(Function(f) TypeOf f Is DeviceProperties AndAlso f IsNot sensor)
        P.Ui(Sub()
                 CType(turnout, DeviceProperties).NumericUpDownAddress.Value = 9
                 CType(turnout, DeviceProperties).ButtonOK.PerformClick()
             End Sub)
        ProgramFixture.WaitUntil(Function() [Global].Layout.DeviceList.TurnoutDeviceList(0).Address = 9)
        ' The double-click saves its snapshot after the dialog; the next test must not race it.
        ProgramFixture.WaitUntil(Function() handled)
    End Sub
End Class

''' <summary>
''' Exercises run mode: power on, driving locomotives through the throttle window or direct device
''' calls, and the run context menu. The tests check positions, velocities and device states as the
''' simulation moves stock on the program's UI thread, which is why positions are read through P.Ui.
''' Movement and stopping are detected by polling, and only a few steps give the simulation a fixed
''' pump. Each test powers the layout off before it ends, so the next NewLayout starts in design
''' mode.
''' </summary>
<Collection("Program")>
Public Class RunTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub PowerOnIsRunModeWithToolsHidden()
        P.NewLayout()
        P.Command("OnSystemPowerOn")
        ' UpdateAll refreshes the title and toolbars, so they show the new mode before they are
        ' read.
        P.Command("UpdateAll")
        Assert.Contains("[Run]", P.Ui(Function() P.Form.Text))
        Assert.Contains("[Read Only]", P.Ui(Function() P.Form.Text))
        ' In run mode the track tool is hidden, and the map's context menu is swapped for the run
        ' menu.
        Assert.False(P.Ui(Function() P.Form.ToolBarToolsTrack.Visible))
        Assert.Same(P.View.ContextMenuRun, P.Ui(Function() P.View.ContextMenu))
        P.Command("OnSystemPowerOff")
        Assert.True(P.Ui(Function() P.Form.ToolBarToolsTrack.Visible))
    End Sub

    <Fact>
    Public Sub ThrottleDrivesTheTrainOverTheSensorToTheBumper()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(14, 10))
        P.Command("OnToolsPointer")
        P.RightClick(New Point(7, 10), Sub(v) v.OnInsertLocomotive())
        P.RightClick(New Point(8, 10), Sub(v) v.OnInsertBoxcar())
        P.RightClick(New Point(11, 10), Sub(v) v.OnInsertSensor())
        ' The layout has just one locomotive and one sensor, so index 0 picks them.
        Dim device As LocomotiveDevice = [Global].Layout.DeviceList.LocomotiveDeviceList(0)
        Dim sensor As SensorDevice = [Global].Layout.DeviceList.SensorDeviceList(0)
        Dim throttle As ThrottleForm = MainForm.mThrottleForm
        P.Command("OnSystemPowerOn")
        P.Command("OnViewThrottle")
        ' The window shows the picked locomotive from its next refresh on.
        ProgramFixture.WaitUntil(Function() P.Ui(Function() throttle.mInertia.Checked) = device.InertiaEnabled)
        ' Choosing the address selects the locomotive; the check boxes then write straight through
        ' to it, which the asserts below read at once.
        P.Ui(Sub()
                 throttle.NumericUpDownAddress.Value = device.Address
                 throttle.mLights.Checked = True
                 throttle.CheckBoxF2.Checked = True
                 throttle.mInertia.Checked = False
             End Sub)
        Assert.True(device.LightsEnabled)
        Assert.True(device.EnableF2)
        Assert.False(device.InertiaEnabled)

        ' Full speed east, over the sensor, until the bumper stops the train.
        Dim start As Point = P.Ui(Function() device.Locomotive.GetCartesian())
        ' Setting Value in code does not raise the TrackBar's Scroll event, so the handler is
        ' called by hand to pass the speed on to the engine.
        P.Ui(Sub() throttle.TrackBarVelocity.Value = 14)
        P.Handler(throttle, "TrackBarVelocity_Scroll")
        Assert.Equal(14.0, device.Velocity)
        ProgramFixture.WaitUntil(Function() P.Ui(Function() device.Locomotive.GetCartesian()) <> start)
        ' Which way forward runs depends on the piece, so a first step west is turned round with
        ' the direction button, sending the train east over the sensor at (11, 10) towards the end
        ' at (14, 10).
        If P.Ui(Function() device.Locomotive.GetCartesian()).X < start.X Then P.Ui(Sub() throttle.ButtonDirection.PerformClick())
        ProgramFixture.WaitUntil(Function() sensor.Active)
        Dim last As Point = Nothing
        ' The train counts as stopped when two samples taken 300 ms apart are equal; for example
        ' (200, 160) followed by (200, 160) ends the wait. The first sample is compared with
        ' Point.Empty.
        ProgramFixture.WaitUntil(Function()
                                     Dim now As Point = P.Ui(Function() device.Locomotive.GetCartesian())
                                     Dim stopped As Boolean = (now = last)
                                     last = now
                                     Threading.Thread.Sleep(300)
                                     Return stopped
                                 End Function)
        Assert.True(last.X > start.X)
        ' The bumper holds the train in place without lowering its set speed.
        Assert.Equal(14.0, device.Velocity)

        ' The emergency stop ends the ramp at once; power off puts everything home, inertia on.
        P.Ui(Sub()
                 throttle.mEmergencyStop.PerformClick()
                 throttle.mInertia.Checked = True
             End Sub)
        ' Emergency stop zeroes the commanded speed at once, even though inertia has just been
        ' switched back on.
        Assert.Equal(0.0, device.CommandVelocity)
        P.Command("OnSystemPowerOff")
        ' Power off puts the locomotive back on its starting spot and clears the sensor.
        Assert.Equal(start, P.Ui(Function() device.Locomotive.GetCartesian()))
        Assert.False(sensor.Active)
        ' The window's all-off controls with power off are not written back to the engine.
        ProgramFixture.WaitUntil(Function() P.Ui(Function() throttle.LabelDirection.Text) = "None")
        Assert.True(device.InertiaEnabled)
        P.Command("OnViewThrottle")
    End Sub

    <Fact>
    Public Sub InertiaCountsAllTheTimeALateTickWaited()
        P.NewLayout()
        P.Drag("Track", New Point(4, 10), New Point(14, 10))
        P.RightClick(New Point(7, 10), Sub(v) v.OnInsertLocomotive())
        Dim device As LocomotiveDevice = [Global].Layout.DeviceList.LocomotiveDeviceList(0)
        P.Command("OnSystemPowerOn")
        ' 3.5 speed steps a second; the program is busy for two seconds.
        P.Ui(Sub()
                 ' With an acceleration time of 4 the ramp gains 3.5 steps a second. The UI thread
                 ' sleeps 2 s inside Invoke, so no tick can run. A tick that counts all the time
                 ' that has passed reaches 3.5 × 2 = 7 steps, which is above the asserted 6. A
                 ' tick that counted only its own interval would stay far below that.
                 device.OnAccelTime(4)
                 device.OnForward(14)
                 Threading.Thread.Sleep(2000)
             End Sub)
        P.Pump(150)
        Assert.True(device.CommandVelocity > 6, device.CommandVelocity.ToString())
        P.Command("OnSystemPowerOff")
    End Sub

    <Fact>
    Public Sub TrainsStopAtTheOpenEndsOfALoadedLayout()
        ' A layout file of straight pieces from (4, 10) to (9, 10), with no bumper at either end.
        P.NewLayout()
        Dim file As String = IO.Path.GetTempFileName()
        ' Enumerable.Range(4, 6) writes six Straight pieces at x = 4 through 9, all on row 10.
        IO.File.WriteAllText(file, "<Layout><TrackList>" & String.Concat(Enumerable.Range(4, 6).Select(Function(x) "<Straight X=""" & x & """ Y=""10"" Index=""2"" />")) & "</TrackList></Layout>")
        ' Loaded straight into the tile map on the UI thread, without the file dialog.
        P.Ui(Sub() Tile.mTileMap.LoadFile(file))

        ' On each end piece a locomotive drives at the open end (forward is west on these pieces).
        P.RightClick(New Point(4, 10), Sub(v) v.OnInsertLocomotive())
        P.RightClick(New Point(9, 10), Sub(v) v.OnInsertLocomotive())
        Dim devices As LocomotiveDevice() = [Global].Layout.DeviceList.LocomotiveDeviceList.Cast(Of LocomotiveDevice).ToArray()
        ' Centres are taken before power on, so any movement shows as a difference.
        Dim centres As Point() = devices.Select(Function(d) P.Ui(Function() d.Locomotive.GetCartesian())).ToArray()
        P.Command("OnSystemPowerOn")
        P.Ui(Sub()
                 ' Inertia is off, so each locomotive is at speed 14 at once: the one at x = 4
                 ' drives forward (west) and the one at x = 9 in reverse (east), each towards its
                 ' open end.
                 devices(0).InertiaEnabled = False
                 devices(0).OnForward(14)
                 devices(1).InertiaEnabled = False
                 devices(1).OnReverse(14)
             End Sub)
        P.Pump(1000)
        ' After a second of running, neither locomotive has left its centre, because the open end
        ' holds it as a bumper would.
        Assert.Equal(centres, devices.Select(Function(d) P.Ui(Function() d.Locomotive.GetCartesian())).ToArray())
        P.Command("OnSystemPowerOff")

        ' Delete looks for stock beyond the open end: the first takes the locomotive, the second the piece.
        P.RightClick(New Point(9, 10), Sub(v) v.MenuItemEditDelete.PerformClick())
        P.RightClick(New Point(9, 10), Sub(v) v.MenuItemEditDelete.PerformClick())
        Assert.Null(P.TileAt(9, 10).Track)
    End Sub

    <Fact>
    Public Sub RunMenuTogglesTurnoutAndAccessoryAndUncouplesCars()
        ' LayTurnout leaves a turnout at (10, 10); (6, 14) is off the track, where only an
        ' accessory fits.
        P.LayTurnout()
        P.RightClick(New Point(6, 10), Sub(v) v.OnInsertLocomotive())
        P.RightClick(New Point(7, 10), Sub(v) v.OnInsertBoxcar())
        P.RightClick(New Point(6, 14), Sub(v) v.MenuItemInsertAccessory.PerformClick())
        Dim turnout As TurnoutDevice = [Global].Layout.DeviceList.TurnoutDeviceList(0)
        Dim accessory As AccessoryDevice = [Global].Layout.DeviceList.AccessoryDeviceList(0)
        Dim loco As Locomotive = [Global].Layout.DeviceList.LocomotiveDeviceList(0).Locomotive
        ' The boxcar put next to the locomotive is coupled to one of its two couplers.
        Assert.True(loco.FrontCoupler.RemoteCoupler IsNot Nothing OrElse loco.RearCoupler.RemoteCoupler IsNot Nothing)
        P.Command("OnSystemPowerOn")

        ' Only mouse Down reaches the tile before the run menu's popup handler. The item names are
        ' strings, so each item is fetched by reflection.
        For Each item In {Tuple.Create(New Point(10, 10), "MenuItemToggleTurnout"), Tuple.Create(New Point(6, 14), "MenuItemToggleAccessory")}
            P.Mouse("Down", MouseButtons.Right, item.Item1)
            P.Handler(P.View, "ContextMenuRun_Popup")
            Dim menuItem As MenuItem = CType(GetType(TileMapView).GetProperty(item.Item2, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(P.View), MenuItem)
            Assert.True(P.Ui(Function() menuItem.Enabled))
            P.Ui(Sub() menuItem.PerformClick())
        Next
        ' One toggle each from a new layout gives a curved turnout and a green accessory.
        Assert.Equal(TurnoutDevice.STATE_ENUM.CURVED, turnout.State)
        Assert.Equal(AccessoryDevice.STATE_ENUM.GREEN, accessory.State)

        ' The coupler between the locomotive and the boxcar is nearest the tile edge they share.
        Dim edge As Point = P.Ui(Function() Point.Round(New PointF((loco.GetCartesian().X + P.View.TileCoordinateToCartesian(New Point(7, 10)).X) / 2.0F, loco.GetCartesian().Y)))
        ' Mouse events always land on a tile centre, so the point near the shared edge is written
        ' into mMousePoint directly.
        P.Ui(Sub() GetType(TileMapView).GetField("mMousePoint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(P.View, edge))
        P.Handler(P.View, "ContextMenuRun_Popup")
        Assert.True(P.Ui(Function() P.View.MenuItemUncoupleCars.Enabled))
        P.Ui(Sub() P.View.MenuItemUncoupleCars.PerformClick())
        ' The boxcar was the only coupled car, so both couplers are now empty.
        Assert.Null(loco.FrontCoupler.RemoteCoupler)
        Assert.Null(loco.RearCoupler.RemoteCoupler)
        P.Command("OnSystemPowerOff")
    End Sub

    <Fact>
    Public Sub TrainTakesTheTurnoutAsSet()
        ' Runs twice, straight and then curved; LayTurnout starts each pass from a fresh layout.
        For Each curved As Boolean In {False, True}
            P.LayTurnout()
            P.RightClick(New Point(6, 10), Sub(v) v.OnInsertLocomotive())
            Dim device As LocomotiveDevice = [Global].Layout.DeviceList.LocomotiveDeviceList(0)
            Dim start As Point = P.Ui(Function() device.Locomotive.GetCartesian())
            P.Command("OnSystemPowerOn")
            P.Ui(Sub()
                     If curved Then [Global].Layout.DeviceList.TurnoutDeviceList(0).OnCurved()
                     device.InertiaEnabled = False
                     device.OnForward(14)
                 End Sub)
            ProgramFixture.WaitUntil(Function() P.Ui(Function() device.Locomotive.GetCartesian()) <> start)
            ' As with the throttle's direction button, a first step west is turned round so the
            ' train runs east towards the turnout.
            If P.Ui(Function() device.Locomotive.GetCartesian()).X < start.X Then P.Ui(Sub() device.OnToggleDirection())
            ' Past the turnout at (10, 10): on along the line, or down the branch towards (13, 13).
            ProgramFixture.WaitUntil(Function() P.Ui(Function() device.Locomotive.GetCartesian()).X > P.Ui(Function() P.View.TileCoordinateToCartesian(New Point(11, 10))).X)
            ' The branch runs to larger tile rows, so only a curved run ends below the start in
            ' cartesian Y.
            Assert.Equal(curved, P.Ui(Function() device.Locomotive.GetCartesian()).Y > start.Y)
            P.Command("OnSystemPowerOff")
        Next
    End Sub
End Class

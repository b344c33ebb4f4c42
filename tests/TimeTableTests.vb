
''' <summary>
''' Builds time-table events from Command objects, adds them to the layout's table and refreshes the
''' time-table window. The tests then check how the clock runs events, how a new table stops them,
''' how wait and delay commands hold back, and that commands survive a save and load. Events are
''' added on the UI thread, where the window's refresh also runs.
''' </summary>
<Collection("Program")>
Public Class TimeTableTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    ''' <summary>
    ''' Data stays Nothing for functions that take no argument, such as Curved or Wait.
    ''' </summary>
    Private Shared Function NewCommand(ByVal device As String, ByVal address As Integer, ByVal [function] As String, Optional ByVal data As String = Nothing) As TrainTrekLS.Command
        Dim c As New TrainTrekLS.Command
        c.Device = device
        c.Address = address
        c.Function = [function]
        c.Data = data
        Return c
    End Function

    ''' <summary>
    ''' A straight line with a diagonal branch makes a turnout; a locomotive stands on the line.
    ''' </summary>
    Private Sub LayTurnoutAndLocomotive()
        P.LayTurnout()
        P.RightClick(New Point(6, 10), Sub(v) v.OnInsertLocomotive())
        Assert.Equal(1, [Global].Layout.DeviceList.TurnoutDeviceList.Count)
        Assert.Equal(1, [Global].Layout.DeviceList.LocomotiveDeviceList.Count)
    End Sub

    ''' <summary>
    ''' The event is returned so that a test can poll its IsComplete or Status.
    ''' </summary>
    Private Function AddEvent(ByVal time As String, ParamArray commands As TrainTrekLS.Command()) As TimeTableEvent
        Dim e As New TimeTableEvent
        e.Time = time
        For Each c As TrainTrekLS.Command In commands
            e.CommandList.Add(c)
        Next
        P.Ui(Sub()
                 [Global].Layout.TimeTable.EventList.Add(e)
                 ' Without this refresh the window would not list the new event.
                 MainForm.mTimeTableForm.RefreshEvents()
             End Sub)
        Return e
    End Function

    <Fact>
    Public Sub ClockStartRunsTheEventCommands()
        LayTurnoutAndLocomotive()
        Dim turnout As TurnoutDevice = [Global].Layout.DeviceList.TurnoutDeviceList(0)
        Dim loco As LocomotiveDevice = [Global].Layout.DeviceList.LocomotiveDeviceList(0)
        Dim start As Point = P.Ui(Function() loco.Locomotive.GetCartesian())
        ' At 00:00:00 the event is due as soon as the clock starts: the turnout goes curved, then
        ' the locomotive goes forward at 8.
        Dim e As TimeTableEvent = AddEvent("00:00:00", NewCommand("Turnout", turnout.Address, "Curved"), NewCommand("Locomotive", loco.Address, "Forward", "8"))
        P.Command("OnSystemPowerOn")
        P.Command("OnSystemStartClock")
        ' Polled, because the clock runs the event on the UI thread.
        ProgramFixture.WaitUntil(Function() e.IsComplete())
        Assert.Equal(TurnoutDevice.STATE_ENUM.CURVED, turnout.State)
        Assert.Equal(8.0, loco.Velocity)
        ProgramFixture.WaitUntil(Function() P.Ui(Function() loco.Locomotive.GetCartesian()) <> start)
        P.Command("OnSystemStopClock")
    End Sub

    <Fact>
    Public Sub NewTableStopsTheRunningClockAndItsEvents()
        LayTurnoutAndLocomotive()
        Dim turnout As TurnoutDevice = [Global].Layout.DeviceList.TurnoutDeviceList(0)
        ' The one-second delay runs first, so the event stays "In Progress" with the turnout
        ' command still pending.
        Dim e As TimeTableEvent = AddEvent("00:00:00", NewCommand("Clock", 0, "Delay", "1"), NewCommand("Turnout", turnout.Address, "Curved"))
        P.Command("OnSystemPowerOn")
        P.Command("OnSystemStartClock")
        ProgramFixture.WaitUntil(Function() e.Status = "In Progress")
        P.Ui(Sub() MainForm.mTimeTableForm.mMainMenuFileNew.PerformClick())
        Assert.Equal("Stopped", P.Ui(Function() MainForm.mTimeTableForm.mStatePanel.Text))
        ' This waits longer than the delay; a turnout still straight shows that the pending
        ' command was dropped with the table.
        P.Pump(1500)
        Assert.Equal(TurnoutDevice.STATE_ENUM.STRAIGHT, turnout.State)
        P.Command("OnSystemPowerOff")
    End Sub

    <Fact>
    Public Sub WaitAndDelayHoldTheCommandBack()
        LayTurnoutAndLocomotive()
        Dim loco As LocomotiveDevice = [Global].Layout.DeviceList.LocomotiveDeviceList(0)
        P.RightClick(New Point(12, 10), Sub(v) v.OnInsertSensor())
        Dim sensor As SensorDevice = [Global].Layout.DeviceList.SensorDeviceList(0)

        ' A delay holds until its seconds have passed since it first ran.
        Dim delay As TrainTrekLS.Command = NewCommand("Clock", 0, "Delay", "1")
        ' The first Execute starts the delay and returns False; after 1.1 s it returns True, and
        ' OnStart resets it so the next Execute holds again.
        Assert.False(P.Ui(Function() delay.Execute()))
        Threading.Thread.Sleep(1100)
        Assert.True(P.Ui(Function() delay.Execute()))
        delay.OnStart()
        Assert.False(P.Ui(Function() delay.Execute()))

        ' A locomotive wait holds until the momentum ramp reaches the set speed.
        Dim wait As TrainTrekLS.Command = NewCommand("Locomotive", loco.Address, "Wait")
        P.Ui(Sub() loco.OnForward(10))
        ' Inertia is on by default, so the ramp has not yet reached 10 and the wait holds.
        Assert.False(P.Ui(Function() wait.Execute()))
        ProgramFixture.WaitUntil(Function() P.Ui(Function() wait.Execute()))
        ' Stops the locomotive so it stands still for the rest of the test.
        P.Ui(Sub() loco.EmergencyStop())

        ' A sensor wait holds until the sensor is active.
        Dim sensorWait As TrainTrekLS.Command = NewCommand("Sensor", sensor.Address, "Wait")
        Assert.False(P.Ui(Function() sensorWait.Execute()))
        P.Ui(Sub() sensor.Active = True)
        Assert.True(P.Ui(Function() sensorWait.Execute()))

        ' A command for a device that is not on the layout does not stall the table.
        Assert.True(P.Ui(Function() NewCommand("Turnout", 99, "Curved").Execute()))
    End Sub

    <Fact>
    Public Sub CommandsAreSavedAndLoadedWithTheLayout()
        LayTurnoutAndLocomotive()
        AddEvent("00:00:05", NewCommand("Turnout", 1, "Curved"), NewCommand("Locomotive", 1, "Forward", "8"))
        Dim file As String = IO.Path.GetTempFileName()
        P.Ui(Sub() Tile.mTileMap.SaveFile(file))
        P.NewLayout()
        ' A new layout starts with an empty time table, so the event below can only come from the
        ' file.
        Assert.Equal(0, [Global].Layout.TimeTable.EventList.Count)
        P.Ui(Sub() Tile.mTileMap.LoadFile(file))
        Dim commands As CommandList = [Global].Layout.TimeTable.EventList(0).CommandList
        ' Each command's ToString is its device, address, function and any data, separated by
        ' spaces.
        Assert.Equal(New String() {"Turnout 1 Curved", "Locomotive 1 Forward 8"}, commands.Cast(Of Object).Select(Function(c) c.ToString()).ToArray())
    End Sub
End Class

Option Explicit

#Region " Imports "
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
#End Region

Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Constants "
    ''' <summary>
    ''' This name is used in the title bar, the save prompt caption and the designer's initial form
    ''' text.
    ''' </summary>
    Const APPLICATION_NAME As String = "Train Trek Layout Simulation"
#End Region

#Region " Enums -- member of MainForm Class "
    ''' <summary>
    ''' The values must match the order of ToolBar1.Buttons in the designer, separators included,
    ''' because the click handler maps a button to its index in that collection. Adding, removing or
    ''' moving a button shifts every later index, so this enum must be renumbered with it.
    ''' </summary>
    Public Enum TOOLBAR_BUTTONS
        FILE_NEW = 0
        FILE_OPEN = 1
        FILE_SAVE = 2
        FILE_SEPERATOR = 3
        VIEW_GRID = 4
        VIEW_ADDRESS = 5
        VIEW_ZOOM_IN = 6
        VIEW_ZOOM_OUT = 7
        VIEW_ZOOM_FIT = 8
        VIEW_SEPERATOR = 9
        SYSTEM_TOGGLE_CONNECTION = 10
        SYSTEM_TOGGLE_POWER = 11
        SYSTEM_START_CLOCK = 12
        SYSTEM_STOP_CLOCK = 13
        SYSTEM_SEPERATOR = 14
        TOOLS_POINTER = 15
        TOOLS_TRACK = 16
        TOOLS_BUILDING = 17
        TOOLS_ROADS = 18
        TOOLS_CARS = 19
        TOOLS_WATER = 20
        TOOLS_DEEP_WATER = 21
        TOOLS_TREES = 22
        TOOLS_LABELS = 23
        TOOLS_BULLDOZER = 24
        TOOLS_SEPERATOR = 25
        SYSTEM_VIEW_THROTTLE = 26
        SYSTEM_VIEW_TIME_TABLE = 27
        CONTROLS_SEPARATOR = 28
        SYSTEM_VIEW_LIVEUPDATE = 29
        SYSTEM_VIEW_HELP = 30
    End Enum
#End Region

#Region " Member Variables "
    Private mTileMap As TileMap
    Private mFileName As String
#End Region

#Region "Global Variables"
    ''' <summary>
    ''' These forms are shared and created once with the class. They are hidden and shown rather
    ''' than closed, so their state persists between uses.
    ''' </summary>
    Public Shared mTimeTableForm As New TimeTableForm
    Public Shared mThrottleForm As New ThrottleForm
    Public Shared mBuildingPalette As New BuildingPalette
    Public Shared mTimePanel As StatusBarPanel
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the windows form designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    'Sets Up the TileMapView and InitializeComponent of Tile and TimeTable Forms
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LiveUpdate.CreateCurrentVersion()
        mTileMap = New TileMap()       ' Create a new tile map.
        mTileMapView.AttachMap(mTileMap)    ' Attach the tilemap to the map view class
        mTileMapView.AttachStatusBarPanel(mStatusBarPanelTile)              'Attach the status bar panel to the mtilemapview
        ' The time panel is exposed through a shared field so other windows can write the clock
        ' time to it.
        mTimePanel = Me.mStatusBarPanelTime
        ' Tile's shared fields point at this form's map and view. They are set after AttachMap so
        ' Tile uses the same map the view draws.
        Tile.mTileMap = Me.mTileMap
        Tile.mTileMapView = Me.mTileMapView

        UpdateAll()

        'Initialize TimeTableForm and ThrottleForm Windows Forms Components
        mThrottleForm.Owner = Me
        mThrottleForm.Hide()
        mTimeTableForm.Owner = Me
        mTimeTableForm.Hide()
        mBuildingPalette.Owner = Me
        mBuildingPalette.Hide()
    End Sub

#Region " Subroutines: Main GUI Path "

    'This Sub and the Timer are used to update the main gui
    'ie update stausbar window
    Private Sub mMainGuiTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainGuiTimer.Tick
        ' The timer is stopped during the update and restarted afterwards, so the next interval
        ' counts from the end of UpdateAll.
        mMainGuiTimer.Stop()
        UpdateAll()
        mMainGuiTimer.Start()
    End Sub

    'Handles the main form layout
    Private Sub MainForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        ' Panel1 is not docked, so it is placed here by hand to fill the space between the toolbar
        ' and the status bar.
        Panel1.Top = ToolBar1.Height
        Panel1.Left = 0
        Panel1.Width = ClientSize.Width
        Panel1.Height = ClientSize.Height - StatusBar1.Height - ToolBar1.Height
    End Sub

    'Ask about saving changes before closing the program
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not SaveChanges() Then
            e.Cancel = True
        End If
        ' The controller link is dropped only when the close actually goes ahead, so a cancelled
        ' close keeps the connection.
        If Not e.Cancel Then
            [Global].DataLink.Disconnect()
        End If
    End Sub

    'Ask the user whether to save unsaved changes; returns False if the operation should be cancelled
    Private Function SaveChanges() As Boolean
        If [Global].Layout.Dirty Then
            Dim result As DialogResult = MessageBox.Show("Save changes?", APPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
            If result = DialogResult.Cancel Then
                Return False
            End If
            If result = DialogResult.Yes Then
                OnFileSave()
                ' Dirty is checked again rather than trusting OnFileSave. If the user cancels the
                ' Save As dialog for an untitled layout, the changes are still unsaved, so the
                ' caller is told to stop instead of discarding them.
                If [Global].Layout.Dirty Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    'Refresh repaints the map view too: under Mono a form's refresh reaches only its direct
    'children, and the view sits inside Panel1
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        mTileMapView.Refresh()
    End Sub

    'update all menu items, toolsbars, statusbar items, titlebars, ect
    'Provided that the main program doesn't crash everything should always be consistant
    Private Sub UpdateAll()
        UpdateTitleBar()
        UpdateToolBar()
        UpdateStatusBar()
        ' The right-click menu follows the power state: the run menu when powered, the design menu
        ' otherwise.
        If [Global].Layout.HasPower Then
            mTileMapView.ContextMenu = mTileMapView.ContextMenuRun
        Else
            mTileMapView.ContextMenu = mTileMapView.ContextMenuDesign
        End If

    End Sub
    'Set up the StausBar Window
    Private Sub UpdateStatusBar()
        If Not [Global].DataLink.IsConnected Then
            mStatusBarPanelLink.Text = "Simulator"
        Else
            mStatusBarPanelLink.Text = "Controller"
        End If
        If Not [Global].Layout.HasPower Then
            mStatusBarPanelPower.Text = "Power Off"
        Else
            mStatusBarPanelPower.Text = "Power On"
        End If
    End Sub
    'Go through and any lastest changes that have been applied using toolbar
    Private Sub UpdateToolBar()
        ToolBarViewGrid.Pushed = mTileMapView.ViewGrid
        ToolBarViewAddress.Pushed = mTileMapView.mViewAddress
        ' The range 1 to 3 here must stay in step with the limits in OnViewZoomIn and
        ' OnViewZoomOut.
        ToolBarViewZoomIn.Enabled = (mTileMapView.Zoom < 3)
        ToolBarViewZoomOut.Enabled = (mTileMapView.Zoom > 1)

        ToolBarSystemToggleConnection.Pushed = [Global].DataLink.IsConnected
        ToolBarSystemTogglePower.Pushed = [Global].Layout.HasPower
        ' The clock can only be started or stopped while the layout has power. And evaluates both
        ' sides, so TimeTable must exist even when power is off.
        ToolBarSystemStartClock.Enabled = [Global].Layout.HasPower And Not [Global].Layout.TimeTable.IsRunning
        ToolBarSystemStopClock.Enabled = [Global].Layout.HasPower And [Global].Layout.TimeTable.IsRunning

        ' Drawing tools are hidden while power is on, matching the Run mode and [Read Only] shown
        ' in the title bar.
        ToolBarToolsPointer.Visible = Not [Global].Layout.HasPower
        ToolBarToolsTrack.Visible = Not [Global].Layout.HasPower
        ToolBarToolsBuilding.Visible = Not [Global].Layout.HasPower
        ToolBarToolsRoads.Visible = Not [Global].Layout.HasPower
        ToolBarToolsCars.Visible = Not [Global].Layout.HasPower
        ToolBarToolsWater.Visible = Not [Global].Layout.HasPower
        ToolBarToolsDeepWater.Visible = Not [Global].Layout.HasPower
        ToolBarToolsTrees.Visible = Not [Global].Layout.HasPower
        ToolBarToolsLabels.Visible = Not [Global].Layout.HasPower
        ToolBarToolsBulldozer.Visible = Not [Global].Layout.HasPower

        ToolBarToolsPointer.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.POINTER)
        ToolBarToolsTrack.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TRACK)
        ToolBarToolsBuilding.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BUILDING)
        ToolBarToolsRoads.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.ROADS)
        ToolBarToolsCars.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.CARS)
        ToolBarToolsWater.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.WATER)
        ToolBarToolsDeepWater.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.DEEP_WATER)
        ToolBarToolsTrees.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TREES)
        ToolBarToolsLabels.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.LABELS)
        ToolBarToolsBulldozer.Pushed = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BULLDOZER)

    End Sub
    'When title bar is updating, check to see if communication with the controller has been established
    'Check to see if power is on, check to see if a file has been opened and create a title bar
    Public Sub UpdateTitleBar()
        ' The title reads, for example, "Train Trek Layout Simulation [Simulator] [Design] -
        ' layout.xml*", or "... [Controller] [Run] - layout.xml [Read Only]" when powered.
        Dim title As String = APPLICATION_NAME
        If Not [Global].DataLink.IsConnected Then
            title += " [Simulator]"
        Else
            title += " [Controller]"
        End If
        If Not [Global].Layout.HasPower Then
            title += " [Design] - "
        Else
            title += " [Run] - "
        End If
        ' A Nothing file name means the layout has never been saved; OnFileSave then goes through
        ' Save As.
        If mFileName Is Nothing Then
            title += "Untitled"
        Else
            title += Path.GetFileName(mFileName)
        End If
        If [Global].Layout.Dirty Then
            title += "*"
        End If
        If [Global].Layout.HasPower Then
            title += " [Read Only]"
        End If
        Me.Text = title
    End Sub
#End Region

#Region " Subroutines: Dialog Boxes "

    'Form for setting up Layout Simulation Properties
    Private Sub OnSystemProperties()
        Dim systemproperties As New SystemProperties
        systemproperties.ShowDialog()
    End Sub

    'Form for viewing the Track Throttle
    Private Sub OnViewThrottle()
        ' Visible is used as the toggle state, and the View menu reads the same property to check
        ' its item.
        If mThrottleForm.Visible Then
            mThrottleForm.Hide()
        Else
            mThrottleForm.Show()
        End If

    End Sub

    'Form for viewing the Trains Time Tables
    Private Sub OnViewTimeTable()
        If mTimeTableForm.Visible Then
            mTimeTableForm.Hide()
        Else
            mTimeTableForm.Show()
        End If

    End Sub

    'Form for viewing the Information provided under the About Information
    Private Sub OnHelpAbout()
        Dim dialog As New AboutBox
        dialog.ShowDialog(Me)

    End Sub
#End Region 'About Train Trek

#Region " Subroutines: File Menu Path"

    Private Sub OnFileNew()
        If Not SaveChanges() Then
            Exit Sub
        End If
        mTileMap.NewFile()
        ' Zoom 2 and zero scroll positions match the designer defaults for a fresh view.
        mTileMapView.Zoom = 2
        mTileMapView.mHScroll.Value = 0
        mTileMapView.mVScroll.Value = 0
        mTileMap.NewFile()
        mFileName = Nothing
        mTimeTableForm.RefreshEvents()
        Refresh()
    End Sub

    Private Sub OnFileOpen()
        If Not SaveChanges() Then
            Exit Sub
        End If

        If mOpenFileDialog.ShowDialog() = DialogResult.OK Then
            LoadFile(mOpenFileDialog.FileName)
        End If

    End Sub

    Private Sub OnFileSave()
        ' An untitled layout has no path to save to, so the user is asked for one.
        If mFileName Is Nothing Then
            OnFileSaveAs()
        Else
            ' Saving re-adds the file to the recent list so it moves to the top.
            mTileMap.SaveFile(mFileName)
            [Global].AddMRU(mFileName)
        End If
    End Sub

    Private Sub OnFileSaveAs()
        If mSaveFileDialog.ShowDialog() = DialogResult.OK Then
            ' The name is stored before saving, so later Save calls write to this file without
            ' asking again.
            mFileName = mSaveFileDialog.FileName
            mTileMap.SaveFile(mFileName)
            [Global].AddMRU(mFileName)
        End If
    End Sub

    ''' <summary>
    ''' No save prompt is shown here; every caller runs SaveChanges before calling LoadFile.
    ''' </summary>
    Private Sub LoadFile(ByVal filename As String)
        mFileName = filename
        mTileMap.LoadFile(mFileName)
        'forces the zoom  to update
        mTileMapView.Zoom = mTileMapView.Zoom
        ' The time table window is refreshed so it shows the events of the newly loaded layout.
        mTimeTableForm.RefreshEvents()
        OnViewZoomToFit()

        [Global].AddMRU(mFileName)

    End Sub

    Private Sub OnFileExit()
        If Not SaveChanges() Then
            Exit Sub
        End If
        ' End skips the Closing handler, so the controller link is dropped here.
        [Global].DataLink.Disconnect()
        End
    End Sub
#End Region

#Region " Subroutines: Edit Menu Path"

    'Reverts the last change if Ctrl+Z or the undo field is selected
    Private Sub OnEditUndo()
        ' Undo is ignored when the map reports nothing to undo, so the shortcut is harmless on an
        ' empty history.
        If mTileMap.CanUndo() Then
            mTileMap.Undo()
            Refresh()
            ' The time table window is refreshed too, so it matches the layout after the undo.
            mTimeTableForm.RefreshEvents()
        End If
    End Sub

    'Reapplies the last undone change if Ctrl+Y or the redo field is selected
    Private Sub OnEditRedo()
        If mTileMap.CanRedo() Then
            mTileMap.Redo()
            Refresh()
            ' The time table window is refreshed too, so it matches the layout after the redo.
            mTimeTableForm.RefreshEvents()
        End If
    End Sub

#End Region

#Region " Subroutines: Tool Menu Path"

    'Pointer tool used under edit path, in tool menu box select pointer
    Private Sub OnToolsPointer()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.POINTER
        UpdateAll()
    End Sub

    'Under the edit path you select the Tools menu and then use the track tool.
    Private Sub OnToolsTrack()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TRACK
        UpdateAll()
    End Sub

    'Under the edit path you select the Tools menu and then use the building tool
    Private Sub OnToolsBuilding()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BUILDING
        UpdateAll()
    End Sub

    'Under the edit path you select the tools menu and then use the roads tool
    Private Sub OnToolsRoads()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.ROADS
        UpdateAll()
    End Sub

    'Under the edit path you select the tools menu and then use the car tool
    Private Sub OnToolsCars()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.CARS
        UpdateAll()
    End Sub

    'Under the edit path you select the tool menu and then use the water tool
    Private Sub OnToolsWater()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.WATER
        UpdateAll()
    End Sub

    'Selects the deepwater tool
    Private Sub OnToolsDeepWater()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.DEEP_WATER
        UpdateAll()
    End Sub

    'Under the edit path you select the tool menu and then use the trees tool
    Private Sub OnToolsTrees()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TREES
        UpdateAll()
    End Sub

    'Under the edit path you select the tool menu and then use the label tool
    Private Sub OnToolsLabels()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.LABELS
        UpdateAll()
    End Sub

    'Under the edit path you select the tool menu and then use the bulldozer tool
    Private Sub OnToolsBulldozer()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BULLDOZER
        UpdateAll()
    End Sub
#End Region

#Region " Subroutines: Main View Path "

    'View Menu within the main window, next select Zoom
    'Useful for zooming to a particular area within the tile map view
    Private Sub OnViewZoom1()
        mTileMapView.Zoom = 1
        Refresh()
        UpdateAll()
    End Sub

    'View Menu within the main window, next select Zoom
    'Useful for zooming to a particular area within the tile map view
    Private Sub OnViewZoom2()
        mTileMapView.Zoom = 2
        Refresh()
        UpdateAll()
    End Sub

    'View Menu within the main window, next select Zoom
    'Useful for zooming to a particular area within the tile map view
    Private Sub OnViewZoom3()
        mTileMapView.Zoom = 3
        Refresh()
        UpdateAll()
    End Sub

    'View Menu within the main window, next select Zoom
    'Zooms the current tile map view to the area that contains all the tiles
    Private Sub OnViewZoomToFit()
        mTileMapView.ZoomToFit()
        Refresh()
        UpdateAll()
    End Sub

    'Zooms in by .5 for each step, up to 3X
    Private Sub OnViewZoomIn()
        ' Zoom steps by 0.5 and is clamped to 3. For example, a zoom of 2.75 steps to 3.25 and is
        ' held at 3. The toolbar disables Zoom In at 3.
        Dim zoom As Double = mTileMapView.Zoom
        If zoom < 3 Then
            zoom += 0.5
            If zoom > 3 Then
                zoom = 3
            End If
            mTileMapView.Zoom = zoom
            Refresh()
            UpdateAll()
        End If

    End Sub

    'Zooms out by .5 for each step, down to 1X
    Private Sub OnViewZoomOut()
        ' Zoom steps down by 0.5 and is clamped to 1. For example, 1.25 steps to 0.75 and is held
        ' at 1. Zoom Out is disabled at 1.
        Dim zoom As Double = mTileMapView.Zoom
        If zoom > 1 Then
            zoom -= 0.5
            If zoom < 1 Then
                zoom = 1
            End If
            mTileMapView.Zoom = zoom
            Refresh()
            UpdateAll()
        End If

    End Sub

    'View Menu within the main window, next select gridview to turn on the grid view
    'Gridview is selected to show the squares of the current tile area.
    Private Sub OnViewGrid()
        mTileMapView.ViewGrid = Not mTileMapView.ViewGrid   'Toggles the grid on and off
        Refresh()
        UpdateAll()
    End Sub

    'View Menu within the main window, next select address view to turn on ADDRESS view
    'The addressview is used to show the grid addresses for all the tiles in a given area
    'The address view is toggled on and off by assigning the current address view (true or false) to its opposite
    Private Sub OnViewAddress()
        mTileMapView.mViewAddress = Not mTileMapView.mViewAddress   'Toggles the address view on and off
        Refresh()
        UpdateAll()
    End Sub
#End Region

#Region " Subroutines: System Menu Path "

    'System Connect starts the DataLink communication with the controller
    Private Sub OnSystemConnect()
        [Global].DataLink.Connect()
        UpdateAll()
    End Sub

    'System Disconnect ends the DataLink communication with the controller
    Private Sub OnSystemDisconnect()
        [Global].DataLink.Disconnect()
        UpdateAll()
    End Sub

    'System SystemToggleConnection, when clicked sets the connection either on or of
    Private Sub OnSystemToggleConnection()
        If Not [Global].DataLink.IsConnected Then
            [Global].DataLink.Connect()
        Else
            [Global].DataLink.Disconnect()
        End If
        UpdateAll()
    End Sub

    'SystemPowerOn, turns the layout power on
    'The current tool is set back to the pointer tool
    Private Sub OnSystemPowerOn()
        [Global].Layout.PowerOn()
        ' Power on and power off both reset the tool to the pointer, so no drawing tool stays
        ' active while its button is hidden.
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.POINTER
        UpdateAll()
    End Sub

    'SystemPowerOff, turns the layout power off
    'The current tool is set back to the pointer tool
    Private Sub OnSystemPowerOff()
        [Global].Layout.PowerOff()
        mTileMapView.DragMode = TileMapView.DRAGMODEENUM.POINTER
        UpdateAll()
    End Sub

    'SystemTogglePower, sets the power either on or off
    Private Sub OnSystemTogglePower()
        If Not [Global].Layout.HasPower Then
            OnSystemPowerOn()
        Else
            OnSystemPowerOff()
        End If
    End Sub

    'StartClock begins running the time table clock
    Private Sub OnSystemStartClock()
        [Global].Layout.TimeTable.StartClock()
        UpdateAll()
    End Sub

    'StopClock, ends the time table clock running operation
    Private Sub OnSystemStopClock()
        [Global].Layout.TimeTable.StopClock()
        UpdateAll()
    End Sub

#End Region

#Region " Subroutines: Toolbar Path "

    'The toolbar is used as a shortcut to the other command items under the MenuItems

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' The index of the clicked button is compared with TOOLBAR_BUTTONS, so this only works
        ' while the enum and the designer's button order agree. Separator indices (3, 9, 14, 25,
        ' 28) have no case and fall through.
        Select Case Me.ToolBar1.Buttons.IndexOf(e.Button)

            Case TOOLBAR_BUTTONS.FILE_NEW
                OnFileNew()
            Case TOOLBAR_BUTTONS.FILE_OPEN
                OnFileOpen()
            Case TOOLBAR_BUTTONS.FILE_SAVE
                OnFileSave()

            Case TOOLBAR_BUTTONS.TOOLS_POINTER
                OnToolsPointer()
            Case TOOLBAR_BUTTONS.TOOLS_TRACK
                OnToolsTrack()
            Case TOOLBAR_BUTTONS.TOOLS_BUILDING
                OnToolsBuilding()
            Case TOOLBAR_BUTTONS.TOOLS_ROADS
                OnToolsRoads()
            Case TOOLBAR_BUTTONS.TOOLS_CARS
                OnToolsCars()
            Case TOOLBAR_BUTTONS.TOOLS_WATER
                OnToolsWater()
            Case TOOLBAR_BUTTONS.TOOLS_DEEP_WATER
                OnToolsDeepWater()

            Case TOOLBAR_BUTTONS.TOOLS_TREES
                OnToolsTrees()
            Case TOOLBAR_BUTTONS.TOOLS_LABELS
                OnToolsLabels()
            Case TOOLBAR_BUTTONS.TOOLS_BULLDOZER
                OnToolsBulldozer()

            Case TOOLBAR_BUTTONS.VIEW_GRID
                OnViewGrid()
            Case TOOLBAR_BUTTONS.VIEW_ADDRESS
                OnViewAddress()
            Case TOOLBAR_BUTTONS.VIEW_ZOOM_IN
                OnViewZoomIn()
            Case TOOLBAR_BUTTONS.VIEW_ZOOM_OUT
                OnViewZoomOut()
            Case TOOLBAR_BUTTONS.VIEW_ZOOM_FIT
                OnViewZoomToFit()

            Case TOOLBAR_BUTTONS.SYSTEM_TOGGLE_CONNECTION
                OnSystemToggleConnection()

            Case TOOLBAR_BUTTONS.SYSTEM_TOGGLE_POWER
                OnSystemTogglePower()
            Case TOOLBAR_BUTTONS.SYSTEM_START_CLOCK
                OnSystemStartClock()
            Case TOOLBAR_BUTTONS.SYSTEM_STOP_CLOCK
                OnSystemStopClock()
            Case TOOLBAR_BUTTONS.SYSTEM_VIEW_THROTTLE
                OnViewThrottle()
            Case TOOLBAR_BUTTONS.SYSTEM_VIEW_TIME_TABLE
                OnViewTimeTable()
            Case TOOLBAR_BUTTONS.SYSTEM_VIEW_LIVEUPDATE
                Dim dialog As New LiveUpdate
                dialog.ShowDialog()

            Case TOOLBAR_BUTTONS.SYSTEM_VIEW_HELP
                Try
                    Dim proc As New System.Diagnostics.Process
                    ' The relative path resolves against the current working directory, and the
                    ' shell opens the file with its associated program. If it is not found, the
                    ' catch shows a message instead of failing.
                    proc.StartInfo.FileName = "docs/HelpMain.htm"
                    proc.StartInfo.Verb = "Open"
                    proc.Start()
                Catch ex As Exception
                    MessageBox.Show("Could not locate ""docs/HelpMain.htm""", "Train Trek LS")
                End Try


        End Select

        ' This runs after every toolbar click, whichever button was pressed. The building palette
        ' stays open only while the building tool is the active drag mode and hides as soon as any
        ' other tool is chosen.
        If (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BUILDING) Then
            mBuildingPalette.Show()
        Else
            mBuildingPalette.Hide()
        End If


    End Sub


#End Region

#Region " MenuItem Handlers "

    Private Sub MenuItemFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileNew.Click
        OnFileNew()
    End Sub

    Private Sub MenuItemFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileOpen.Click
        OnFileOpen()
    End Sub

    Private Sub MenuItemFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileSave.Click
        OnFileSave()
    End Sub

    Private Sub MenuItemFileSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileSaveAs.Click
        OnFileSaveAs()
    End Sub

    Private Sub MenuItemFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFileExit.Click
        OnFileExit()
    End Sub

    Private Sub MenuItemEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEditUndo.Click
        OnEditUndo()
    End Sub

    Private Sub MenuItemEditRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEditRedo.Click
        OnEditRedo()
    End Sub

    Private Sub MenuItemToolsPointer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsPointer.Click
        OnToolsPointer()
    End Sub

    Private Sub MenuItemToolsTrack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsTrack.Click
        OnToolsTrack()
    End Sub

    Private Sub MenuItemToolsBuilding_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsBuilding.Click
        OnToolsBuilding()
    End Sub

    Private Sub MenuItemToolsRoads_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsRoads.Click
        OnToolsRoads()
    End Sub

    Private Sub MenuItemToolsCars_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsCars.Click
        OnToolsCars()
    End Sub

    Private Sub MenuItemToolsWater_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsWater.Click
        OnToolsWater()
    End Sub

    Private Sub MenuItemToolsTrees_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsTrees.Click
        OnToolsTrees()
    End Sub

    Private Sub MenuItemToolsLabels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsLabels.Click
        OnToolsLabels()
    End Sub

    Private Sub MenuItemToolsBulldozer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToolsBulldozer.Click
        OnToolsBulldozer()
    End Sub

    Private Sub MenuItemViewGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewGrid.Click
        OnViewGrid()
    End Sub

    Private Sub MenuItemViewAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewAddress.Click
        OnViewAddress()
    End Sub

    Private Sub MenuItemViewThrottle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemViewThrottle.Click
        OnViewThrottle()
    End Sub

    Private Sub MenuItemViewTimeTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewTimeTable.Click
        OnViewTimeTable()
    End Sub

    Private Sub MenuItemViewZoom1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewZoom1.Click
        OnViewZoom1()
    End Sub

    Private Sub MenuItemViewZoom2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewZoom2.Click
        OnViewZoom2()
    End Sub

    Private Sub MenuItemViewZoom3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewZoom3.Click
        OnViewZoom3()
    End Sub

    Private Sub MenuItemSystemConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemConnect.Click
        OnSystemConnect()

    End Sub

    Private Sub MenuItemSystemDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemDisconnect.Click
        OnSystemDisconnect()
    End Sub

    Private Sub MenuItemSystemPowerOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemPowerOn.Click
        OnSystemPowerOn()

    End Sub

    Private Sub MenuItemSystemPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemPowerOff.Click
        OnSystemPowerOff()

    End Sub

    Private Sub MenuItemSystemStartClock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemStartClock.Click
        OnSystemStartClock()

    End Sub

    Private Sub MenuItemSystemStopClock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemStopClock.Click
        OnSystemStopClock()

    End Sub

    Private Sub MenuItemSystemProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSystemProperties.Click
        OnSystemProperties()

    End Sub

    Private Sub MenuItemHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelpAbout.Click
        OnHelpAbout()
    End Sub

    'Enable controls when accessed from drop down menu's and toolbars
    Private Sub MenuItemEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemEdit.Popup
        MenuItemEditUndo.Enabled = mTileMap.CanUndo()
        MenuItemEditRedo.Enabled = mTileMap.CanRedo()
        ' The whole Tools submenu is enabled or disabled according to what the tile map view
        ' reports.
        MenuItemEditTools.Enabled = mTileMapView.EditToolsEnabled()
    End Sub

    Private Sub MenuItemEditTools_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemEditTools.Popup
        MenuItemToolsPointer.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.POINTER)
        MenuItemToolsTrack.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TRACK)
        MenuItemToolsBuilding.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BUILDING)
        MenuItemToolsRoads.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.ROADS)
        MenuItemToolsCars.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.CARS)
        MenuItemToolsWater.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.WATER)
        MenuItemToolsTrees.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.TREES)
        MenuItemToolsLabels.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.LABELS)
        MenuItemToolsBulldozer.Checked = (mTileMapView.DragMode = TileMapView.DRAGMODEENUM.BULLDOZER)
    End Sub

    Private Sub MenuItemView_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemView.Popup
        MenuItemViewGrid.Checked = mTileMapView.ViewGrid
        MenuItemViewAddress.Checked = mTileMapView.mViewAddress

        MenuItemViewThrottle.Checked = mThrottleForm.Visible
        MenuItemViewTimeTable.Checked = mTimeTableForm.Visible

        ' These are exact comparisons, so after half-step zooming (1.5, 2.5) none of the three
        ' zoom items is checked.
        MenuItemViewZoom1.Checked = (mTileMapView.Zoom = 1)
        MenuItemViewZoom2.Checked = (mTileMapView.Zoom = 2)
        MenuItemViewZoom3.Checked = (mTileMapView.Zoom = 3)
    End Sub

    Private Sub MenuItemSystem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemSystem.Popup
        MenuItemSystemConnect.Enabled = Not [Global].DataLink.IsConnected
        MenuItemSystemDisconnect.Enabled = [Global].DataLink.IsConnected
        MenuItemSystemPowerOn.Enabled = Not [Global].Layout.HasPower
        MenuItemSystemPowerOff.Enabled = [Global].Layout.HasPower
        MenuItemSystemStartClock.Enabled = [Global].Layout.HasPower And Not [Global].Layout.TimeTable.IsRunning
        MenuItemSystemStopClock.Enabled = [Global].Layout.HasPower And [Global].Layout.TimeTable.IsRunning
    End Sub

    Private Sub MenuItemFile_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFile.Popup
        ' Recent Files is enabled only when slot 0 holds a file, since the list is filled from
        ' slot 0 up.
        MenuItemFileMRU.Enabled = ([Global].GetMRU(0) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Only paths with a drive letter and at least three separators are shortened; UNC paths and
    ''' short paths come back unchanged. For example, "C:\a\b\c\d\file.xml" has the colon at 1 and
    ''' walks back three separators to index 6, giving "C:\" + "..." + "\c\d\file.xml".
    ''' "C:\a\file.xml" is too short and stays as it is.
    ''' </summary>
    Private Function AbbreviatedFileName(ByVal s As String) As String
        ' Abbreviate the full file name s to:
        ' drive:\parent\child\...\parent\child

        Dim colon As Integer = s.IndexOf(Path.VolumeSeparatorChar)
        If (colon > 0) Then
            Dim i As Integer = s.LastIndexOf(Path.DirectorySeparatorChar)
            If (i > 0) Then i = s.LastIndexOf(Path.DirectorySeparatorChar, i - 1)
            If (i > 0) Then i = s.LastIndexOf(Path.DirectorySeparatorChar, i - 1)
            ' i must lie past the root separator, otherwise the "..." would replace nothing and
            ' the path is left alone.
            If (i > 0 AndAlso i > colon + 1) Then
                s = s.Substring(0, colon + 2) + "..." + s.Substring(i)
            End If
        End If

        Return s
    End Function

    Private Sub MenuItemFileMRU_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileMRU.Popup
        ' Set each of the ten menu entries to show ten most recently used (MRU) files.
        Dim mruMenu As MenuItem = sender
        ' All ten entries are hidden first so that slots from a longer earlier list do not stay
        ' visible.
        For mru As Integer = 0 To 9
            mruMenu.MenuItems(mru).Visible = False
        Next

        For mru As Integer = 0 To 9
            Dim filename As String = [Global].GetMRU(mru)
            ' The list is read in slot order and stops at the first empty slot, so entries after a
            ' gap are never shown.
            If (filename Is Nothing) Then Exit Sub
            ' The "&" before the slot number makes keys 0 to 9 the menu accelerators.
            mruMenu.MenuItems(mru).Text = "&" + mru.ToString() + " " + AbbreviatedFileName(filename)
            mruMenu.MenuItems(mru).Visible = True
        Next
    End Sub

    Private Sub MenuItemFileMRU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFileMRU0.Click, MenuItemFileMRU1.Click, _
        MenuItemFileMRU2.Click, MenuItemFileMRU3.Click, MenuItemFileMRU4.Click, MenuItemFileMRU5.Click, MenuItemFileMRU6.Click, MenuItemFileMRU7.Click, _
        MenuItemFileMRU8.Click, MenuItemFileMRU9.Click
        ' Open the file that was clicked in the MenuItem.
        Dim clickedItem As MenuItem = sender
        ' Index is the position in the Recent Files submenu, which equals the MRU slot because the
        ' items are added in order 0 to 9.
        Dim mru As Integer = clickedItem.Index
        Dim filename As String = [Global].GetMRU(mru)
        If (filename Is Nothing) Then Exit Sub
        ' The empty-slot check comes before the save prompt, so clicking an empty entry never asks
        ' about saving.
        If Not SaveChanges() Then Exit Sub
        LoadFile(filename)
    End Sub

    Private Sub MenuItemViewZoomToFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemViewZoomToFit.Click
        OnViewZoomToFit()
    End Sub

    'Open the HTML help file
    Private Sub MenuItemHelpTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelpTopics.Click

        Try
            Dim proc = New System.Diagnostics.Process()
            proc.StartInfo.FileName = "docs/HelpMain.htm"
            proc.StartInfo.Verb = "Open"
            proc.Start()
        Catch ex As Exception
            MessageBox.Show("Could not locate ""docs/HelpMain.htm""", "Train Trek LS")
        End Try

    End Sub

    Private Sub MenuItemHelpUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelpUpdate.Click
        Dim dialog As New LiveUpdate
        dialog.ShowDialog()
    End Sub

    Private Sub MenuItemFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFilePrint.Click
        Dim dialog As New PrintDialog
        dialog.Document = mPrintDocument
        ' A preview leaves its own controller in the shared document; give it the printer's.
        mPrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController()
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' Print raises PrintPage once per page. The handler never sets HasMorePages, so
                ' the view prints on a single page.
                mPrintDocument.Print()
            Catch ex As Exception
                MessageBox.Show("Error: " + ex.Message, "Train Trek LS")
            End Try
        End If
    End Sub

    ' Print the view!
    Private Sub mPrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles mPrintDocument.PrintPage
        ' The view is drawn inside the page margins set through Page Setup.
        mTileMapView.Print(e.Graphics, e.MarginBounds)
    End Sub

    Private Sub MenuItemFilePageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFilePageSetup.Click
        Dim dialog = New PageSetupDialog()
        dialog.Document = Me.mPrintDocument
        dialog.ShowDialog()
    End Sub

    Private Sub MenuItemFilePrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFilePrintPreview.Click
        Dim dialog As New PrintPreviewDialog
        dialog.Document = mPrintDocument
        ' The preview puts its controller in only when the one from a print is not there.
        mPrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController()
        dialog.WindowState = FormWindowState.Maximized
        dialog.ShowDialog()
    End Sub

    ' Sometimes resizing and minimizing leave the toolbar disabled
    ' so we work around the problem here. Not 100% successful.
    Dim oldWindowState As FormWindowState = FormWindowState.Minimized
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.oldWindowState = System.Windows.Forms.FormWindowState.Minimized) Then
            ToolBar1.Hide()
            ToolBar1.Show()
        End If
        ' The last state is remembered, so the toolbar hide/show runs only on the first resize
        ' after leaving the minimized state. Because the start value is Minimized, it also runs on
        ' the very first resize.
        Me.oldWindowState = Me.WindowState
    End Sub


#End Region

End Class

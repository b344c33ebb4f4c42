Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuItemFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemView As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewGrid As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToolsTrack As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToolsTrees As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToolsBulldozer As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToolsPointer As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewThrottle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewZoom1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewZoom2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewZoom3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewTimeTable As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Public WithEvents mStatusBarPanelTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents mStatusBarPanelLink As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mStatusBarPanelMain As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItemEditTools As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarToolsPointer As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarToolsTrack As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarToolsTrees As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarToolsBulldozer As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarViewGrid As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarViewZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileSeperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarViewZoomOut As System.Windows.Forms.ToolBarButton
    Friend WithEvents mTileMapView As tilemapview
    Friend WithEvents ToolBarViewSeperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarFileOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemDisconnect As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemPowerOn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemPowerOff As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemStartClock As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemStopClock As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemConnect As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSystemTogglePower As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarSystemToggleConnection As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarSystemSeperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemSystem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSystemProperties As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarSystemStopClock As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarSystemStartClock As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemViewAddress As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarViewAddress As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarToolsWater As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemToolsWater As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFileMRU As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemViewZoomToFit As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarToolsBuilding As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemToolsBuilding As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarViewZoomFit As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarToolsRoads As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemToolsRoads As System.Windows.Forms.MenuItem
    Friend WithEvents mStatusBarPanelTile As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolBarToolsDeepWater As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelpTopics As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelpUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarToolsLabels As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemToolsLabels As System.Windows.Forms.MenuItem
    Friend WithEvents mStatusBarPanelPower As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItemFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFilePageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFilePrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mPrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents ToolBarToolsCars As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItemToolsCars As System.Windows.Forms.MenuItem
    Friend WithEvents mMainGuiTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarThrottle As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarTimeTable As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarLiveUpdate As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarHelp As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemFile = New System.Windows.Forms.MenuItem
        Me.MenuItemFileNew = New System.Windows.Forms.MenuItem
        Me.MenuItemFileOpen = New System.Windows.Forms.MenuItem
        Me.MenuItemFileSave = New System.Windows.Forms.MenuItem
        Me.MenuItemFileSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItemFilePageSetup = New System.Windows.Forms.MenuItem
        Me.MenuItemFilePrint = New System.Windows.Forms.MenuItem
        Me.MenuItemFilePrintPreview = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU0 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU1 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU2 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU3 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU4 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU5 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU6 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU7 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU8 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileMRU9 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItemFileExit = New System.Windows.Forms.MenuItem
        Me.MenuItemEdit = New System.Windows.Forms.MenuItem
        Me.MenuItemEditUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemEditRedo = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditTools = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsPointer = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsTrack = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsBuilding = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsRoads = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsCars = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsWater = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsTrees = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsLabels = New System.Windows.Forms.MenuItem
        Me.MenuItemToolsBulldozer = New System.Windows.Forms.MenuItem
        Me.MenuItemView = New System.Windows.Forms.MenuItem
        Me.MenuItemViewThrottle = New System.Windows.Forms.MenuItem
        Me.MenuItemViewTimeTable = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItemViewGrid = New System.Windows.Forms.MenuItem
        Me.MenuItemViewAddress = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItemViewZoom1 = New System.Windows.Forms.MenuItem
        Me.MenuItemViewZoom2 = New System.Windows.Forms.MenuItem
        Me.MenuItemViewZoom3 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItemViewZoomToFit = New System.Windows.Forms.MenuItem
        Me.MenuItemSystem = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemConnect = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemDisconnect = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemPowerOn = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemPowerOff = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemStartClock = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemStopClock = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItemSystemProperties = New System.Windows.Forms.MenuItem
        Me.MenuItemHelp = New System.Windows.Forms.MenuItem
        Me.MenuItemHelpTopics = New System.Windows.Forms.MenuItem
        Me.MenuItemHelpUpdate = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItemHelpAbout = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.mTileMapView = New tilemapview
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.mStatusBarPanelMain = New System.Windows.Forms.StatusBarPanel
        Me.mStatusBarPanelLink = New System.Windows.Forms.StatusBarPanel
        Me.mStatusBarPanelPower = New System.Windows.Forms.StatusBarPanel
        Me.mStatusBarPanelTime = New System.Windows.Forms.StatusBarPanel
        Me.mStatusBarPanelTile = New System.Windows.Forms.StatusBarPanel
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarFileNew = New System.Windows.Forms.ToolBarButton
        Me.ToolBarFileOpen = New System.Windows.Forms.ToolBarButton
        Me.ToolBarFileSave = New System.Windows.Forms.ToolBarButton
        Me.ToolBarFileSeperator = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewGrid = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewAddress = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewZoomIn = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewZoomOut = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewZoomFit = New System.Windows.Forms.ToolBarButton
        Me.ToolBarViewSeperator = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSystemToggleConnection = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSystemTogglePower = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSystemStartClock = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSystemStopClock = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSystemSeperator = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsPointer = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsTrack = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsBuilding = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsRoads = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsCars = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsWater = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsDeepWater = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsTrees = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsLabels = New System.Windows.Forms.ToolBarButton
        Me.ToolBarToolsBulldozer = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarThrottle = New System.Windows.Forms.ToolBarButton
        Me.ToolBarTimeTable = New System.Windows.Forms.ToolBarButton
        Me.ToolBarSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.mOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.mSaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.mMainGuiTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mPrintDocument = New System.Drawing.Printing.PrintDocument
        Me.ToolBarLiveUpdate = New System.Windows.Forms.ToolBarButton
        Me.ToolBarHelp = New System.Windows.Forms.ToolBarButton
        Me.Panel1.SuspendLayout()
        CType(Me.mStatusBarPanelMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mStatusBarPanelLink, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mStatusBarPanelPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mStatusBarPanelTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mStatusBarPanelTile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemFile, Me.MenuItemEdit, Me.MenuItemView, Me.MenuItemSystem, Me.MenuItemHelp})
        '
        'MenuItemFile
        '
        Me.MenuItemFile.Index = 0
        Me.MenuItemFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemFileNew, Me.MenuItemFileOpen, Me.MenuItemFileSave, Me.MenuItemFileSaveAs, Me.MenuItem2, Me.MenuItemFilePageSetup, Me.MenuItemFilePrint, Me.MenuItemFilePrintPreview, Me.MenuItem1, Me.MenuItemFileMRU, Me.MenuItem4, Me.MenuItemFileExit})
        Me.MenuItemFile.Text = "&File"
        '
        'MenuItemFileNew
        '
        Me.MenuItemFileNew.Index = 0
        Me.MenuItemFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MenuItemFileNew.Text = "&New"
        '
        'MenuItemFileOpen
        '
        Me.MenuItemFileOpen.Index = 1
        Me.MenuItemFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MenuItemFileOpen.Text = "&Open..."
        '
        'MenuItemFileSave
        '
        Me.MenuItemFileSave.Index = 2
        Me.MenuItemFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MenuItemFileSave.Text = "&Save"
        '
        'MenuItemFileSaveAs
        '
        Me.MenuItemFileSaveAs.Index = 3
        Me.MenuItemFileSaveAs.Text = "Save &As..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'MenuItemFilePageSetup
        '
        Me.MenuItemFilePageSetup.Index = 5
        Me.MenuItemFilePageSetup.Text = "Page Set&up..."
        '
        'MenuItemFilePrint
        '
        Me.MenuItemFilePrint.Index = 6
        Me.MenuItemFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MenuItemFilePrint.Text = "&Print..."
        '
        'MenuItemFilePrintPreview
        '
        Me.MenuItemFilePrintPreview.Index = 7
        Me.MenuItemFilePrintPreview.Text = "Print Pre&view..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 8
        Me.MenuItem1.Text = "-"
        '
        'MenuItemFileMRU
        '
        Me.MenuItemFileMRU.Index = 9
        Me.MenuItemFileMRU.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemFileMRU0, Me.MenuItemFileMRU1, Me.MenuItemFileMRU2, Me.MenuItemFileMRU3, Me.MenuItemFileMRU4, Me.MenuItemFileMRU5, Me.MenuItemFileMRU6, Me.MenuItemFileMRU7, Me.MenuItemFileMRU8, Me.MenuItemFileMRU9})
        Me.MenuItemFileMRU.Text = "Recent &Files"
        '
        'MenuItemFileMRU0
        '
        Me.MenuItemFileMRU0.Index = 0
        Me.MenuItemFileMRU0.Text = "&0 MRU0"
        '
        'MenuItemFileMRU1
        '
        Me.MenuItemFileMRU1.Index = 1
        Me.MenuItemFileMRU1.Text = "&1 MRU1"
        '
        'MenuItemFileMRU2
        '
        Me.MenuItemFileMRU2.Index = 2
        Me.MenuItemFileMRU2.Text = "&2 MRU2"
        '
        'MenuItemFileMRU3
        '
        Me.MenuItemFileMRU3.Index = 3
        Me.MenuItemFileMRU3.Text = "&3 MRU3"
        '
        'MenuItemFileMRU4
        '
        Me.MenuItemFileMRU4.Index = 4
        Me.MenuItemFileMRU4.Text = "&4 MRU4"
        '
        'MenuItemFileMRU5
        '
        Me.MenuItemFileMRU5.Index = 5
        Me.MenuItemFileMRU5.Text = "&5 MRU5"
        '
        'MenuItemFileMRU6
        '
        Me.MenuItemFileMRU6.Index = 6
        Me.MenuItemFileMRU6.Text = "&6 MRU6"
        '
        'MenuItemFileMRU7
        '
        Me.MenuItemFileMRU7.Index = 7
        Me.MenuItemFileMRU7.Text = "&7 MRU7"
        '
        'MenuItemFileMRU8
        '
        Me.MenuItemFileMRU8.Index = 8
        Me.MenuItemFileMRU8.Text = "&8 MRU8"
        '
        'MenuItemFileMRU9
        '
        Me.MenuItemFileMRU9.Index = 9
        Me.MenuItemFileMRU9.Text = "&9 MRU9"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 10
        Me.MenuItem4.Text = "-"
        '
        'MenuItemFileExit
        '
        Me.MenuItemFileExit.Index = 11
        Me.MenuItemFileExit.Text = "E&xit"
        '
        'MenuItemEdit
        '
        Me.MenuItemEdit.Index = 1
        Me.MenuItemEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemEditUndo, Me.MenuItemEditRedo, Me.MenuItem7, Me.MenuItemEditTools})
        Me.MenuItemEdit.Text = "&Edit"
        '
        'MenuItemEditUndo
        '
        Me.MenuItemEditUndo.Enabled = False
        Me.MenuItemEditUndo.Index = 0
        Me.MenuItemEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.MenuItemEditUndo.Text = "&Undo"
        '
        'MenuItemEditRedo
        '
        Me.MenuItemEditRedo.Enabled = False
        Me.MenuItemEditRedo.Index = 1
        Me.MenuItemEditRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.MenuItemEditRedo.Text = "&Redo"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'MenuItemEditTools
        '
        Me.MenuItemEditTools.Index = 3
        Me.MenuItemEditTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemToolsPointer, Me.MenuItemToolsTrack, Me.MenuItemToolsBuilding, Me.MenuItemToolsRoads, Me.MenuItemToolsCars, Me.MenuItemToolsWater, Me.MenuItemToolsTrees, Me.MenuItemToolsLabels, Me.MenuItemToolsBulldozer})
        Me.MenuItemEditTools.Text = "&Tools"
        '
        'MenuItemToolsPointer
        '
        Me.MenuItemToolsPointer.Index = 0
        Me.MenuItemToolsPointer.Text = "&Pointer"
        '
        'MenuItemToolsTrack
        '
        Me.MenuItemToolsTrack.Index = 1
        Me.MenuItemToolsTrack.Text = "&Track"
        '
        'MenuItemToolsBuilding
        '
        Me.MenuItemToolsBuilding.Index = 2
        Me.MenuItemToolsBuilding.Text = "Bui&lding"
        '
        'MenuItemToolsRoads
        '
        Me.MenuItemToolsRoads.Index = 3
        Me.MenuItemToolsRoads.Text = "R&oads"
        '
        'MenuItemToolsCars
        '
        Me.MenuItemToolsCars.Index = 4
        Me.MenuItemToolsCars.Text = "Cars"
        '
        'MenuItemToolsWater
        '
        Me.MenuItemToolsWater.Index = 5
        Me.MenuItemToolsWater.Text = "&Water"
        '
        'MenuItemToolsTrees
        '
        Me.MenuItemToolsTrees.Index = 6
        Me.MenuItemToolsTrees.Text = "T&rees"
        '
        'MenuItemToolsLabels
        '
        Me.MenuItemToolsLabels.Index = 7
        Me.MenuItemToolsLabels.Text = "Labels"
        '
        'MenuItemToolsBulldozer
        '
        Me.MenuItemToolsBulldozer.Index = 8
        Me.MenuItemToolsBulldozer.Text = "&Bulldozer"
        '
        'MenuItemView
        '
        Me.MenuItemView.Index = 2
        Me.MenuItemView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemViewThrottle, Me.MenuItemViewTimeTable, Me.MenuItem6, Me.MenuItemViewGrid, Me.MenuItemViewAddress, Me.MenuItem3})
        Me.MenuItemView.Text = "&View"
        '
        'MenuItemViewThrottle
        '
        Me.MenuItemViewThrottle.Index = 0
        Me.MenuItemViewThrottle.Text = "&Throttle"
        '
        'MenuItemViewTimeTable
        '
        Me.MenuItemViewTimeTable.Index = 1
        Me.MenuItemViewTimeTable.Text = "Time Ta&ble"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'MenuItemViewGrid
        '
        Me.MenuItemViewGrid.Index = 3
        Me.MenuItemViewGrid.Text = "&Grid"
        '
        'MenuItemViewAddress
        '
        Me.MenuItemViewAddress.Index = 4
        Me.MenuItemViewAddress.Text = "&Address"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemViewZoom1, Me.MenuItemViewZoom2, Me.MenuItemViewZoom3, Me.MenuItem5, Me.MenuItemViewZoomToFit})
        Me.MenuItem3.Text = "&Zoom "
        '
        'MenuItemViewZoom1
        '
        Me.MenuItemViewZoom1.Index = 0
        Me.MenuItemViewZoom1.Text = "&1X Zoom"
        '
        'MenuItemViewZoom2
        '
        Me.MenuItemViewZoom2.Index = 1
        Me.MenuItemViewZoom2.Text = "&2X Zoom"
        '
        'MenuItemViewZoom3
        '
        Me.MenuItemViewZoom3.Index = 2
        Me.MenuItemViewZoom3.Text = "&3X Zoom"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'MenuItemViewZoomToFit
        '
        Me.MenuItemViewZoomToFit.Index = 4
        Me.MenuItemViewZoomToFit.Text = "To &Fit"
        '
        'MenuItemSystem
        '
        Me.MenuItemSystem.Index = 3
        Me.MenuItemSystem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemSystemConnect, Me.MenuItemSystemDisconnect, Me.MenuItemSystemPowerOn, Me.MenuItemSystemPowerOff, Me.MenuItemSystemStartClock, Me.MenuItemSystemStopClock, Me.MenuItem9, Me.MenuItemSystemProperties})
        Me.MenuItemSystem.Text = "&System"
        '
        'MenuItemSystemConnect
        '
        Me.MenuItemSystemConnect.Index = 0
        Me.MenuItemSystemConnect.Text = "Connect"
        '
        'MenuItemSystemDisconnect
        '
        Me.MenuItemSystemDisconnect.Index = 1
        Me.MenuItemSystemDisconnect.Text = "Disconnect"
        '
        'MenuItemSystemPowerOn
        '
        Me.MenuItemSystemPowerOn.Index = 2
        Me.MenuItemSystemPowerOn.Text = "Power On"
        '
        'MenuItemSystemPowerOff
        '
        Me.MenuItemSystemPowerOff.Index = 3
        Me.MenuItemSystemPowerOff.Text = "Power Off"
        '
        'MenuItemSystemStartClock
        '
        Me.MenuItemSystemStartClock.Index = 4
        Me.MenuItemSystemStartClock.Text = "Start Clock"
        '
        'MenuItemSystemStopClock
        '
        Me.MenuItemSystemStopClock.Index = 5
        Me.MenuItemSystemStopClock.Text = "Stop Clock"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 6
        Me.MenuItem9.Text = "-"
        '
        'MenuItemSystemProperties
        '
        Me.MenuItemSystemProperties.Index = 7
        Me.MenuItemSystemProperties.Text = "&Properties..."
        '
        'MenuItemHelp
        '
        Me.MenuItemHelp.Index = 4
        Me.MenuItemHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemHelpTopics, Me.MenuItemHelpUpdate, Me.MenuItem10, Me.MenuItemHelpAbout})
        Me.MenuItemHelp.Text = "&Help"
        '
        'MenuItemHelpTopics
        '
        Me.MenuItemHelpTopics.Index = 0
        Me.MenuItemHelpTopics.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.MenuItemHelpTopics.Text = "&Help Topics"
        '
        'MenuItemHelpUpdate
        '
        Me.MenuItemHelpUpdate.Index = 1
        Me.MenuItemHelpUpdate.Text = "&Live Update..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 2
        Me.MenuItem10.Text = "-"
        '
        'MenuItemHelpAbout
        '
        Me.MenuItemHelpAbout.Index = 3
        Me.MenuItemHelpAbout.Text = "&About Train Trek Layout Simulation"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.mTileMapView)
        Me.Panel1.Location = New System.Drawing.Point(24, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 200)
        Me.Panel1.TabIndex = 0
        '
        'mTileMapView
        '
        Me.mTileMapView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mTileMapView.DragMode = tilemapview.DRAGMODEENUM.POINTER
        Me.mTileMapView.Location = New System.Drawing.Point(0, 0)
        Me.mTileMapView.Name = "mTileMapView"
        Me.mTileMapView.Size = New System.Drawing.Size(196, 196)
        Me.mTileMapView.TabIndex = 0
        Me.mTileMapView.ViewGrid = False
        Me.mTileMapView.Zoom = 2
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 577)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.mStatusBarPanelMain, Me.mStatusBarPanelLink, Me.mStatusBarPanelPower, Me.mStatusBarPanelTime, Me.mStatusBarPanelTile})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(864, 24)
        Me.StatusBar1.TabIndex = 1
        Me.StatusBar1.Text = "StatusBar1"
        '
        'mStatusBarPanelMain
        '
        Me.mStatusBarPanelMain.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.mStatusBarPanelMain.Text = "Ready"
        Me.mStatusBarPanelMain.Width = 608
        '
        'mStatusBarPanelLink
        '
        Me.mStatusBarPanelLink.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.mStatusBarPanelLink.Text = "Simulator"
        Me.mStatusBarPanelLink.ToolTipText = "Active Mode"
        Me.mStatusBarPanelLink.Width = 60
        '
        'mStatusBarPanelPower
        '
        Me.mStatusBarPanelPower.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.mStatusBarPanelPower.Text = "Power Off"
        Me.mStatusBarPanelPower.ToolTipText = "Power State"
        Me.mStatusBarPanelPower.Width = 60
        '
        'mStatusBarPanelTime
        '
        Me.mStatusBarPanelTime.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.mStatusBarPanelTime.Text = "00:00:00"
        Me.mStatusBarPanelTime.Width = 60
        '
        'mStatusBarPanelTile
        '
        Me.mStatusBarPanelTile.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.mStatusBarPanelTile.Text = "999,999"
        Me.mStatusBarPanelTile.Width = 60
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarFileNew, Me.ToolBarFileOpen, Me.ToolBarFileSave, Me.ToolBarFileSeperator, Me.ToolBarViewGrid, Me.ToolBarViewAddress, Me.ToolBarViewZoomIn, Me.ToolBarViewZoomOut, Me.ToolBarViewZoomFit, Me.ToolBarViewSeperator, Me.ToolBarSystemToggleConnection, Me.ToolBarSystemTogglePower, Me.ToolBarSystemStartClock, Me.ToolBarSystemStopClock, Me.ToolBarSystemSeperator, Me.ToolBarToolsPointer, Me.ToolBarToolsTrack, Me.ToolBarToolsBuilding, Me.ToolBarToolsRoads, Me.ToolBarToolsCars, Me.ToolBarToolsWater, Me.ToolBarToolsDeepWater, Me.ToolBarToolsTrees, Me.ToolBarToolsLabels, Me.ToolBarToolsBulldozer, Me.ToolBarButton1, Me.ToolBarThrottle, Me.ToolBarTimeTable, Me.ToolBarSeparator1, Me.ToolBarLiveUpdate, Me.ToolBarHelp})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(864, 36)
        Me.ToolBar1.TabIndex = 2
        '
        'ToolBarFileNew
        '
        Me.ToolBarFileNew.ImageIndex = 5
        Me.ToolBarFileNew.ToolTipText = "New File"
        '
        'ToolBarFileOpen
        '
        Me.ToolBarFileOpen.ImageIndex = 6
        Me.ToolBarFileOpen.ToolTipText = "Open File"
        '
        'ToolBarFileSave
        '
        Me.ToolBarFileSave.ImageIndex = 7
        Me.ToolBarFileSave.ToolTipText = "Save File"
        '
        'ToolBarFileSeperator
        '
        Me.ToolBarFileSeperator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarViewGrid
        '
        Me.ToolBarViewGrid.ImageIndex = 4
        Me.ToolBarViewGrid.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarViewGrid.ToolTipText = "View Grid"
        '
        'ToolBarViewAddress
        '
        Me.ToolBarViewAddress.ImageIndex = 18
        Me.ToolBarViewAddress.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarViewAddress.ToolTipText = "View Address"
        '
        'ToolBarViewZoomIn
        '
        Me.ToolBarViewZoomIn.ImageIndex = 15
        Me.ToolBarViewZoomIn.ToolTipText = "Zoom In"
        '
        'ToolBarViewZoomOut
        '
        Me.ToolBarViewZoomOut.ImageIndex = 16
        Me.ToolBarViewZoomOut.ToolTipText = "Zoom Out"
        '
        'ToolBarViewZoomFit
        '
        Me.ToolBarViewZoomFit.ImageIndex = 17
        Me.ToolBarViewZoomFit.ToolTipText = "Zoom To Fit"
        '
        'ToolBarViewSeperator
        '
        Me.ToolBarViewSeperator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarSystemToggleConnection
        '
        Me.ToolBarSystemToggleConnection.ImageIndex = 8
        Me.ToolBarSystemToggleConnection.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarSystemToggleConnection.ToolTipText = "Toggle Connection"
        '
        'ToolBarSystemTogglePower
        '
        Me.ToolBarSystemTogglePower.ImageIndex = 9
        Me.ToolBarSystemTogglePower.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarSystemTogglePower.ToolTipText = "Toggle Power"
        '
        'ToolBarSystemStartClock
        '
        Me.ToolBarSystemStartClock.ImageIndex = 10
        Me.ToolBarSystemStartClock.ToolTipText = "Start Clock"
        '
        'ToolBarSystemStopClock
        '
        Me.ToolBarSystemStopClock.ImageIndex = 11
        Me.ToolBarSystemStopClock.ToolTipText = "Stop Clock"
        '
        'ToolBarSystemSeperator
        '
        Me.ToolBarSystemSeperator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarToolsPointer
        '
        Me.ToolBarToolsPointer.ImageIndex = 0
        Me.ToolBarToolsPointer.ToolTipText = "Pointer Tool"
        '
        'ToolBarToolsTrack
        '
        Me.ToolBarToolsTrack.ImageIndex = 1
        Me.ToolBarToolsTrack.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsTrack.ToolTipText = "Track Tool"
        '
        'ToolBarToolsBuilding
        '
        Me.ToolBarToolsBuilding.ImageIndex = 14
        Me.ToolBarToolsBuilding.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsBuilding.ToolTipText = "Building Tool"
        '
        'ToolBarToolsRoads
        '
        Me.ToolBarToolsRoads.ImageIndex = 13
        Me.ToolBarToolsRoads.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsRoads.ToolTipText = "Road Tool"
        '
        'ToolBarToolsCars
        '
        Me.ToolBarToolsCars.ImageIndex = 21
        Me.ToolBarToolsCars.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsCars.ToolTipText = "Car Tool"
        '
        'ToolBarToolsWater
        '
        Me.ToolBarToolsWater.ImageIndex = 12
        Me.ToolBarToolsWater.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsWater.ToolTipText = "Water Tool"
        '
        'ToolBarToolsDeepWater
        '
        Me.ToolBarToolsDeepWater.ImageIndex = 19
        Me.ToolBarToolsDeepWater.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsDeepWater.ToolTipText = "Deep Water Tool"
        '
        'ToolBarToolsTrees
        '
        Me.ToolBarToolsTrees.ImageIndex = 2
        Me.ToolBarToolsTrees.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsTrees.ToolTipText = "Tree Tool"
        '
        'ToolBarToolsLabels
        '
        Me.ToolBarToolsLabels.ImageIndex = 20
        Me.ToolBarToolsLabels.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsLabels.ToolTipText = "Label Tool"
        '
        'ToolBarToolsBulldozer
        '
        Me.ToolBarToolsBulldozer.ImageIndex = 3
        Me.ToolBarToolsBulldozer.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBarToolsBulldozer.ToolTipText = "Bulldozer Tool"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarThrottle
        '
        Me.ToolBarThrottle.ImageIndex = 22
        Me.ToolBarThrottle.ToolTipText = "Throttle"
        '
        'ToolBarTimeTable
        '
        Me.ToolBarTimeTable.ImageIndex = 24
        Me.ToolBarTimeTable.ToolTipText = "Time Table"
        '
        'ToolBarSeparator1
        '
        Me.ToolBarSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'mOpenFileDialog
        '
        Me.mOpenFileDialog.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        Me.mOpenFileDialog.Title = "Open File"
        '
        'mSaveFileDialog
        '
        Me.mSaveFileDialog.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        Me.mSaveFileDialog.Title = "Save File"
        '
        'mMainGuiTimer
        '
        Me.mMainGuiTimer.Enabled = True
        '
        'ToolBarLiveUpdate
        '
        Me.ToolBarLiveUpdate.ImageIndex = 23
        Me.ToolBarLiveUpdate.ToolTipText = "LiveUpdate"
        '
        'ToolBarHelp
        '
        Me.ToolBarHelp.ImageIndex = 25
        Me.ToolBarHelp.ToolTipText = "Help"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(864, 601)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = APPLICATION_NAME
        Me.Panel1.ResumeLayout(False)
        CType(Me.mStatusBarPanelMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mStatusBarPanelLink, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mStatusBarPanelPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mStatusBarPanelTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mStatusBarPanelTile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

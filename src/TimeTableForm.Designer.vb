Partial Class TimeTableForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TimeTableForm))
        Me.mEvents = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.mEventsMenu = New System.Windows.Forms.ContextMenu
        Me.mEventsMenuInsert = New System.Windows.Forms.MenuItem
        Me.mEventsMenuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mEventsMenuProperties = New System.Windows.Forms.MenuItem
        Me.mMainMenu = New System.Windows.Forms.MainMenu
        Me.mMainMenuTable = New System.Windows.Forms.MenuItem
        Me.mMainMenuFileNew = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mMainMenuFileImport = New System.Windows.Forms.MenuItem
        Me.mMainMenuFileExport = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mMainMenuFileClose = New System.Windows.Forms.MenuItem
        Me.mMainMenuEvent = New System.Windows.Forms.MenuItem
        Me.MenuItemEventUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemEventRedo = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mMainMenuEventInsert = New System.Windows.Forms.MenuItem
        Me.mMainMenuEventDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mMainMenuEventProperties = New System.Windows.Forms.MenuItem
        Me.mMainMenuClock = New System.Windows.Forms.MenuItem
        Me.mMainMenuClockStart = New System.Windows.Forms.MenuItem
        Me.mMainMenuClockStop = New System.Windows.Forms.MenuItem
        Me.mImportTableDialog = New System.Windows.Forms.OpenFileDialog
        Me.mExportTableDialog = New System.Windows.Forms.SaveFileDialog
        Me.mStatusBar = New System.Windows.Forms.StatusBar
        Me.mStatePanel = New System.Windows.Forms.StatusBarPanel
        Me.mLinkPanel = New System.Windows.Forms.StatusBarPanel
        Me.mPowerPanel = New System.Windows.Forms.StatusBarPanel
        Me.mTimePanel = New System.Windows.Forms.StatusBarPanel
        Me.mTimeTableGuiTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.mStatePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mLinkPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mPowerPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mTimePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mEvents
        '
        Me.mEvents.AccessibleDescription = resources.GetString("mEvents.AccessibleDescription")
        Me.mEvents.AccessibleName = resources.GetString("mEvents.AccessibleName")
        Me.mEvents.Alignment = CType(resources.GetObject("mEvents.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.mEvents.Anchor = CType(resources.GetObject("mEvents.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.mEvents.BackgroundImage = CType(resources.GetObject("mEvents.BackgroundImage"), System.Drawing.Image)
        Me.mEvents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.mEvents.ContextMenu = Me.mEventsMenu
        Me.mEvents.Dock = CType(resources.GetObject("mEvents.Dock"), System.Windows.Forms.DockStyle)
        Me.mEvents.Enabled = CType(resources.GetObject("mEvents.Enabled"), Boolean)
        Me.mEvents.Font = CType(resources.GetObject("mEvents.Font"), System.Drawing.Font)
        Me.mEvents.FullRowSelect = True
        Me.mEvents.GridLines = True
        Me.mEvents.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.mEvents.HideSelection = False
        Me.mEvents.ImeMode = CType(resources.GetObject("mEvents.ImeMode"), System.Windows.Forms.ImeMode)
        Me.mEvents.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("mEvents.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("mEvents.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("mEvents.Items2"), System.Windows.Forms.ListViewItem)})
        Me.mEvents.LabelWrap = CType(resources.GetObject("mEvents.LabelWrap"), Boolean)
        Me.mEvents.Location = CType(resources.GetObject("mEvents.Location"), System.Drawing.Point)
        Me.mEvents.MultiSelect = False
        Me.mEvents.Name = "mEvents"
        Me.mEvents.RightToLeft = CType(resources.GetObject("mEvents.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.mEvents.Size = CType(resources.GetObject("mEvents.Size"), System.Drawing.Size)
        Me.mEvents.TabIndex = CType(resources.GetObject("mEvents.TabIndex"), Integer)
        Me.mEvents.Text = resources.GetString("mEvents.Text")
        Me.mEvents.View = System.Windows.Forms.View.Details
        Me.mEvents.Visible = CType(resources.GetObject("mEvents.Visible"), Boolean)
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = resources.GetString("ColumnHeader1.Text")
        Me.ColumnHeader1.TextAlign = CType(resources.GetObject("ColumnHeader1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ColumnHeader1.Width = CType(resources.GetObject("ColumnHeader1.Width"), Integer)
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = resources.GetString("ColumnHeader2.Text")
        Me.ColumnHeader2.TextAlign = CType(resources.GetObject("ColumnHeader2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ColumnHeader2.Width = CType(resources.GetObject("ColumnHeader2.Width"), Integer)
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = resources.GetString("ColumnHeader3.Text")
        Me.ColumnHeader3.TextAlign = CType(resources.GetObject("ColumnHeader3.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ColumnHeader3.Width = CType(resources.GetObject("ColumnHeader3.Width"), Integer)
        '
        'mEventsMenu
        '
        Me.mEventsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mEventsMenuInsert, Me.mEventsMenuDelete, Me.MenuItem1, Me.mEventsMenuProperties})
        Me.mEventsMenu.RightToLeft = CType(resources.GetObject("mEventsMenu.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'mEventsMenuInsert
        '
        Me.mEventsMenuInsert.Enabled = CType(resources.GetObject("mEventsMenuInsert.Enabled"), Boolean)
        Me.mEventsMenuInsert.Index = 0
        Me.mEventsMenuInsert.Shortcut = CType(resources.GetObject("mEventsMenuInsert.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mEventsMenuInsert.ShowShortcut = CType(resources.GetObject("mEventsMenuInsert.ShowShortcut"), Boolean)
        Me.mEventsMenuInsert.Text = resources.GetString("mEventsMenuInsert.Text")
        Me.mEventsMenuInsert.Visible = CType(resources.GetObject("mEventsMenuInsert.Visible"), Boolean)
        '
        'mEventsMenuDelete
        '
        Me.mEventsMenuDelete.Enabled = CType(resources.GetObject("mEventsMenuDelete.Enabled"), Boolean)
        Me.mEventsMenuDelete.Index = 1
        Me.mEventsMenuDelete.Shortcut = CType(resources.GetObject("mEventsMenuDelete.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mEventsMenuDelete.ShowShortcut = CType(resources.GetObject("mEventsMenuDelete.ShowShortcut"), Boolean)
        Me.mEventsMenuDelete.Text = resources.GetString("mEventsMenuDelete.Text")
        Me.mEventsMenuDelete.Visible = CType(resources.GetObject("mEventsMenuDelete.Visible"), Boolean)
        '
        'MenuItem1
        '
        Me.MenuItem1.Enabled = CType(resources.GetObject("MenuItem1.Enabled"), Boolean)
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Shortcut = CType(resources.GetObject("MenuItem1.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem1.ShowShortcut = CType(resources.GetObject("MenuItem1.ShowShortcut"), Boolean)
        Me.MenuItem1.Text = resources.GetString("MenuItem1.Text")
        Me.MenuItem1.Visible = CType(resources.GetObject("MenuItem1.Visible"), Boolean)
        '
        'mEventsMenuProperties
        '
        Me.mEventsMenuProperties.Enabled = CType(resources.GetObject("mEventsMenuProperties.Enabled"), Boolean)
        Me.mEventsMenuProperties.Index = 3
        Me.mEventsMenuProperties.Shortcut = CType(resources.GetObject("mEventsMenuProperties.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mEventsMenuProperties.ShowShortcut = CType(resources.GetObject("mEventsMenuProperties.ShowShortcut"), Boolean)
        Me.mEventsMenuProperties.Text = resources.GetString("mEventsMenuProperties.Text")
        Me.mEventsMenuProperties.Visible = CType(resources.GetObject("mEventsMenuProperties.Visible"), Boolean)
        '
        'mMainMenu
        '
        Me.mMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mMainMenuTable, Me.mMainMenuEvent, Me.mMainMenuClock})
        Me.mMainMenu.RightToLeft = CType(resources.GetObject("mMainMenu.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'mMainMenuTable
        '
        Me.mMainMenuTable.Enabled = CType(resources.GetObject("mMainMenuTable.Enabled"), Boolean)
        Me.mMainMenuTable.Index = 0
        Me.mMainMenuTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mMainMenuFileNew, Me.MenuItem2, Me.mMainMenuFileImport, Me.mMainMenuFileExport, Me.MenuItem8, Me.mMainMenuFileClose})
        Me.mMainMenuTable.Shortcut = CType(resources.GetObject("mMainMenuTable.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuTable.ShowShortcut = CType(resources.GetObject("mMainMenuTable.ShowShortcut"), Boolean)
        Me.mMainMenuTable.Text = resources.GetString("mMainMenuTable.Text")
        Me.mMainMenuTable.Visible = CType(resources.GetObject("mMainMenuTable.Visible"), Boolean)
        '
        'mMainMenuFileNew
        '
        Me.mMainMenuFileNew.Enabled = CType(resources.GetObject("mMainMenuFileNew.Enabled"), Boolean)
        Me.mMainMenuFileNew.Index = 0
        Me.mMainMenuFileNew.Shortcut = CType(resources.GetObject("mMainMenuFileNew.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuFileNew.ShowShortcut = CType(resources.GetObject("mMainMenuFileNew.ShowShortcut"), Boolean)
        Me.mMainMenuFileNew.Text = resources.GetString("mMainMenuFileNew.Text")
        Me.mMainMenuFileNew.Visible = CType(resources.GetObject("mMainMenuFileNew.Visible"), Boolean)
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = CType(resources.GetObject("MenuItem2.Enabled"), Boolean)
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Shortcut = CType(resources.GetObject("MenuItem2.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem2.ShowShortcut = CType(resources.GetObject("MenuItem2.ShowShortcut"), Boolean)
        Me.MenuItem2.Text = resources.GetString("MenuItem2.Text")
        Me.MenuItem2.Visible = CType(resources.GetObject("MenuItem2.Visible"), Boolean)
        '
        'mMainMenuFileImport
        '
        Me.mMainMenuFileImport.Enabled = CType(resources.GetObject("mMainMenuFileImport.Enabled"), Boolean)
        Me.mMainMenuFileImport.Index = 2
        Me.mMainMenuFileImport.Shortcut = CType(resources.GetObject("mMainMenuFileImport.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuFileImport.ShowShortcut = CType(resources.GetObject("mMainMenuFileImport.ShowShortcut"), Boolean)
        Me.mMainMenuFileImport.Text = resources.GetString("mMainMenuFileImport.Text")
        Me.mMainMenuFileImport.Visible = CType(resources.GetObject("mMainMenuFileImport.Visible"), Boolean)
        '
        'mMainMenuFileExport
        '
        Me.mMainMenuFileExport.Enabled = CType(resources.GetObject("mMainMenuFileExport.Enabled"), Boolean)
        Me.mMainMenuFileExport.Index = 3
        Me.mMainMenuFileExport.Shortcut = CType(resources.GetObject("mMainMenuFileExport.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuFileExport.ShowShortcut = CType(resources.GetObject("mMainMenuFileExport.ShowShortcut"), Boolean)
        Me.mMainMenuFileExport.Text = resources.GetString("mMainMenuFileExport.Text")
        Me.mMainMenuFileExport.Visible = CType(resources.GetObject("mMainMenuFileExport.Visible"), Boolean)
        '
        'MenuItem8
        '
        Me.MenuItem8.Enabled = CType(resources.GetObject("MenuItem8.Enabled"), Boolean)
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Shortcut = CType(resources.GetObject("MenuItem8.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem8.ShowShortcut = CType(resources.GetObject("MenuItem8.ShowShortcut"), Boolean)
        Me.MenuItem8.Text = resources.GetString("MenuItem8.Text")
        Me.MenuItem8.Visible = CType(resources.GetObject("MenuItem8.Visible"), Boolean)
        '
        'mMainMenuFileClose
        '
        Me.mMainMenuFileClose.Enabled = CType(resources.GetObject("mMainMenuFileClose.Enabled"), Boolean)
        Me.mMainMenuFileClose.Index = 5
        Me.mMainMenuFileClose.Shortcut = CType(resources.GetObject("mMainMenuFileClose.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuFileClose.ShowShortcut = CType(resources.GetObject("mMainMenuFileClose.ShowShortcut"), Boolean)
        Me.mMainMenuFileClose.Text = resources.GetString("mMainMenuFileClose.Text")
        Me.mMainMenuFileClose.Visible = CType(resources.GetObject("mMainMenuFileClose.Visible"), Boolean)
        '
        'mMainMenuEvent
        '
        Me.mMainMenuEvent.Enabled = CType(resources.GetObject("mMainMenuEvent.Enabled"), Boolean)
        Me.mMainMenuEvent.Index = 1
        Me.mMainMenuEvent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemEventUndo, Me.MenuItemEventRedo, Me.MenuItem4, Me.mMainMenuEventInsert, Me.mMainMenuEventDelete, Me.MenuItem3, Me.mMainMenuEventProperties})
        Me.mMainMenuEvent.Shortcut = CType(resources.GetObject("mMainMenuEvent.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuEvent.ShowShortcut = CType(resources.GetObject("mMainMenuEvent.ShowShortcut"), Boolean)
        Me.mMainMenuEvent.Text = resources.GetString("mMainMenuEvent.Text")
        Me.mMainMenuEvent.Visible = CType(resources.GetObject("mMainMenuEvent.Visible"), Boolean)
        '
        'MenuItemEventUndo
        '
        Me.MenuItemEventUndo.Enabled = CType(resources.GetObject("MenuItemEventUndo.Enabled"), Boolean)
        Me.MenuItemEventUndo.Index = 0
        Me.MenuItemEventUndo.Shortcut = CType(resources.GetObject("MenuItemEventUndo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItemEventUndo.ShowShortcut = CType(resources.GetObject("MenuItemEventUndo.ShowShortcut"), Boolean)
        Me.MenuItemEventUndo.Text = resources.GetString("MenuItemEventUndo.Text")
        Me.MenuItemEventUndo.Visible = CType(resources.GetObject("MenuItemEventUndo.Visible"), Boolean)
        '
        'MenuItemEventRedo
        '
        Me.MenuItemEventRedo.Enabled = CType(resources.GetObject("MenuItemEventRedo.Enabled"), Boolean)
        Me.MenuItemEventRedo.Index = 1
        Me.MenuItemEventRedo.Shortcut = CType(resources.GetObject("MenuItemEventRedo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItemEventRedo.ShowShortcut = CType(resources.GetObject("MenuItemEventRedo.ShowShortcut"), Boolean)
        Me.MenuItemEventRedo.Text = resources.GetString("MenuItemEventRedo.Text")
        Me.MenuItemEventRedo.Visible = CType(resources.GetObject("MenuItemEventRedo.Visible"), Boolean)
        '
        'MenuItem4
        '
        Me.MenuItem4.Enabled = CType(resources.GetObject("MenuItem4.Enabled"), Boolean)
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Shortcut = CType(resources.GetObject("MenuItem4.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem4.ShowShortcut = CType(resources.GetObject("MenuItem4.ShowShortcut"), Boolean)
        Me.MenuItem4.Text = resources.GetString("MenuItem4.Text")
        Me.MenuItem4.Visible = CType(resources.GetObject("MenuItem4.Visible"), Boolean)
        '
        'mMainMenuEventInsert
        '
        Me.mMainMenuEventInsert.Enabled = CType(resources.GetObject("mMainMenuEventInsert.Enabled"), Boolean)
        Me.mMainMenuEventInsert.Index = 3
        Me.mMainMenuEventInsert.Shortcut = CType(resources.GetObject("mMainMenuEventInsert.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuEventInsert.ShowShortcut = CType(resources.GetObject("mMainMenuEventInsert.ShowShortcut"), Boolean)
        Me.mMainMenuEventInsert.Text = resources.GetString("mMainMenuEventInsert.Text")
        Me.mMainMenuEventInsert.Visible = CType(resources.GetObject("mMainMenuEventInsert.Visible"), Boolean)
        '
        'mMainMenuEventDelete
        '
        Me.mMainMenuEventDelete.Enabled = CType(resources.GetObject("mMainMenuEventDelete.Enabled"), Boolean)
        Me.mMainMenuEventDelete.Index = 4
        Me.mMainMenuEventDelete.Shortcut = CType(resources.GetObject("mMainMenuEventDelete.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuEventDelete.ShowShortcut = CType(resources.GetObject("mMainMenuEventDelete.ShowShortcut"), Boolean)
        Me.mMainMenuEventDelete.Text = resources.GetString("mMainMenuEventDelete.Text")
        Me.mMainMenuEventDelete.Visible = CType(resources.GetObject("mMainMenuEventDelete.Visible"), Boolean)
        '
        'MenuItem3
        '
        Me.MenuItem3.Enabled = CType(resources.GetObject("MenuItem3.Enabled"), Boolean)
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Shortcut = CType(resources.GetObject("MenuItem3.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem3.ShowShortcut = CType(resources.GetObject("MenuItem3.ShowShortcut"), Boolean)
        Me.MenuItem3.Text = resources.GetString("MenuItem3.Text")
        Me.MenuItem3.Visible = CType(resources.GetObject("MenuItem3.Visible"), Boolean)
        '
        'mMainMenuEventProperties
        '
        Me.mMainMenuEventProperties.Enabled = CType(resources.GetObject("mMainMenuEventProperties.Enabled"), Boolean)
        Me.mMainMenuEventProperties.Index = 6
        Me.mMainMenuEventProperties.Shortcut = CType(resources.GetObject("mMainMenuEventProperties.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuEventProperties.ShowShortcut = CType(resources.GetObject("mMainMenuEventProperties.ShowShortcut"), Boolean)
        Me.mMainMenuEventProperties.Text = resources.GetString("mMainMenuEventProperties.Text")
        Me.mMainMenuEventProperties.Visible = CType(resources.GetObject("mMainMenuEventProperties.Visible"), Boolean)
        '
        'mMainMenuClock
        '
        Me.mMainMenuClock.Enabled = CType(resources.GetObject("mMainMenuClock.Enabled"), Boolean)
        Me.mMainMenuClock.Index = 2
        Me.mMainMenuClock.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mMainMenuClockStart, Me.mMainMenuClockStop})
        Me.mMainMenuClock.Shortcut = CType(resources.GetObject("mMainMenuClock.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuClock.ShowShortcut = CType(resources.GetObject("mMainMenuClock.ShowShortcut"), Boolean)
        Me.mMainMenuClock.Text = resources.GetString("mMainMenuClock.Text")
        Me.mMainMenuClock.Visible = CType(resources.GetObject("mMainMenuClock.Visible"), Boolean)
        '
        'mMainMenuClockStart
        '
        Me.mMainMenuClockStart.Enabled = CType(resources.GetObject("mMainMenuClockStart.Enabled"), Boolean)
        Me.mMainMenuClockStart.Index = 0
        Me.mMainMenuClockStart.Shortcut = CType(resources.GetObject("mMainMenuClockStart.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuClockStart.ShowShortcut = CType(resources.GetObject("mMainMenuClockStart.ShowShortcut"), Boolean)
        Me.mMainMenuClockStart.Text = resources.GetString("mMainMenuClockStart.Text")
        Me.mMainMenuClockStart.Visible = CType(resources.GetObject("mMainMenuClockStart.Visible"), Boolean)
        '
        'mMainMenuClockStop
        '
        Me.mMainMenuClockStop.Enabled = CType(resources.GetObject("mMainMenuClockStop.Enabled"), Boolean)
        Me.mMainMenuClockStop.Index = 1
        Me.mMainMenuClockStop.Shortcut = CType(resources.GetObject("mMainMenuClockStop.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mMainMenuClockStop.ShowShortcut = CType(resources.GetObject("mMainMenuClockStop.ShowShortcut"), Boolean)
        Me.mMainMenuClockStop.Text = resources.GetString("mMainMenuClockStop.Text")
        Me.mMainMenuClockStop.Visible = CType(resources.GetObject("mMainMenuClockStop.Visible"), Boolean)
        '
        'mImportTableDialog
        '
        Me.mImportTableDialog.Filter = resources.GetString("mImportTableDialog.Filter")
        Me.mImportTableDialog.Title = resources.GetString("mImportTableDialog.Title")
        Me.mImportTableDialog.ValidateNames = False
        '
        'mExportTableDialog
        '
        Me.mExportTableDialog.Filter = resources.GetString("mExportTableDialog.Filter")
        Me.mExportTableDialog.Title = resources.GetString("mExportTableDialog.Title")
        '
        'mStatusBar
        '
        Me.mStatusBar.AccessibleDescription = resources.GetString("mStatusBar.AccessibleDescription")
        Me.mStatusBar.AccessibleName = resources.GetString("mStatusBar.AccessibleName")
        Me.mStatusBar.Anchor = CType(resources.GetObject("mStatusBar.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.mStatusBar.BackgroundImage = CType(resources.GetObject("mStatusBar.BackgroundImage"), System.Drawing.Image)
        Me.mStatusBar.Dock = CType(resources.GetObject("mStatusBar.Dock"), System.Windows.Forms.DockStyle)
        Me.mStatusBar.Enabled = CType(resources.GetObject("mStatusBar.Enabled"), Boolean)
        Me.mStatusBar.Font = CType(resources.GetObject("mStatusBar.Font"), System.Drawing.Font)
        Me.mStatusBar.ImeMode = CType(resources.GetObject("mStatusBar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.mStatusBar.Location = CType(resources.GetObject("mStatusBar.Location"), System.Drawing.Point)
        Me.mStatusBar.Name = "mStatusBar"
        Me.mStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.mStatePanel, Me.mLinkPanel, Me.mPowerPanel, Me.mTimePanel})
        Me.mStatusBar.RightToLeft = CType(resources.GetObject("mStatusBar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.mStatusBar.ShowPanels = True
        Me.mStatusBar.Size = CType(resources.GetObject("mStatusBar.Size"), System.Drawing.Size)
        Me.mStatusBar.TabIndex = CType(resources.GetObject("mStatusBar.TabIndex"), Integer)
        Me.mStatusBar.Text = resources.GetString("mStatusBar.Text")
        Me.mStatusBar.Visible = CType(resources.GetObject("mStatusBar.Visible"), Boolean)
        '
        'mStatePanel
        '
        Me.mStatePanel.Alignment = CType(resources.GetObject("mStatePanel.Alignment"), System.Windows.Forms.HorizontalAlignment)
        Me.mStatePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.mStatePanel.Icon = CType(resources.GetObject("mStatePanel.Icon"), System.Drawing.Icon)
        Me.mStatePanel.MinWidth = CType(resources.GetObject("mStatePanel.MinWidth"), Integer)
        Me.mStatePanel.Text = resources.GetString("mStatePanel.Text")
        Me.mStatePanel.ToolTipText = resources.GetString("mStatePanel.ToolTipText")
        Me.mStatePanel.Width = CType(resources.GetObject("mStatePanel.Width"), Integer)
        '
        'mLinkPanel
        '
        Me.mLinkPanel.Alignment = CType(resources.GetObject("mLinkPanel.Alignment"), System.Windows.Forms.HorizontalAlignment)
        Me.mLinkPanel.Icon = CType(resources.GetObject("mLinkPanel.Icon"), System.Drawing.Icon)
        Me.mLinkPanel.MinWidth = CType(resources.GetObject("mLinkPanel.MinWidth"), Integer)
        Me.mLinkPanel.Text = resources.GetString("mLinkPanel.Text")
        Me.mLinkPanel.ToolTipText = resources.GetString("mLinkPanel.ToolTipText")
        Me.mLinkPanel.Width = CType(resources.GetObject("mLinkPanel.Width"), Integer)
        '
        'mPowerPanel
        '
        Me.mPowerPanel.Alignment = CType(resources.GetObject("mPowerPanel.Alignment"), System.Windows.Forms.HorizontalAlignment)
        Me.mPowerPanel.Icon = CType(resources.GetObject("mPowerPanel.Icon"), System.Drawing.Icon)
        Me.mPowerPanel.MinWidth = CType(resources.GetObject("mPowerPanel.MinWidth"), Integer)
        Me.mPowerPanel.Text = resources.GetString("mPowerPanel.Text")
        Me.mPowerPanel.ToolTipText = resources.GetString("mPowerPanel.ToolTipText")
        Me.mPowerPanel.Width = CType(resources.GetObject("mPowerPanel.Width"), Integer)
        '
        'mTimePanel
        '
        Me.mTimePanel.Alignment = CType(resources.GetObject("mTimePanel.Alignment"), System.Windows.Forms.HorizontalAlignment)
        Me.mTimePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.mTimePanel.Icon = CType(resources.GetObject("mTimePanel.Icon"), System.Drawing.Icon)
        Me.mTimePanel.MinWidth = CType(resources.GetObject("mTimePanel.MinWidth"), Integer)
        Me.mTimePanel.Text = resources.GetString("mTimePanel.Text")
        Me.mTimePanel.ToolTipText = resources.GetString("mTimePanel.ToolTipText")
        Me.mTimePanel.Width = CType(resources.GetObject("mTimePanel.Width"), Integer)
        '
        'mTimeTableGuiTimer
        '
        Me.mTimeTableGuiTimer.Enabled = True
        '
        'TimeTableForm
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.mStatusBar)
        Me.Controls.Add(Me.mEvents)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.Menu = Me.mMainMenu
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "TimeTableForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.mStatePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mLinkPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mPowerPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mTimePanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mEvents As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuEvent As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuEventDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuEventInsert As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuEventProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mEventsMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mEventsMenuInsert As System.Windows.Forms.MenuItem
    Friend WithEvents mEventsMenuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mEventsMenuProperties As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mTimeTableGuiTimer As System.Windows.Forms.Timer
    Friend WithEvents mPowerPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mLinkPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItemEventRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEventUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuTable As System.Windows.Forms.MenuItem
    Friend WithEvents mTimePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mStatePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents mMainMenuClockStop As System.Windows.Forms.MenuItem
    Friend WithEvents mExportTableDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mMainMenuClockStart As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuClock As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuFileImport As System.Windows.Forms.MenuItem
    Friend WithEvents mMainMenuFileExport As System.Windows.Forms.MenuItem
    Friend WithEvents mImportTableDialog As System.Windows.Forms.OpenFileDialog
End Class

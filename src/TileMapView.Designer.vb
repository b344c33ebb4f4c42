Partial Class TileMapView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mHScroll = New System.Windows.Forms.HScrollBar()
        Me.mVScroll = New System.Windows.Forms.VScrollBar()
        Me.mCorner = New System.Windows.Forms.Panel()
        Me.ContextMenuDesign = New System.Windows.Forms.ContextMenu()
        Me.MenuItemInsertLocomotive = New System.Windows.Forms.MenuItem()
        Me.MenuItemInsertBoxcar = New System.Windows.Forms.MenuItem()
        Me.MenuItemInsertSensor = New System.Windows.Forms.MenuItem()
        Me.MenuItemInsertAccessory = New System.Windows.Forms.MenuItem()
        Me.MenuItemInsertLabel = New System.Windows.Forms.MenuItem()
        Me.MenuItemSeperator2 = New System.Windows.Forms.MenuItem()
        Me.MenuItemEditDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItemProperties = New System.Windows.Forms.MenuItem()
        Me.mSimulationTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuRun = New System.Windows.Forms.ContextMenu()
        Me.MenuItemToggleTurnout = New System.Windows.Forms.MenuItem()
        Me.MenuItemToggleAccessory = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItemUncoupleCars = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'mHScroll
        '
        Me.mHScroll.Location = New System.Drawing.Point(16, 112)
        Me.mHScroll.Name = "mHScroll"
        Me.mHScroll.TabIndex = 0
        '
        'mVScroll
        '
        Me.mVScroll.Location = New System.Drawing.Point(112, 16)
        Me.mVScroll.Name = "mVScroll"
        Me.mVScroll.TabIndex = 0
        '
        'mCorner
        '
        Me.mCorner.Location = New System.Drawing.Point(112, 112)
        Me.mCorner.Name = "mCorner"
        Me.mCorner.Size = New System.Drawing.Size(17, 17)
        Me.mCorner.TabIndex = 0
        '
        'ContextMenuDesign
        '
        Me.ContextMenuDesign.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemInsertLocomotive, Me.MenuItemInsertBoxcar, Me.MenuItemInsertSensor, Me.MenuItemInsertAccessory, Me.MenuItemInsertLabel, Me.MenuItemSeperator2, Me.MenuItemEditDelete, Me.MenuItem1, Me.MenuItemProperties})
        '
        'MenuItemInsertLocomotive
        '
        Me.MenuItemInsertLocomotive.Index = 0
        Me.MenuItemInsertLocomotive.Text = "Insert &Locomotive"
        '
        'MenuItemInsertBoxcar
        '
        Me.MenuItemInsertBoxcar.Index = 1
        Me.MenuItemInsertBoxcar.Text = "Insert &Car"
        '
        'MenuItemInsertSensor
        '
        Me.MenuItemInsertSensor.Index = 2
        Me.MenuItemInsertSensor.Text = "Insert &Sensor"
        '
        'MenuItemInsertAccessory
        '
        Me.MenuItemInsertAccessory.Index = 3
        Me.MenuItemInsertAccessory.Text = "Insert &Accessory"
        '
        'MenuItemInsertLabel
        '
        Me.MenuItemInsertLabel.Index = 4
        Me.MenuItemInsertLabel.Text = "Insert L&abel"
        '
        'MenuItemSeperator2
        '
        Me.MenuItemSeperator2.Index = 5
        Me.MenuItemSeperator2.Text = "-"
        '
        'MenuItemEditDelete
        '
        Me.MenuItemEditDelete.Index = 6
        Me.MenuItemEditDelete.Text = "&Delete"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 7
        Me.MenuItem1.Text = "-"
        '
        'MenuItemProperties
        '
        Me.MenuItemProperties.Index = 8
        Me.MenuItemProperties.Text = "&Properties"
        '
        'mSimulationTimer
        '
        Me.mSimulationTimer.Interval = 10
        '
        'ContextMenuRun
        '
        Me.ContextMenuRun.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemToggleTurnout, Me.MenuItemToggleAccessory, Me.MenuItem5, Me.MenuItemUncoupleCars})
        '
        'MenuItemToggleTurnout
        '
        Me.MenuItemToggleTurnout.Index = 0
        Me.MenuItemToggleTurnout.Text = "&Toggle Turnout"
        '
        'MenuItemToggleAccessory
        '
        Me.MenuItemToggleAccessory.Index = 1
        Me.MenuItemToggleAccessory.Text = "Toggle &Accessory"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'MenuItemUncoupleCars
        '
        Me.MenuItemUncoupleCars.Index = 3
        Me.MenuItemUncoupleCars.Text = "&Uncouple Cars"
        '
        'TileMapView
        '
        Me.ContextMenu = Me.ContextMenuDesign
        Me.Controls.Add(Me.mCorner)
        Me.Controls.Add(Me.mVScroll)
        Me.Controls.Add(Me.mHScroll)
        Me.Name = "TileMapView"
        Me.Size = New System.Drawing.Size(144, 27)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MenuItemEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemUncoupleCars As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemInsertBoxcar As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToggleAccessory As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemInsertLocomotive As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemToggleTurnout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSeperator2 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuRun As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemInsertSensor As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuDesign As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mSimulationTimer As System.Windows.Forms.Timer
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mHScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents mVScroll As System.Windows.Forms.VScrollBar
    Friend WithEvents mCorner As System.Windows.Forms.Panel
    Friend WithEvents MenuItemInsertLabel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemInsertAccessory As System.Windows.Forms.MenuItem
End Class

' Shows and edits the global layout's time table in the mEvents list view. Each list item keeps
' its TimeTableEvent in Tag, so the list and [Global].Layout.TimeTable.EventList stay linked by
' reference. Menu handlers call the On* methods. Each change to the table marks the layout dirty,
' saves an undo snapshot through Tile.mTileMap, then rebuilds the list with RefreshEvents and
' reselects an item. While the layout has power, the popup handlers turn off structural edits
' (new, import, insert, delete). A GUI timer keeps the status panels and window title current.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports MILEVAN.Sim
Imports MILEVAN.Utilities

Public Class TimeTableForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Refresh "

    ''' <summary>
    ''' RefreshEvents must run before SelectFirstEvent, because SelectEvent only searches items that
    ''' already exist in mEvents.
    ''' </summary>
    Private Sub TimeTableForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Update tables.
        RefreshEvents()

        ' Select first event.
        SelectFirstEvent()
    End Sub

    Private Sub TimeTableForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close and hiding the form keeps this instance and its list alive for
        ' reuse; OnTableClose also ends up here through Me.Close.
        e.Cancel = True

        Me.Hide()
    End Sub

    ' Lists the current events status (others, current or past).
    Public Sub RefreshEventStatus()
        ' Only the status column (subitem 1) is rewritten in place, so order and selection are
        ' kept; it relies on RefreshEvents having built that subitem for every item.
        For Each item As ListViewItem In mEvents.Items
            Dim tableEvent As TimeTableEvent = CType(item.Tag, TimeTableEvent)
            item.SubItems.Item(1).Text = tableEvent.Status
        Next
    End Sub

    ' Lists the current event table, in time order.
    Public Sub RefreshEvents()
        ' Make sure that the events are always listed in order.
        [Global].Layout.TimeTable.EventList.Sort()

        ' Clear lists.
        mEvents.Items.Clear()

        ' Update content.
        For Each tableEvent As TimeTableEvent In [Global].Layout.TimeTable.EventList
            ' Create new item.
            Dim item As ListViewItem = New ListViewItem

            ' Set tag to the TimeTableEvent that is associated with this item,
            ' so we can read it back.
            item.Tag = tableEvent

            ' Set up the listing.
            item.Text = tableEvent.Time.ToString
            item.SubItems.Add(tableEvent.Status)
            If tableEvent.Description <> "" Then
                item.SubItems.Add(tableEvent.Description)
            Else
                item.SubItems.Add("<none>")
            End If

            ' Add to the list.
            mEvents.Items.Add(item)
        Next
    End Sub

    ' Select this particular event.
    Private Sub SelectEvent(ByVal tableEvent As TimeTableEvent)
        For Each item As ListViewItem In mEvents.Items
            ' The match uses Is, so only the same TimeTableEvent instance stored in Tag is
            ' selected and focused; every other item is deselected and unfocused.
            item.Selected = (item.Tag Is tableEvent)
            item.Focused = (item.Tag Is tableEvent)
        Next
    End Sub

    ' Selects the top event, by default.
    Private Sub SelectFirstEvent()
        ' On an empty table nothing is selected; otherwise item 0 is the earliest event, provided
        ' RefreshEvents has already sorted the list.
        If [Global].Layout.TimeTable.EventList.Count > 0 Then
            SelectEvent([Global].Layout.TimeTable.EventList.Item(0))
        End If
    End Sub

#End Region
#Region " Menu - Table "

    ' Create a new table.
    Private Sub OnTableNew()
        ' Clear event table.
        [Global].Layout.TimeTable.Clear()
        ' The items are cleared directly instead of calling RefreshEvents, since the table has
        ' just been emptied.
        mEvents.Items.Clear()
        [Global].Layout.Dirty = True

        ' Save in snapshot stack.
        Tile.mTileMap.SaveSnapshot()
    End Sub

    ' Import a table from XML.
    Private Sub OnTableImport()
        ' Cancelling the file dialog does nothing; a failure anywhere in the Try leaves the
        ' previous table in place and shows a message.
        If Me.mImportTableDialog.ShowDialog() = DialogResult.OK Then
            Try
                Dim table As New TimeTable
                Dim reader As StreamReader
                Dim serializer As New XmlSerializer(GetType(TimeTable))

                ' Deserialize text file to time table.
                reader = New StreamReader(mImportTableDialog.FileName)
                Dim settings As New XmlReaderSettings
                ' Documents that contain a DTD are rejected and no external references are
                ' resolved while reading.
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                Try
                    ' If Deserialize throws, Finally still closes the stream and the outer Catch
                    ' runs before the global table is replaced.
                    table = CType(serializer.Deserialize(XmlReader.Create(reader, settings)), TimeTable)
                Finally
                    reader.Close()
                End Try

                ' Update time table.
                [Global].Layout.TimeTable = table

                ' Update tables.
                RefreshEvents()

                ' Select first event.
                SelectFirstEvent()


                ' Dirty and the snapshot happen only after a successful import, matching the other
                ' edit paths.
                [Global].Layout.Dirty = True

                ' Save in snapshot stack.
                Tile.mTileMap.SaveSnapshot()
            Catch e As Exception
                ' The full exception goes to the console, and the user gets only a short message.
                Console.WriteLine(e.ToString)
                MsgBox("Could not import 'TimeTable' from the selected file.", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ' Export a table to XML.
    Private Sub OnTableExport()
        If mExportTableDialog.ShowDialog = DialogResult.OK Then
            Try
                Dim ns As XmlSerializerNamespaces
                Dim writer As StreamWriter
                Dim serializer As New XmlSerializer(GetType(TimeTable))

                ' Serialize time table to text file.
                writer = New StreamWriter(mExportTableDialog.FileName)
                ns = New XmlSerializerNamespaces()
                ' Mapping the empty prefix to the empty namespace keeps the serializer from
                ' writing its default xsi/xsd namespace declarations on the root element.
                ns.Add("", "")
                serializer.Serialize(writer, [Global].Layout.TimeTable, ns)
                writer.Close()
            Catch e As Exception
                Console.WriteLine(e.ToString)
                MsgBox("Could not export 'TimeTable' to the selected file.", MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ' Close the dialog.
    Private Sub OnTableClose()
        Me.Close()
    End Sub

#End Region
#Region " Menu - Table - Event "

    ' The user can insert an event after the focused event.
    Private Sub OnEventInsert()
        ' A new event starts at the focused event's time, so after sorting it lands beside that
        ' event; with no focus it keeps TimeTableEvent's default time.
        Dim tableEvent As New TimeTableEvent
        Dim focusedItem As ListViewItem = mEvents.FocusedItem
        If Not focusedItem Is Nothing Then
            Dim focusedTimeTableEvent As TimeTableEvent = CType(focusedItem.Tag, TimeTableEvent)
            tableEvent.Time = focusedTimeTableEvent.Time
        End If

        Dim eventDlg As New TimeTableEventProperties(tableEvent)
        ' The dialog gets the new event object, which reaches the table only if the user confirms
        ' with OK.
        Dim result As DialogResult = eventDlg.ShowDialog

        ' On cancel the table, the dirty flag and the snapshot stack stay untouched.
        If result = DialogResult.OK Then
            ' There is no undo step, this should be explicitly done.
            [Global].Layout.TimeTable.EventList.Add(tableEvent)
            [Global].Layout.Dirty = True
            Tile.mTileMap.SaveSnapshot()

            ' Make sure the events list is always listed in order.
            RefreshEvents()

            ' Select the new event.
            SelectEvent(tableEvent)
        End If
    End Sub

    ' The user can delete an event.
    Private Sub OnEventDelete()
        ' Can only delete if there is something to delete.
        Dim item As ListViewItem
        item = mEvents.FocusedItem
        If item Is Nothing Then
            Return
        End If

        ' The event is removed by the instance held in Tag, then recorded as dirty with a snapshot
        ' before the list item goes.
        [Global].Layout.TimeTable.EventList.Remove(CType(item.Tag, TimeTableEvent))
        [Global].Layout.Dirty = True
        Tile.mTileMap.SaveSnapshot()

        ' Delete the item from the listbox.
        item.Remove()

        ' Set focus to next item.
        item = mEvents.FocusedItem
        ' After removal the list view may have no focused item, for example when the list is now
        ' empty, and then nothing is selected.
        If item Is Nothing Then
            Return
        End If
        item.Selected = True
    End Sub

    ' The user can edit an event.
    Private Sub OnEventProperties()
        Dim item As ListViewItem = mEvents.FocusedItem

        If item Is Nothing Then
            Return
        Else
            ' The dialog receives the same instance that the table and Tag hold, so the list is
            ' rebuilt even on cancel; Dirty and the snapshot happen only on OK.
            Dim tableEvent As TimeTableEvent = CType(item.Tag, TimeTableEvent)
            Dim eventDlg As New TimeTableEventProperties(tableEvent)
            ' The edit may change the event's time, which is why the list is re-sorted afterwards.
            Dim result As DialogResult = eventDlg.ShowDialog

            If result = DialogResult.OK Then
                [Global].Layout.Dirty = True
                Tile.mTileMap.SaveSnapshot()
            End If

            ' Make sure the events list is always sorted.
            RefreshEvents()

            ' Selects the modified item.
            SelectEvent(tableEvent)
        End If
    End Sub

#End Region
#Region " Menu - Clock "

    ''' <summary>
    ''' Starting and stopping the clock are passed straight to the table and are public so other
    ''' code can drive the clock.
    ''' </summary>
    Public Sub OnClockStart()
        [Global].Layout.TimeTable.StartClock()
    End Sub

    Public Sub OnClockStop()
        [Global].Layout.TimeTable.StopClock()
    End Sub
    
#End Region
#Region " Menu - Events "


    Private Sub mMainMenuEvent_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainMenuEvent.Popup
        Dim singleItemSelected As Boolean
        Dim hasPower As Boolean

        hasPower = [Global].Layout.HasPower
        singleItemSelected = (mEvents.SelectedItems.Count = 1)

        ' For example, with power on and one item selected, Insert and Delete are off while
        ' Properties stays on for viewing.
        mMainMenuEventInsert.Enabled = Not hasPower
        mMainMenuEventDelete.Enabled = singleItemSelected And Not hasPower
        mMainMenuEventProperties.Enabled = singleItemSelected

        ' Update undo and redo states.
        MenuItemEventUndo.Enabled = Tile.mTileMap.CanUndo
        MenuItemEventRedo.Enabled = Tile.mTileMap.CanRedo
    End Sub

    Private Sub mEventsMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mEventsMenu.Popup
        Dim singleItemSelected As Boolean
        Dim hasPower As Boolean

        hasPower = [Global].Layout.HasPower
        singleItemSelected = (mEvents.SelectedItems.Count = 1)

        mEventsMenuInsert.Enabled = Not hasPower
        mEventsMenuDelete.Enabled = singleItemSelected And Not hasPower
        mEventsMenuProperties.Enabled = singleItemSelected
    End Sub

    Private Sub mEvents_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mEvents.ItemActivate
        OnEventProperties()
    End Sub


    Private Sub mMainMenuEventDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuEventDelete.Click
        OnEventDelete()
    End Sub

    Private Sub mMainMenuEventInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuEventInsert.Click
        OnEventInsert()
    End Sub

    Private Sub mMainMenuEventProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuEventProperties.Click
        OnEventProperties()
    End Sub

    Private Sub mEventsMenuInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mEventsMenuInsert.Click
        OnEventInsert()
    End Sub

    Private Sub mEventsMenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mEventsMenuDelete.Click
        OnEventDelete()
    End Sub

    Private Sub mEventsMenuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mEventsMenuProperties.Click
        OnEventProperties()
    End Sub

    Private Sub mMainMenuTableNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuFileNew.Click
        OnTableNew()
    End Sub

    Private Sub mMainMenuTableImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuFileImport.Click
        OnTableImport()
    End Sub

    Private Sub mMainMenuTableExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuFileExport.Click
        OnTableExport()
    End Sub

    Private Sub mMainMenuTableClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuFileClose.Click
        OnTableClose()
    End Sub

    Private Sub mMainMenuClockStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuClockStart.Click
        OnClockStart()
    End Sub

    Private Sub mMainMenuClockStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMainMenuClockStop.Click
        OnClockStop()
    End Sub

    Private Sub mMainMenuClock_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainMenuClock.Popup
        Dim hasPower As Boolean

        hasPower = [Global].Layout.HasPower

        ' Start needs power and a stopped clock; Stop is available whenever the clock runs, even
        ' after power goes off.
        mMainMenuClockStart.Enabled = hasPower And Not [Global].Layout.TimeTable.IsRunning
        mMainMenuClockStop.Enabled = [Global].Layout.TimeTable.IsRunning
    End Sub

    Private Sub mMainMenuTable_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainMenuTable.Popup
        Dim hasPower As Boolean

        hasPower = [Global].Layout.HasPower

        ' New and Import replace the whole table, so they follow the same no-power rule as Insert;
        ' Export and Close are always available.
        mMainMenuFileNew.Enabled = Not hasPower
        mMainMenuFileImport.Enabled = Not hasPower
        mMainMenuFileExport.Enabled = True
        mMainMenuFileClose.Enabled = True
    End Sub

    ''' <summary>
    ''' The timer is stopped while updating and started again after, so the next tick comes a full
    ''' interval after this update ends.
    ''' </summary>
    Private Sub mTimeTableGuiTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimeTableGuiTimer.Tick
        ' No repaints.
        mTimeTableGuiTimer.Stop()

        ' Update communication status.
        If [Global].DataLink.IsConnected = False Then
            mLinkPanel.Text = "Simulator"
        Else
            mLinkPanel.Text = "Controller"
        End If

        ' Update power status.
        If [Global].Layout.HasPower = False Then
            mPowerPanel.Text = "Power Off"
        Else
            mPowerPanel.Text = "Power On"
        End If

        Dim s As String

        ' Update the timetable title.
        s = "Time Table"
        ' For example, when connected with power on, the title becomes "Time Table [Controller]
        ' [Run]".
        If [Global].DataLink.IsConnected = False Then
            s &= " [Simulator]"
        Else
            s &= " [Controller]"
        End If
        If [Global].Layout.HasPower = False Then
            s &= " [Design]"
        Else
            s &= " [Run]"
        End If

        Me.Text = s

        ' Repaint at next refresh.
        mTimeTableGuiTimer.Start()
    End Sub

    Private Sub MenuItemEventUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEventUndo.Click
        ' After undo, the map view is repainted and the list is rebuilt from the current global
        ' table, so it shows whatever state the undo restored.
        Tile.mTileMap.Undo()
        Tile.mTileMapView.Refresh()
        RefreshEvents()
    End Sub

    Private Sub MenuItemEventRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEventRedo.Click
        ' Redo follows the same refresh steps as undo, so both views stay consistent with the
        ' restored snapshot.
        Tile.mTileMap.Redo()
        Tile.mTileMapView.Refresh()
        RefreshEvents()
    End Sub

#End Region

End Class

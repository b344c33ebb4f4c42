Imports System.IO

<Collection("Program")>
Public Class TimeTableWindowTests
    ''' <summary>
    ''' Fixture shared by every test class in the "Program" xUnit collection, so those tests never
    ''' run in parallel, and each test here starts with NewLayout.
    ''' </summary>
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    Private ReadOnly Property Window As TimeTableForm
        Get
            ' Read from MainForm's shared field on each access, so it gives whichever time table
            ' form MainForm holds at that moment.
            Return MainForm.mTimeTableForm
        End Get
    End Property

    Private Function Rows() As String()
        ' Gives one string per list row, joining the time, state and description columns with
        ' spaces, e.g. "00:00:01 Idle First"; the list is read inside P.Ui.
        Return P.Ui(Function() Window.mEvents.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text & " " & i.SubItems(2).Text).ToArray())
    End Function

    ''' <summary>
    ''' Event > Insert, with a time and description typed in the event dialog.
    ''' </summary>
    Private Sub InsertEvent(ByVal time As String, ByVal description As String)
        ' The click is posted with BeginInvoke, so P.Ui returns while the event dialog it opens is
        ' still up, and WaitFor can then find and fill that dialog.
        P.Ui(Sub() Window.BeginInvoke(New MethodInvoker(Sub() Window.mMainMenuEventInsert.PerformClick())))
        Dim dialog As TimeTableEventProperties = ProgramFixture.WaitFor(Of TimeTableEventProperties)()
        P.Ui(Sub()
                 ' The time text is parsed as a TimeSpan and added to the fixed day given in the
                 ' code, so "00:00:02" sets the picker two seconds past that day's midnight.
                 dialog.mTime.Value = New DateTime(1900, 1, 1).Add(TimeSpan.Parse(time))
                 dialog.mDescription.Text = description
                 dialog.mOK.PerformClick()
             End Sub)
        ' Returns only once the new row shows up with state Idle, so callers can read Rows
        ' straight away.
        ProgramFixture.WaitUntil(Function() Rows().Contains(time & " Idle " & description))
    End Sub

    <Fact>
    Public Sub EventsAreInsertedDeletedUndoneAndRunByTheClock()
        P.NewLayout()
        P.Command("OnViewTimeTable")
        InsertEvent("00:00:02", "Second")
        InsertEvent("00:00:01", "First")
        ' The events were inserted with the later one first, so this order shows the list is kept
        ' sorted by time.
        Assert.Equal(New String() {"00:00:01 Idle First", "00:00:02 Idle Second"}, Rows())

        ' Event > Properties edits the focused event.
        P.Ui(Sub()
                 ' The focused row decides which event Properties opens; its dialog is reached the
                 ' same posted way as in InsertEvent.
                 Window.mEvents.Items(0).Focused = True
                 Window.BeginInvoke(New MethodInvoker(Sub() Window.mMainMenuEventProperties.PerformClick()))
             End Sub)
        Dim dialog As TimeTableEventProperties = ProgramFixture.WaitFor(Of TimeTableEventProperties)()
        P.Ui(Sub()
                 dialog.mDescription.Text = "Early"
                 dialog.mOK.PerformClick()
             End Sub)
        ProgramFixture.WaitUntil(Function() Rows()(0) = "00:00:01 Idle Early")

        P.Ui(Sub()
                 Window.mEvents.Items(1).Focused = True
                 ' No dialog is handled after Delete, so the click runs directly and the list is
                 ' checked at once.
                 Window.mMainMenuEventDelete.PerformClick()
             End Sub)
        Assert.Equal(New String() {"00:00:01 Idle Early"}, Rows())
        ' Undo brings the deleted event back and Redo removes it again; both are checked by row
        ' count alone.
        P.Ui(Sub() Window.MenuItemEventUndo.PerformClick())
        Assert.Equal(2, Rows().Length)
        P.Ui(Sub() Window.MenuItemEventRedo.PerformClick())
        Assert.Equal(1, Rows().Length)

        P.Command("OnSystemPowerOn")
        P.Ui(Sub() Window.mMainMenuClockStart.PerformClick())
        Assert.Equal("Running", P.Ui(Function() Window.mStatePanel.Text))
        ' Passes as soon as the event shows Complete or the time panel reads one second, whichever
        ' is seen first.
        ProgramFixture.WaitUntil(Function() Rows()(0) = "00:00:01 Complete Early" OrElse P.Ui(Function() Window.mTimePanel.Text) = "00:00:01")
        P.Ui(Sub() Window.mMainMenuClockStop.PerformClick())
        Assert.Equal("Stopped", P.Ui(Function() Window.mStatePanel.Text))
        ' Stopping the clock puts the time panel back to zero.
        Assert.Equal("00:00:00", P.Ui(Function() Window.mTimePanel.Text))
        P.Command("OnSystemPowerOff")

        P.Ui(Sub() Window.mMainMenuFileClose.PerformClick())
        Assert.False(P.Ui(Function() Window.Visible))
    End Sub

    <Fact>
    Public Sub TableIsExportedClearedAndImportedBack()
        P.NewLayout()
        P.Command("OnViewTimeTable")
        InsertEvent("00:00:05", "Depart")
        ' A fresh GUID in the temp file name keeps runs from reading each other's exports.
        Dim file As String = Path.Combine(Path.GetTempPath(), "table-" & Guid.NewGuid().ToString() & ".xml")
        P.Ui(Sub() Window.BeginInvoke(New MethodInvoker(Sub() Window.mMainMenuFileExport.PerformClick())))
        P.AnswerFileDialog(file)
        ' Waits until the file exists and contains the description, because the export runs after
        ' the posted click.
        ProgramFixture.WaitUntil(Function() IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).Contains("Depart"))
        ' File > New empties the table, so the import that follows has to restore the row on its
        ' own.
        P.Ui(Sub() Window.mMainMenuFileNew.PerformClick())
        Assert.Empty(Rows())
        P.Ui(Sub() Window.BeginInvoke(New MethodInvoker(Sub() Window.mMainMenuFileImport.PerformClick())))
        P.AnswerFileDialog(file)
        ProgramFixture.WaitUntil(Function() Rows().SequenceEqual({"00:00:05 Idle Depart"}))

        ' A file that is no time table leaves the table as it is.
        Dim bad As String = Path.GetTempFileName()
        ' Well-formed XML, but its root is not a time table.
        IO.File.WriteAllText(bad, "<Layout/>")
        P.Ui(Sub() Window.BeginInvoke(New MethodInvoker(Sub() Window.mMainMenuFileImport.PerformClick())))
        P.AnswerFileDialog(bad)
        ' The failed import shows a message box, which is answered OK; the next line checks that
        ' the one row is still there.
        Assert.Contains("Could not import", P.AnswerMessage("OK"))
        Assert.Equal(1, Rows().Length)
        P.Command("OnViewTimeTable")
    End Sub
End Class

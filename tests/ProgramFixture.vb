Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program once for all tests, as a user does: its Main shows the trial screen, the
''' fixture clicks "Try", the splash closes itself and the main window runs on its own thread.
''' Running Main also makes the program the entry assembly, which its map view reads its tile
''' sheets from.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public ReadOnly Form As MainForm
    Private ReadOnly mUi As Thread

    Public Sub New()
        ' The README starts the program from its own folder.
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath)
        mUi = New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath))
        mUi.SetApartmentState(ApartmentState.STA)
        mUi.IsBackground = True
        mUi.Start()
        Dim trial As TrialScreen = WaitFor(Of TrialScreen)()
        trial.Invoke(Sub() trial.ButtonTry.PerformClick())
        Form = WaitFor(Of MainForm)()
        WaitUntil(Function() Tile.mTileMap IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Closes the main window with nothing to save, so the program's Main returns before the
    ''' test domain unloads.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub()
               [Global].Layout.Dirty = False
               Form.Close()
           End Sub)
        mUi.Join(10000)
    End Sub

    Public Shared Function WaitFor(Of T As Form)() As T
        Return CType(WaitForForm(Function(f) TypeOf f Is T AndAlso f.IsHandleCreated), T)
    End Function

    Public Shared Sub WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("Condition not met in time.")
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Runs code on the program's UI thread.
    ''' </summary>
    Public Sub Ui(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Ui(Of T)(ByVal func As Func(Of T)) As T
        Return CType(Form.Invoke(func), T)
    End Function

    ''' <summary>
    ''' Calls one of the main window's private command handlers (OnFileNew, OnSystemPowerOn, ...)
    ''' on the UI thread, as its menu item or toolbar button does.
    ''' </summary>
    Public Sub Command(ByVal name As String, ParamArray args As Object())
        Ui(CommandCall(name, args))
    End Sub

    ''' <summary>
    ''' Starts a command handler that opens a modal dialog, without waiting for it to return.
    ''' </summary>
    Public Sub CommandAsync(ByVal name As String, ParamArray args As Object())
        Form.BeginInvoke(CommandCall(name, args))
    End Sub

    Private Function CommandCall(ByVal name As String, ByVal args As Object()) As Action
        Dim method As MethodInfo = GetType(MainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return Sub() method.Invoke(Form, args)
    End Function

    ''' <summary>
    ''' Waits for an open form that the condition picks, and returns it.
    ''' </summary>
    Public Shared Function WaitForForm(ByVal condition As Func(Of Form, Boolean)) As Form
        Dim found As Form = Nothing
        WaitUntil(Function()
                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                          If f.Visible AndAlso condition(f) Then found = f
                      Next
                      Return found IsNot Nothing
                  End Function)
        Return found
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) (New Control() {c}).Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Answers the message box that is open by clicking its button with this text, and returns
    ''' the box's message.
    ''' </summary>
    Public Function AnswerMessage(ByVal button As String) As String
        Dim box As Form = WaitForForm(Function(f) f.GetType().Name.Contains("MessageBox"))
        Dim message As String = Nothing
        Ui(Sub()
               ' Mono's message box draws its text itself, so it is read from the box's fields.
               message = String.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box))))
               AllControls(box).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
           End Sub)
        Return message
    End Function

    ''' <summary>
    ''' Answers the open file dialog with a path, as a user types it and presses the dialog's
    ''' accept button.
    ''' </summary>
    Public Sub AnswerFileDialog(ByVal path As String)
        Dim dialog As Form = WaitForForm(Function(f) f.GetType().Name = "DialogForm")
        Ui(Sub()
               AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
               CType(dialog.AcceptButton, Button).PerformClick()
           End Sub)
    End Sub

    ''' <summary>
    ''' Lets the UI thread handle its pending messages and timers for a while.
    ''' </summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Thread.Sleep(milliseconds)
        Ui(Sub() Application.DoEvents())
    End Sub

    Public ReadOnly Property View As TileMapView
        Get
            Return Form.mTileMapView
        End Get
    End Property

    ''' <summary>
    ''' Sends a mouse event (Down, Move or Up) to the map view at the centre of a tile.
    ''' </summary>
    Public Sub Mouse(ByVal kind As String, ByVal button As MouseButtons, ByVal tile As Point)
        Ui(MouseCall(kind, button, tile))
    End Sub

    ''' <summary>
    ''' Sends a mouse event without waiting, for a tool that opens a dialog.
    ''' </summary>
    Public Sub MouseAsync(ByVal kind As String, ByVal button As MouseButtons, ByVal tile As Point)
        Form.BeginInvoke(MouseCall(kind, button, tile))
    End Sub

    Private Function MouseCall(ByVal kind As String, ByVal button As MouseButtons, ByVal tile As Point) As Action
        Dim handler As MethodInfo = GetType(TileMapView).GetMethod("TileMapView_Mouse" & kind, BindingFlags.NonPublic Or BindingFlags.Instance)
        Return Sub()
                   Dim p As Point = View.TileCoordinateToCartesian(tile)
                   handler.Invoke(View, New Object() {View, New MouseEventArgs(button, 1, p.X - View.mHScroll.Value, p.Y - View.mVScroll.Value, 0)})
               End Sub
    End Function

    ''' <summary>
    ''' Right-clicks a tile, then starts a menu action that opens a dialog, without waiting.
    ''' </summary>
    Public Sub RightClickAsync(ByVal tile As Point, ByVal action As Action(Of TileMapView))
        Mouse("Down", MouseButtons.Right, tile)
        Mouse("Up", MouseButtons.Right, tile)
        Form.BeginInvoke(New MethodInvoker(Sub() action(View)))
    End Sub

    ''' <summary>
    ''' Clicks a button of the main toolbar, by its place in TOOLBAR_BUTTONS.
    ''' </summary>
    Public Sub ToolbarClick(ByVal button As MainForm.TOOLBAR_BUTTONS)
        Dim handler As MethodInfo = GetType(MainForm).GetMethod("ToolBar1_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Ui(Sub() handler.Invoke(Form, New Object() {Form.ToolBar1, New ToolBarButtonClickEventArgs(Form.ToolBar1.Buttons(button))}))
    End Sub

    ''' <summary>
    ''' Calls a private event handler of a form on the UI thread, as its control does.
    ''' </summary>
    Public Sub Handler(ByVal target As Object, ByVal name As String)
        Dim method As MethodInfo = target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Ui(Sub() method.Invoke(target, New Object() {target, EventArgs.Empty}))
    End Sub

    Public Function TileAt(ByVal x As Integer, ByVal y As Integer) As Tile
        Return Ui(Function() Tile.mTileMap.GetTile(x, y))
    End Function

    ''' <summary>
    ''' Picks a tool (OnToolsTrack, ...) and drags it with the left button from one tile to another.
    ''' </summary>
    Public Sub Drag(ByVal tool As String, ByVal a As Point, ByVal b As Point)
        Command("OnTools" & tool)
        Mouse("Down", MouseButtons.Left, a)
        Mouse("Move", MouseButtons.Left, b)
        Mouse("Up", MouseButtons.Left, b)
    End Sub

    ''' <summary>
    ''' Right-clicks a tile, which marks it for the map's context menu, then runs a menu action.
    ''' </summary>
    Public Sub RightClick(ByVal tile As Point, ByVal action As Action(Of TileMapView))
        Mouse("Down", MouseButtons.Right, tile)
        Mouse("Up", MouseButtons.Right, tile)
        Ui(Sub() action(View))
    End Sub

    ''' <summary>
    ''' A new layout with a line of track from (4, 10) to (14, 10) and a branch at (10, 10),
    ''' which makes a turnout there; the pointer tool is picked.
    ''' </summary>
    Public Sub LayTurnout()
        NewLayout()
        Drag("Track", New Point(4, 10), New Point(14, 10))
        Drag("Track", New Point(10, 10), New Point(13, 13))
        Command("OnToolsPointer")
    End Sub

    ''' <summary>
    ''' Starts a new untitled layout with nothing to save.
    ''' </summary>
    Public Sub NewLayout()
        If [Global].DataLink.IsConnected Then Command("OnSystemDisconnect")
        If [Global].Layout.HasPower Then Command("OnSystemPowerOff")
        Ui(Sub() [Global].Layout.Dirty = False)
        Command("OnFileNew")
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

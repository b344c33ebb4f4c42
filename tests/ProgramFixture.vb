Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program once for all tests, as a user does: its Main shows the trial screen, the
''' fixture clicks "Try", the splash closes itself and the main window runs on its own thread.
''' Running Main also makes the program the entry assembly, which its map view reads its tile
''' sheets from.
''' </summary>
Public Class ProgramFixture
    Public ReadOnly Form As MainForm

    Public Sub New()
        ' The README starts the program from its own folder.
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(GetType(MainForm).Assembly.Location)
        Dim ui As New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(GetType(MainForm).Assembly.Location))
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Dim trial As TrialScreen = WaitFor(Of TrialScreen)()
        trial.Invoke(Sub() trial.ButtonTry.PerformClick())
        Form = WaitFor(Of MainForm)()
        WaitUntil(Function() Tile.mTileMap IsNot Nothing)
    End Sub

    Public Shared Function WaitFor(Of T As Form)() As T
        Dim found As T = Nothing
        WaitUntil(Function()
                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                          If TypeOf f Is T AndAlso f.IsHandleCreated Then found = CType(f, T)
                      Next
                      Return found IsNot Nothing
                  End Function)
        Return found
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
        Dim method As MethodInfo = GetType(MainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Ui(Sub() method.Invoke(Form, args))
    End Sub

    ''' <summary>
    ''' Lets the UI thread handle its pending messages and timers for a while.
    ''' </summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Thread.Sleep(milliseconds)
        Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Starts a new untitled layout with nothing to save.
    ''' </summary>
    Public Sub NewLayout()
        Ui(Sub()
               If [Global].Layout.HasPower Then [Global].Layout.PowerOff()
               [Global].Layout.Dirty = False
           End Sub)
        Command("OnFileNew")
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

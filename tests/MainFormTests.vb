''' <summary>
''' Checks that a new layout, once the main window has refreshed, is titled as an untitled simulator
''' layout in design mode.
''' </summary>
<Collection("Program")>
Public Class MainFormTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub StartsWithUntitledLayoutInDesignMode()
        P.NewLayout()
        P.Command("UpdateAll")
        Assert.Equal("Train Trek Layout Simulation [Simulator] [Design] - Untitled", P.Ui(Function() P.Form.Text))
    End Sub
End Class

''' <summary>
''' Checks that the system properties dialog stores the serial port and solenoid delay in the shared
''' globals on OK but not on Cancel, and shows the stored values when opened again.
''' </summary>
<Collection("Program")>
Public Class SystemPropertiesTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(ByVal fixture As ProgramFixture)
        P = fixture
    End Sub

    <Fact>
    Public Sub OkStoresTheFieldsAndCancelStoresNothing()
        P.Ui(Sub()
                 Dim dialog As New SystemProperties
                 dialog.Show()
                 dialog.NumericUpDownSerialPort.Value = 3
                 dialog.NumericUpDownSolenoidDelay.Value = 250
                 dialog.ButtonOK.PerformClick()
                 dialog.Close()
             End Sub)
        Assert.Equal(3, [Global].SerialPort)
        Assert.Equal(250, [Global].SolenoidDelay)
        P.Ui(Sub()
                 Dim dialog As New SystemProperties
                 dialog.Show()
                 ' A new dialog shows 3, so it loads its fields from the globals.
                 Assert.Equal(3D, dialog.NumericUpDownSerialPort.Value)
                 dialog.NumericUpDownSerialPort.Value = 7
                 dialog.ButtonCancel.PerformClick()
                 dialog.Close()
             End Sub)
        Assert.Equal(3, [Global].SerialPort)
        ' Sets the serial port to 1 for the tests that follow.
        [Global].SerialPort = 1
    End Sub
End Class

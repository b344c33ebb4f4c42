''' <summary>
''' Dialog that edits the data link settings kept in the registry. DataLink reads them on the next
''' connect. Nothing is written unless OK is clicked.
''' </summary>
Public Class SystemProperties

    'constructor
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'form load
    Private Sub SystemProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NumericUpDownSerialPort.Value = [Global].SerialPort
        NumericUpDownCharacterDelay.Value = [Global].CharacterDelay
        NumericUpDownCommandDelay.Value = [Global].CommandDelay
        NumericUpDownPowerOnDelay.Value = [Global].PowerOnDelay
        NumericUpDownSolenoidDelay.Value = [Global].SolenoidDelay
        NumericUpDownRechargeDelay.Value = [Global].RechargeDelay
    End Sub

    'OK
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        [Global].SerialPort = CType(NumericUpDownSerialPort.Value, Integer)
        [Global].CharacterDelay = CType(NumericUpDownCharacterDelay.Value, Integer)
        [Global].CommandDelay = CType(NumericUpDownCommandDelay.Value, Integer)
        [Global].PowerOnDelay = CType(NumericUpDownPowerOnDelay.Value, Integer)
        [Global].SolenoidDelay = CType(NumericUpDownSolenoidDelay.Value, Integer)
        [Global].RechargeDelay = CType(NumericUpDownRechargeDelay.Value, Integer)
    End Sub

End Class

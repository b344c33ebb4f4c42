''' <summary>
''' Dialog that edits one device's address. The device changes only when OK is clicked.
''' </summary>
Public Class DeviceProperties

    'constructor
    Public Sub New(ByVal device As Device)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'set the device
        mDevice = device

    End Sub

#Region " Form related declarations "

    'the device being edited
    Private mDevice As Device

#End Region

#Region " Form related actions "

    'form load
    Private Sub DeviceProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The control allows 0 to 255, and an address outside that range makes this assignment
        ' throw.
        NumericUpDownAddress.Value = mDevice.Address
    End Sub

    'OK
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        mDevice.Address = CType(NumericUpDownAddress.Value, Integer)
    End Sub

#End Region

End Class

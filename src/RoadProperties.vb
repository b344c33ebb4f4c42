' Packs four car check boxes into the byte Cars as a bitmask: red 1, green 2, blue 4, gray 8.
' Reading sums the checked flags, so red plus blue gives 5; setting tests each bit, so 5 checks
' red and blue, and higher bits such as 16 are ignored. The clear button sets Cars to 0,
' unchecking every box.
Partial Public Class RoadProperties

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub 'New

    Property Cars() As Byte
        Get
            Dim value As Byte = 0
            If CheckBoxRedCar.Checked Then
                value = value + 1
            End If
            If CheckBoxGreenCar.Checked Then
                value = value + 2
            End If
            If CheckBoxBlueCar.Checked Then
                value = value + 4
            End If
            If CheckBoxGrayCar.Checked Then
                value = value + 8
            End If
            Return value
        End Get
        Set(ByVal value As Byte)
            CheckBoxRedCar.Checked = ((value And 1) <> 0)
            CheckBoxGreenCar.Checked = ((value And 2) <> 0)
            CheckBoxBlueCar.Checked = ((value And 4) <> 0)
            CheckBoxGrayCar.Checked = ((value And 8) <> 0)
        End Set
    End Property

    Private Sub ButtonClearCars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearCars.Click
        Me.Cars = 0
    End Sub

End Class

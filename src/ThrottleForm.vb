' A throttle for one locomotive, chosen by the address spinner. Each handler scans the global
' locomotive list and applies its change to every device whose Address matches; if none match,
' nothing happens. A repeating timer reads the matching device back into the controls, marks it
' Selected and clears Selected on the others, and enables the control panel only while the layout
' has power. The mRefreshing flag links the two directions: the timer sets it around its checkbox
' updates so the CheckedChanged handlers don't send those values back to a device.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class ThrottleForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mThrottleGuiTimer.Enabled = True
    End Sub

    ' Set while the timer shows the engine's values in the controls.
    Private mRefreshing As Boolean

    'form load
    Private Sub ThrottleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    'form is closing
    Private Sub ThrottleForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        'make sure it is not unloaded but just hidden
        e.Cancel = True
        ' Cancelling and then hiding keeps this instance and its timer alive so the form can be
        ' shown again; while hidden, each tick returns at once.
        Me.Hide()
    End Sub

    'the velocity trackbar affects one train
    Private Sub TrackBarVelocity_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBarVelocity.Scroll
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)

        'change velocity on the selected train
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                ' The trackbar position is scaled by 14 / Maximum, so with a Maximum of 100 a
                ' Value of 50 gives 7; the timer applies the inverse scale to show it again.
                d.Velocity = 14 * TrackBarVelocity.Value / TrackBarVelocity.Maximum
            End If
        Next d
    End Sub
    
    'change direction button pressed
    Private Sub ButtonDirection_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles ButtonDirection.Click
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                ' The direction is flipped, not set, so each click reverses whatever the device
                ' currently has.
                d.OnToggleDirection()
            End If
        Next d
    End Sub
    
    ''' <summary>
    ''' The timer is stopped while the controls are rewritten and started again at the end, so ticks
    ''' don't pile up during the refresh; the early visibility exit comes before Stop, so a hidden
    ''' form leaves the timer running.
    ''' </summary>
    Private Sub mThrottleGuiTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mThrottleGuiTimer.Tick

        'bail out if we not visible
        If Not Me.Visible Then Exit Sub

        'stop the timer
        mThrottleGuiTimer.Stop()

        'veriables 
        Dim direction As String = "None"
        Dim value As Integer = 0
        Dim commandValue As Integer = 0
        Dim address As Integer
        Dim enables As Boolean = False
        Dim lights As Boolean = False
        Dim brakes As Boolean = False
        Dim inertia As Boolean = False
        Dim f1 As Boolean = False
        Dim f2 As Boolean = False
        Dim f3 As Boolean = False
        Dim f4 As Boolean = False

        'initialize
        address = CInt(NumericUpDownAddress.Value)
        enables = False

        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            ' With power off, no device matches, so all are deselected and the all-false, zero
            ' defaults are shown; if several devices share the address, the last one in the list
            ' decides what is shown.
            If d.Address = address And [Global].Layout.HasPower And Me.Visible Then
                enables = True
                d.Selected = True
                If (d.Direction > 0) Then
                    direction = "Forward"
                Else
                    direction = "Reverse"
                End If
                ' Inverse of the scroll mapping: a Velocity of 7 with a Maximum of 100 gives 50;
                ' CInt rounds to the nearest whole step.
                value = CInt(d.Velocity * TrackBarVelocity.Maximum / 14)
                ' The commanded velocity uses the same scale, so the second bar can show the
                ' requested speed beside the current one.
                commandValue = CInt(d.CommandVelocity * TrackBarVelocity.Maximum / 14)
                lights = d.LightsEnabled
                brakes = d.BrakesEnabled
                inertia = d.InertiaEnabled
                f1 = d.EnableF1
                f2 = d.EnableF2
                f3 = d.EnableF3
                f4 = d.EnableF4
            Else
                d.Selected = False
            End If
        Next d
        LabelDirection.Text = direction
        ' Setting Checked raises the CheckedChanged handlers; while mRefreshing is set they write
        ' nothing back, so the all-false defaults shown when power is off reach no device.
        ' TrackBar.Scroll is not raised by setting Value in code.
        mRefreshing = True
        mLights.Checked = lights
        mBrakes.Checked = brakes
        mInertia.Checked = inertia
        CheckBoxF1.Checked = f1
        CheckBoxF2.Checked = f2
        CheckBoxF3.Checked = f3
        CheckBoxF4.Checked = f4
        mRefreshing = False
        TrackBarVelocity.Value = value
        mCommandVelocity.Value = commandValue
        ' Disabling the container greys out every child control whenever no powered device matches
        ' the address.
        mControls.Enabled = enables

        ' The title shows whether commands go to a connected controller or to the simulator.
        If [Global].DataLink.IsConnected Then
            Me.Text = "Throttle [Controller]"
        Else
            Me.Text = "Throttle [Simulator]"
        End If
        'enable the timer
        mThrottleGuiTimer.Start()

    End Sub

    Private Sub mEmergencyStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mEmergencyStop.Click
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                ' Every device at the address is sent the stop, not only the first match.
                d.EmergencyStop()
            End If
        Next d
    End Sub

    Private Sub mLights_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mLights.CheckedChanged
        If mRefreshing Then Exit Sub
        'for TESTING only
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                If Not d.Locomotive Is Nothing Then
                    ' A redraw is requested only when a Locomotive object is attached to the
                    ' device, and it is requested before the lights flag changes.
                    d.Locomotive.Invalidate()
                End If
                d.LightsEnabled = mLights.Checked
            End If
        Next d
    End Sub

    'not all functions are lockable
    'turn off F1
    Private Sub CheckBoxF1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxF1.CheckedChanged
        If mRefreshing Then Exit Sub
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                ' F1 to F4 each set one function flag on the matching devices; unlike the timer,
                ' these handlers write the checkbox state straight to the device.
                d.EnableF1 = CheckBoxF1.Checked
            End If
        Next d
    End Sub
    'turn off F2
    Private Sub CheckBoxF2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxF2.CheckedChanged
        If mRefreshing Then Exit Sub
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                d.EnableF2 = CheckBoxF2.Checked
            End If
        Next d
    End Sub
    'turn off F3
    Private Sub CheckBoxF3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxF3.CheckedChanged
        If mRefreshing Then Exit Sub
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                d.EnableF3 = CheckBoxF3.Checked
            End If
        Next d
    End Sub
    'turn off F4
    Private Sub CheckBoxF4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxF4.CheckedChanged
        If mRefreshing Then Exit Sub
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                d.EnableF4 = CheckBoxF4.Checked
            End If
        Next d
    End Sub


    ''' <summary>
    ''' Brakes and inertia follow the same pattern, ignoring changes made by the timer refresh.
    ''' </summary>
    Private Sub mBrakes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBrakes.CheckedChanged
        If mRefreshing Then Exit Sub
        'for TESTING only
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                d.BrakesEnabled = mBrakes.Checked
            End If
        Next d
    End Sub

    Private Sub mInertia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mInertia.CheckedChanged
        If mRefreshing Then Exit Sub
        'for TESTING only
        Dim address As Integer
        address = CInt(NumericUpDownAddress.Value)
        For Each d As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
            If d.Address = address Then
                d.InertiaEnabled = mInertia.Checked
            End If
        Next d
    End Sub

    ''' <summary>
    ''' Power is toggled from the current HasPower state; the next timer tick then enables or
    ''' disables the controls to match.
    ''' </summary>
    Private Sub ButtonTogglePower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If [Global].Layout.HasPower = False Then
            [Global].Layout.PowerOn()
        Else
            [Global].Layout.PowerOff()
        End If
    End Sub

End Class

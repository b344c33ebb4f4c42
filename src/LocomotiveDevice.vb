' Links one device to a locomotive on the layout and turns throttle calls into a ramped speed and
' direction. That result either drives the simulated locomotive or goes out as byte commands over
' the data link. OnForward, OnReverse, OnStop and the other throttle calls write the momentum
' filter's inputs. LocomotiveDeviceList's timer calls UpdateMomentumFilter to move the filter's
' outputs toward those inputs. UpdateDataLink reads the outputs and flags, compares them with what
' the previous pass saw, and sends bytes only for what changed. RestoreDefaults brings inputs,
' outputs and both sets of target and actual fields to one matching idle state, so no command goes
' out until something changes.
Option Strict Off
Option Explicit On

Public Class LocomotiveDevice
    Inherits Device

    Public Sub New()
        MyBase.New()
    End Sub

    'locomotive attachment

    Private mLocomotive As Locomotive
    ''' <summary>
    ''' Setting a locomotive copies its X and Y onto this device. Setting Nothing clears the link
    ''' but keeps the last coordinates. The value is not serialized; LocomotiveDeviceList.Resolve
    ''' rebuilds the link from X and Y.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Locomotive() As Locomotive
        Get
            Locomotive = mLocomotive
        End Get
        Set(ByVal Value As Locomotive)
            mLocomotive = Value
            If Value Is Nothing Then Exit Property
            X = Value.X
            Y = Value.Y
        End Set
    End Property

    Private mDefaultAccelTime As Double = 1.0#
    ''' <summary>
    ''' Saved as the AccelTime attribute. Only RestoreDefaults copies it into the filter;
    ''' OnAccelTime changes the filter's ramp time without touching this saved value.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("AccelTime")> Public Property DefaultAccelTime() As Double
        Get
            DefaultAccelTime = mDefaultAccelTime
        End Get
        Set(ByVal Value As Double)
            mDefaultAccelTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the attached locomotive. With none attached, it reads False and writes are
    ''' dropped.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Selected() As Boolean
        Get
            If mLocomotive Is Nothing Then Return False
            Return mLocomotive.Selected
        End Get
        Set(ByVal Value As Boolean)
            If mLocomotive Is Nothing Then Exit Property
            mLocomotive.Selected = Value
        End Set
    End Property

    'locomotive commands

    Private mMomentumFilter As New MomentumFilter
    ''' <summary>
    ''' The throttle setpoint, held as the filter's input, which clamps it to 0 through 14. Setting
    ''' 20 reads back as 14, and setting -3 reads back as 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Velocity() As Double
        Get
            Return mMomentumFilter.InputVelocity
        End Get
        Set(ByVal Value As Double)
            mMomentumFilter.InputVelocity = Value
        End Set
    End Property

    ''' <summary>
    ''' The sign carries the direction: OnForward writes 1 and OnReverse writes -1. The filter
    ''' stores any value unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Direction() As Double
        Get
            Return mMomentumFilter.InputDirection
        End Get
        Set(ByVal Value As Double)
            mMomentumFilter.InputDirection = Value
        End Set
    End Property

    ''' <summary>
    ''' The filter's ramped output, which lags Velocity by the acceleration ramp. UpdateDataLink
    ''' sends this value, not the raw input.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property CommandVelocity() As Double
        Get
            Return mMomentumFilter.OutputVelocity
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property CommandDirection() As Double
        Get
            Return mMomentumFilter.OutputDirection
        End Get
    End Property

    Private mLightsEnabled As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> Public Property LightsEnabled() As Boolean
        Get
            LightsEnabled = mLightsEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Returns before doing anything when the value is unchanged, so the locomotive is
            ' redrawn only on a real change.
            If Value = mLightsEnabled Then Exit Property
            mLightsEnabled = Value
            If mLocomotive Is Nothing Then Exit Property
            mLocomotive.Invalidate()
        End Set
    End Property

    Public Sub EmergencyStop()
        Velocity = 0.0#
        ' Reset copies the now-zero input into the output, so CommandVelocity drops to 0 at once
        ' instead of ramping down as it does after OnStop.
        mMomentumFilter.Reset()
    End Sub

    Public Sub OnStop()
        ' Only the input changes. With AccelTime 1 the output falls 14 steps per second, so from
        ' step 7 it reaches 0 after about 0.5 s of ticks.
        Velocity = 0.0#
    End Sub

    Public Sub OnForward(ByVal velocity As Double)
        Direction = 1.0#
        Me.Velocity = velocity
    End Sub

    Public Sub OnReverse(ByVal velocity As Double)
        Direction = -1.0#
        Me.Velocity = velocity
    End Sub

    Public Sub OnAccelTime(ByVal time As Double)
        ' The filter clamps negative times to 0. A time of 0 makes the output follow the input on
        ' the next update, with no ramp.
        mMomentumFilter.AccelTime = time
    End Sub

    Public Sub OnToggleDirection()
        ' If the sign flips while moving, the filter first ramps speed down to zero and only then
        ' adopts the new direction.
        Direction = -Direction
    End Sub

    'device features

    Private mEnableF1 As Boolean = False
    ''' <summary>
    ''' A plain flag with no side effects; F2 to F4 below work the same way. UpdateDataLink folds F1
    ''' to F4 into one feature byte. Not serialized.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property EnableF1() As Boolean
        Get
            EnableF1 = mEnableF1
        End Get
        Set(ByVal Value As Boolean)
            mEnableF1 = Value
        End Set
    End Property

    Private mEnableF2 As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> Public Property EnableF2() As Boolean
        Get
            EnableF2 = mEnableF2
        End Get
        Set(ByVal Value As Boolean)
            mEnableF2 = Value
        End Set
    End Property

    Private mEnableF3 As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> Public Property EnableF3() As Boolean
        Get
            EnableF3 = mEnableF3
        End Get
        Set(ByVal Value As Boolean)
            mEnableF3 = Value
        End Set
    End Property

    Private mEnableF4 As Boolean = False
    <System.Xml.Serialization.XmlIgnore()> Public Property EnableF4() As Boolean
        Get
            EnableF4 = mEnableF4
        End Get
        Set(ByVal Value As Boolean)
            mEnableF4 = Value
        End Set
    End Property

    'device feature properties

    <System.Xml.Serialization.XmlIgnore()> Public Property BrakesEnabled() As Boolean
        Get
            ' While set, the filter treats the input velocity as 0 on every update. The locomotive
            ' ramps to a stop, but Velocity keeps its value, so motion resumes when the brakes are
            ' cleared.
            BrakesEnabled = mMomentumFilter.BrakesEnabled
        End Get
        Set(ByVal Value As Boolean)
            mMomentumFilter.BrakesEnabled = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> Public Property InertiaEnabled() As Boolean
        Get
            ' When disabled, each filter update copies input straight to output, the same as an
            ' AccelTime of 0.
            InertiaEnabled = mMomentumFilter.Enabled
        End Get
        Set(ByVal Value As Boolean)
            mMomentumFilter.Enabled = Value
        End Set
    End Property

    'device update

    Private Shared mForwardFormat As String = "Locomotive {0} Forward {1} Lights {2}"
    ''' <summary>
    ''' Both formats take the address, the speed step and the lights flag. They are used only for
    ''' verbose data link tracing.
    ''' </summary>
    Private Shared mReverseFormat As String = "Locomotive {0} Reverse {1} Lights {2}"

    ''' <summary>
    ''' The Target fields hold what this UpdateDataLink pass read. The Actual fields below hold what
    ''' the previous pass saw. A command goes out only where the two differ.
    ''' </summary>
    Private mTargetVelocity As Double = 0.0#
    Private mTargetDirection As Double = 1.0#
    Private mTargetLights As Integer = 0
    Private mTargetF1 As Integer = 0
    Private mTargetF2 As Integer = 0
    Private mTargetF3 As Integer = 0
    Private mTargetF4 As Integer = 0

    Private mActualVelocity As Double = 0.0#
    Private mActualDirection As Double = 1.0#
    Private mActualLights As Integer = 0
    Private mActualF1 As Integer = 0
    Private mActualF2 As Integer = 0
    Private mActualF3 As Integer = 0
    Private mActualF4 As Integer = 0

    ''' <summary>
    ''' The last speed step sent, always between 0 and 14; only a velocity change that lands on a
    ''' different step updates it.
    ''' </summary>
    Private mSetpoint As Integer = 0

    ''' <summary>
    ''' Runs the simulated locomotive only while the data link is down, the layout has power and a
    ''' locomotive is attached, so the simulator and the hardware never both drive one device in the
    ''' same pass.
    ''' </summary>
    Public Overrides Sub UpdateSimulator(ByVal dt As Double)
        If [Global].DataLink.IsConnected Then Exit Sub
        If Not [Global].Layout.HasPower Then Exit Sub
        If Locomotive Is Nothing Then Exit Sub
        Locomotive.Update(dt)
    End Sub

    ''' <summary>
    ''' Gathers the filter outputs and flags as targets. It sends a speed, direction and lights byte
    ''' when any of those changed, and a feature byte when any F flag changed. It then records every
    ''' target as actual, so the same state is never resent.
    ''' </summary>
    Public Overrides Sub UpdateDataLink()

        Dim data As Integer
        Dim speedStep As Integer

        If Not [Global].DataLink.IsConnected Then Exit Sub

        'query the command input data
        mTargetDirection = mMomentumFilter.OutputDirection
        mTargetVelocity = mMomentumFilter.OutputVelocity
        If LightsEnabled Then
            mTargetLights = 1
        Else
            mTargetLights = 0
        End If
        If EnableF1 Then
            mTargetF1 = 1
        Else
            mTargetF1 = 0
        End If
        If EnableF2 Then
            mTargetF2 = 1
        Else
            mTargetF2 = 0
        End If
        If EnableF3 Then
            mTargetF3 = 1
        Else
            mTargetF3 = 0
        End If
        If EnableF4 Then
            mTargetF4 = 1
        Else
            mTargetF4 = 0
        End If

        'update forward/reverse and speed/lights

        Dim canUpdate As Boolean = False
        Dim featuresChanged As Boolean
        Dim directionChanged As Boolean = False

        If mActualDirection <> mTargetDirection Then
            canUpdate = True
            directionChanged = True
        End If

        If mActualVelocity <> mTargetVelocity Then

            ' CInt rounds to the nearest whole step with ties to even, so 6.7 gives 7 and 2.5
            ' gives 2. A change within one step, such as 4.2 to 4.4, sends nothing unless
            ' direction or lights also changed.
            speedStep = CInt(mTargetVelocity)

            If speedStep < 0 Then
                speedStep = 0
            ElseIf speedStep > 14 Then
                speedStep = 14
            End If

            If speedStep <> mSetpoint Then
                mSetpoint = speedStep
                canUpdate = True
            End If

        End If

        ' A lights-only change resends the current setpoint with the lights bit added, so step 3
        ' with lights on goes out as 3 + 16 = 19.
        If mActualLights <> mTargetLights Then
            canUpdate = True
        End If

        If canUpdate Then

            'Verbose debug output
            If DebugDataLinkVerbose Then

                If mTargetDirection > 0 Then
                    Console.WriteLine(mForwardFormat, Address, mSetpoint, mTargetLights)
                Else
                    Console.WriteLine(mReverseFormat, Address, mSetpoint, mTargetLights)
                End If

            End If

            If directionChanged Then
                ' On a direction change, byte 15 goes first and the setpoint follows only if above
                ' zero. Lights add 16, so step 5 with lights on sends 21, and the largest byte is
                ' 15 + 16 = 31, a direction change with the lights on.
                [Global].DataLink.SendCommand(CByte(15 + (mTargetLights * 16)), CByte(Address))
                If mSetpoint > 0 Then
                    [Global].DataLink.SendCommand(CByte(mSetpoint + (mTargetLights * 16)), CByte(Address))
                End If
            Else
                [Global].DataLink.SendCommand(CByte(mSetpoint + (mTargetLights * 16)), CByte(Address))
            End If

        End If

        'update remote features

        featuresChanged = False

        If mActualF1 <> mTargetF1 Then featuresChanged = True
        If mActualF2 <> mTargetF2 Then featuresChanged = True
        If mActualF3 <> mTargetF3 Then featuresChanged = True
        If mActualF4 <> mTargetF4 Then featuresChanged = True

        If featuresChanged Then

            If DebugDataLinkVerbose Then
                Console.WriteLine("F1 {0} F2 {1} F3 {2} F4 {3}", mTargetF1, mTargetF2, mTargetF3, mTargetF4)
            End If
            ' F1 to F4 are bits 0 to 3. With F1 and F3 on, data is 1 + 4 = 5 and the byte sent is
            ' 64 + 5 = 69; with all four on it is 79.
            data = (mTargetF1 * 1) + (mTargetF2 * 2) + (mTargetF3 * 4) + (mTargetF4 * 8)
            [Global].DataLink.SendCommand(CByte(64 + data), CByte(Address))

        End If

        ' These are copied whether or not anything was sent, so each change is acted on once.
        mActualDirection = mTargetDirection
        mActualVelocity = mTargetVelocity
        mActualLights = mTargetLights
        mActualF1 = mTargetF1
        mActualF2 = mTargetF2
        mActualF3 = mTargetF3
        mActualF4 = mTargetF4

    End Sub

    ''' <summary>
    ''' Returns everything to forward and stopped, with lights and features off, inertia on and
    ''' brakes off. Because targets and actuals then match, the next UpdateDataLink sends nothing
    ''' until something changes.
    ''' </summary>
    Public Overrides Sub RestoreDefaults()

        Velocity = 0.0#
        Direction = 1.0#
        LightsEnabled = False
        BrakesEnabled = False
        InertiaEnabled = True
        EnableF1 = False
        EnableF2 = False
        EnableF3 = False
        EnableF4 = False

        mMomentumFilter.AccelTime = DefaultAccelTime
        mMomentumFilter.InputVelocity = Velocity
        mMomentumFilter.InputDirection = Direction
        ' Reset comes after writing the inputs, so the output starts at the idle values instead of
        ' ramping toward them.
        mMomentumFilter.Reset()

        mTargetDirection = 1.0#
        mTargetVelocity = 0.0#
        mTargetLights = 0
        mTargetF1 = 0
        mTargetF2 = 0
        mTargetF3 = 0
        mTargetF4 = 0

        mActualDirection = 1.0#
        mActualVelocity = 0.0#
        mActualLights = 0
        mActualF1 = 0
        mActualF2 = 0
        mActualF3 = 0
        mActualF4 = 0

        mSetpoint = 0

    End Sub

    ''' <summary>
    ''' LocomotiveDeviceList calls this on every timer tick with the elapsed seconds. Rewriting the
    ''' inputs passes them through the filter's clamps before Update advances the ramp by dt.
    ''' </summary>
    Public Sub UpdateMomentumFilter(ByVal dt As Double)
        mMomentumFilter.InputVelocity = Velocity
        mMomentumFilter.InputDirection = Direction
        mMomentumFilter.Update(dt)
    End Sub

End Class

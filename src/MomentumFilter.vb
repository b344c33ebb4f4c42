Option Strict Off
Option Explicit On

Public Class MomentumFilter

    'momentum filter implements a trapezoid function for direction and
    'speed, allowing loco to change speeds instantly but accel smoothly

    'also includes a brake flag to disable input velocity

    'note that momentum filter is time-invariant and must be clocked
    'with a constant delta time to calculate proper acceleration, but
    'user writes only input velocity and direction, filter goal is to
    'output appropriate changing command to match where we are to where
    'we want to be in the requested amount of time

    Public Sub New()

        MyBase.New()

    End Sub

    'momentum filter configuration

    Private mEnabled As Boolean = True

    Public Property Enabled() As Boolean
        Get
            Enabled = mEnabled
        End Get
        Set(ByVal Value As Boolean)
            mEnabled = Value
        End Set
    End Property

    Private mBrakesEnabled As Boolean = False

    Public Property BrakesEnabled() As Boolean
        Get
            BrakesEnabled = mBrakesEnabled
        End Get
        Set(ByVal Value As Boolean)
            mBrakesEnabled = Value
        End Set
    End Property

    'time in seconds to accelerate/decelerate to maximum or minimum velocity
    Private mAccelTime As Double = 1.0#

    Public Property AccelTime() As Double
        Get
            AccelTime = mAccelTime
        End Get
        Set(ByVal Value As Double)
            ' A negative time becomes 0, which makes Update pass input straight to output.
            If Value < 0.0# Then Value = 0.0#
            mAccelTime = Value
        End Set
    End Property

    'momentum filter inputs

    'limit maximum velocity to top speed
    Private mInputVelocity As Double = 0.0#
    Public Property InputVelocity() As Double
        Get
            InputVelocity = mInputVelocity
        End Get
        Set(ByVal Value As Double)
            If Value < 0.0# Then Value = 0.0#
            ' 0..14 is the speed step range. LocomotiveDevice uses the same limit when it builds
            ' the setpoint.
            If Value > 14.0# Then Value = 14.0#
            mInputVelocity = Value
        End Set
    End Property

    'allow direction to be any value
    Private mInputDirection As Double = 1.0#
    Public Property InputDirection() As Double
        Get
            InputDirection = mInputDirection
        End Get
        Set(ByVal Value As Double)
            ' Update compares direction exactly, so any value that differs from the output
            ' direction counts as a reversal.
            mInputDirection = Value
        End Set
    End Property

    'momentum filter outputs

    Private mOutputVelocity As Double = 0.0#
    Public ReadOnly Property OutputVelocity() As Double
        Get
            Return mOutputVelocity
        End Get
    End Property

    Private mOutputDirection As Double = 1.0#
    Public ReadOnly Property OutputDirection() As Double
        Get
            Return mOutputDirection
        End Get
    End Property

    'momentum filter is clocked with dt in seconds

    Public Sub Update(ByVal dt As Double)

        ' Brakes override only this local copy, so releasing them resumes the stored input
        ' velocity.
        Dim inputVel As Double = mInputVelocity
        Dim inputDir As Double = mInputDirection
        Dim maxSpeedRaise As Double

        'force zero velocity input if brakes enabled
        If BrakesEnabled Then inputVel = 0.0#

        'updating filter forces instantaneous change when filter disabled
        'or acceleration time set to zero for instantaneous out = in case
        If mAccelTime = 0.0# Or Not Enabled Then
            mOutputVelocity = inputVel
            mOutputDirection = inputDir
            Exit Sub
        End If

        ' For example, AccelTime 2 gives 7 steps per second. A 0.1 s tick then changes speed by
        ' 0.7, and 0 to 14 takes 2 s.
        maxSpeedRaise = 14.0# / mAccelTime 'full speed range per acceleration time

        ' During a reversal the old direction is kept while speed ramps to zero. Direction flips
        ' in the tick that reaches zero, and speed climbs from the next tick.
        If mOutputDirection <> inputDir Then

            'sign of direction has changed
            'first step sign change while reducing speed to zero
            'speed goes to zero straight-line as input goes zero
            mOutputVelocity -= maxSpeedRaise * dt
            If mOutputVelocity < 0.0# Then

                'speed hit zero, start climbing in new direction
                mOutputVelocity = 0.0#
                mOutputDirection = inputDir

            End If

        ElseIf mOutputVelocity > inputVel Then

            'direction is steady but speed is high, reduce speed
            mOutputVelocity -= maxSpeedRaise * dt
            ' Clamped so the ramp stops at the target instead of overshooting.
            If mOutputVelocity < inputVel Then mOutputVelocity = inputVel

        ElseIf mOutputVelocity < inputVel Then

            'direction is steady but speed is low, increase speed
            mOutputVelocity += maxSpeedRaise * dt
            ' Same clamp for the rising ramp.
            If mOutputVelocity > inputVel Then mOutputVelocity = inputVel

        End If

    End Sub

    Public Sub Reset()
        'cold start: set output same as input.  This is only good when in
        'idle state, running may be disrupted when next decel curve starts
        mOutputVelocity = mInputVelocity
        mOutputDirection = mInputDirection
    End Sub

End Class

' Ties a device to a turnout and drives its two-position solenoid over the data link. OnStraight,
' OnCurved and OnToggle change only the requested state and redraw. UpdateDataLink later compares
' that state with the last one sent. On a difference it pulses the matching solenoid, releases
' both solenoids and waits, blocking the calling thread for both delays.
Option Strict Off
Option Explicit On

Public Class TurnoutDevice
    Inherits Device

    Public Sub New()

        MyBase.new()

    End Sub

    'solenoid pulse and recharge delays in milliseconds
    Public Shared mSolenoidDelay As Integer
    ''' <summary>
    ''' These are Shared, so one pair of delays applies to every turnout; an unassigned Integer is
    ''' 0.
    ''' </summary>
    Public Shared mRechargeDelay As Integer

    Private mTurnout As Turnout
    ''' <summary>
    ''' Setting copies the turnout's X and Y onto the device. Setting Nothing leaves the coordinates
    ''' as they were.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Turnout() As Turnout
        Get
            Turnout = mTurnout
        End Get
        Set(ByVal Value As Turnout)
            mTurnout = Value
            If Value Is Nothing Then Exit Property
            X = Value.X
            Y = Value.Y
        End Set
    End Property

    Public Sub Invalidate()
        If Me.Turnout Is Nothing Then Exit Sub
        Me.Turnout.Invalidate()
    End Sub

    'turnout state
    Private mState As STATE_ENUM = STATE_ENUM.STRAIGHT

    Public ReadOnly Property State() As STATE_ENUM
        Get
            Return mState
        End Get
    End Property

    ''' <summary>
    ''' Two toggles before the next UpdateDataLink leave the state as last sent, so no pulse goes
    ''' out.
    ''' </summary>
    Public Sub OnToggle()
        If mState = STATE_ENUM.STRAIGHT Then
            OnCurved()
        Else
            OnStraight()
        End If
    End Sub

    Public Sub OnStraight()
        mState = STATE_ENUM.STRAIGHT
        Invalidate()
    End Sub

    Public Sub OnCurved()
        mState = STATE_ENUM.CURVED
        Invalidate()
    End Sub

    'device update

    Private mTargetState As STATE_ENUM = STATE_ENUM.STRAIGHT
    Private mActualState As STATE_ENUM = STATE_ENUM.STRAIGHT

    Public Overrides Sub UpdateDataLink()

        If Not [Global].DataLink.IsConnected Then Exit Sub

        mTargetState = mState

        'sends one command to pulse the solenoid for the requested
        'position, then another command to release the solenoids
        If mTargetState <> mActualState Then
            Select Case mTargetState
                Case STATE_ENUM.STRAIGHT
                    If DebugDataLinkVerbose Then
                        Console.WriteLine("Turnout {0} Straight", Address)
                    End If
                    ' Byte 33 pulses straight and byte 34 pulses curved. The release byte 32 below
                    ' is sent without an address.
                    [Global].DataLink.SendCommand(CByte(33), Address)
                    System.Threading.Thread.Sleep(mSolenoidDelay)
                Case STATE_ENUM.CURVED
                    If DebugDataLinkVerbose Then
                        Console.WriteLine("Turnout {0} Curved", Address)
                    End If
                    [Global].DataLink.SendCommand(CByte(34), Address)
                    System.Threading.Thread.Sleep(mSolenoidDelay)
            End Select
            'kill both solenoids
            [Global].DataLink.SendCommand(CByte(32))
            'wait for the solenoids to recharge
            System.Threading.Thread.Sleep(mRechargeDelay)
            'remember what we sent
            mActualState = mTargetState
        End If

    End Sub

    ''' <summary>
    ''' Resetting the target and actual states along with the requested state means the next poll
    ''' sends no pulse.
    ''' </summary>
    Public Overrides Sub RestoreDefaults()
        mState = STATE_ENUM.STRAIGHT
        mTargetState = STATE_ENUM.STRAIGHT
        mActualState = STATE_ENUM.STRAIGHT
        Invalidate()
    End Sub

    Public Enum STATE_ENUM
        STRAIGHT
        CURVED
    End Enum

End Class

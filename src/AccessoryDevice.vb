' Models a two-state accessory placed at a tile coordinate and drives the matching hardware over
' the global data link. The UI changes only mState through OnToggle, OnRed and OnGreen, and
' redraws the tile each time. UpdateDataLink sends a command only when that requested state
' differs from mActualState, the last state sent. RestoreDefaults resets all three state fields
' together.
Option Strict On
Imports System.Drawing
Imports System.Threading

Public Class AccessoryDevice
  Inherits Device

  Public Sub Invalidate()
    Tile.mTileMapView.InvalidateFromTileCoordinate(New Point(X, Y))
  End Sub

  Public Enum STATE_ENUM
    RED = 0
    GREEN = 1
  End Enum

  ''' <summary>
  ''' mState is what the user asked for. mActualState is what was last sent. Both start RED, so
  ''' nothing is sent until the user first changes the state.
  ''' </summary>
  Private mState As AccessoryDevice.STATE_ENUM = STATE_ENUM.RED
  Private mActualState As AccessoryDevice.STATE_ENUM = STATE_ENUM.RED
  Private mTargetState As AccessoryDevice.STATE_ENUM = STATE_ENUM.RED

  Public ReadOnly Property State() As STATE_ENUM
    Get
      Return mState
    End Get
  End Property


  Public Sub OnToggle()
    If mState = STATE_ENUM.RED Then
      OnGreen()
    Else
      OnRed()
    End If
  End Sub


  Public Sub OnRed()
    mState = STATE_ENUM.RED
    Invalidate()
  End Sub

  Public Sub OnGreen()
    mState = STATE_ENUM.GREEN
    Invalidate()
  End Sub

  Public Overrides Sub UpdateDataLink()
    If [Global].DataLink.IsConnected Then
      mTargetState = mState
      ' Only a change is sent. For example, toggling twice between updates leaves the target equal
      ' to the actual state, so no command goes out.
      If mTargetState <> mActualState Then
        Select Case mTargetState
          Case STATE_ENUM.GREEN
            If [Global].DebugDataLinkVerbose Then Console.WriteLine("Accessory {0} On", Address)
            [Global].DataLink.SendCommand(&H21, CByte(Address))
            Thread.Sleep(TurnoutDevice.mSolenoidDelay)

          Case STATE_ENUM.RED
            If [Global].DebugDataLinkVerbose Then Console.WriteLine("Accessory {0} Off", Address)
            [Global].DataLink.SendCommand(&H22, CByte(Address))
            Thread.Sleep(TurnoutDevice.mSolenoidDelay)
        End Select
        ' After either command, &H20 is sent. The recharge delay is then waited out before the
        ' state counts as actual. These sleeps block the calling thread.
        [Global].DataLink.SendCommand(&H20)
        Thread.Sleep(TurnoutDevice.mRechargeDelay)
        mActualState = mTargetState
      End If
    End If
  End Sub

  Public Sub OnProperties()
    Dim properties As New DeviceProperties(Me)
    properties.Text = "Accessory Properties"
    properties.ShowDialog()
  End Sub

  ''' <summary>
  ''' Setting the actual state to RED as well means the next update sends nothing, even if the
  ''' hardware is green.
  ''' </summary>
  Public Overrides Sub RestoreDefaults()
    mState = STATE_ENUM.RED
    mTargetState = STATE_ENUM.RED
    mActualState = STATE_ENUM.RED
    Invalidate()
  End Sub

End Class

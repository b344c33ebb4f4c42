Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

''' <summary>
''' One step of a timetable event: a function sent to the device of a kind at an address, with
''' optional data. Saved as attributes of the Command element.
''' </summary>
Public Class Command
    Implements ICloneable

    ''' <summary>
    ''' With these defaults a new Command reads as "Locomotive 1 Stop" and carries no data.
    ''' </summary>
    Private mDevice As String = "Locomotive"
    Private mFunction As String = "Stop"
    Private mAddress As Integer = 1
    Private mData As String

    ''' <summary>
    ''' Time the running command first executed, for the clock delay.
    ''' </summary>
    Private mStarted As Boolean = False
    ''' <summary>
    ''' Meaningful only while mStarted is True; the first Clock delay call sets it.
    ''' </summary>
    Private mStartTime As DateTime

    <XmlAttribute()> Public Property Device() As String
        Get
            Return mDevice
        End Get
        Set(ByVal Value As String)
            mDevice = Value
        End Set
    End Property
    <XmlAttribute()> Public Property [Function]() As String
        Get
            Return mFunction
        End Get
        Set(ByVal Value As String)
            mFunction = Value
        End Set
    End Property
    <XmlAttribute()> Public Property Address() As Integer
        Get
            Return mAddress
        End Get
        Set(ByVal Value As Integer)
            mAddress = Value
        End Set
    End Property
    <XmlAttribute()> Public Property Data() As String
        Get
            Return mData
        End Get
        Set(ByVal Value As String)
            mData = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the four saved attributes are copied; the copy starts with mStarted False, so its clock
    ''' delay times from scratch.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As New Command
        copy.Device = mDevice
        copy.Function = mFunction
        copy.Address = mAddress
        copy.Data = mData
        Return copy
    End Function

    Public Sub OnProperties()
        ' The dialog is given this command itself rather than a copy.
        Dim form As New CommandProperties(Me)
        form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Example: Locomotive, address 3, Forward, data "50" gives "Locomotive 3 Forward 50"; a Clock
    ''' command skips the address, so Reset with no data gives "Clock Reset".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = mDevice
        If mDevice <> "Clock" Then str = str & " " & mAddress.ToString
        str = str & " " & mFunction
        If mData IsNot Nothing Then str = str & " " & mData
        Return str
    End Function

    ''' <summary>
    ''' Clearing mStarted makes the next Clock delay take a fresh start time.
    ''' </summary>
    Public Sub OnStart()
        mStarted = False
    End Sub

    Public Sub OnStop()
        mStarted = False
    End Sub

    ''' <summary>
    ''' Returns True when the command is done, False while it must be tried again. A command whose
    ''' device is not on the layout is done at once.
    ''' </summary>
    Public Function Execute() As Boolean
        ' Val reads the leading number of the data text, so "2.5 s" gives 2.5 and text with no
        ' leading number gives 0.
        Dim value As Double = Val(mData)
        Select Case mDevice
            Case "Locomotive"
                ' Only the first locomotive with this address is acted on, because its branch
                ' returns. With no match the loop ends and the method reports done.
                For Each loco As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
                    If loco.Address <> mAddress Then Continue For
                    Select Case mFunction
                        Case "Stop" : loco.OnStop()
                        Case "Forward" : loco.OnForward(value)
                        Case "Reverse" : loco.OnReverse(value)
                        Case "AccelTime" : loco.OnAccelTime(value)
                        ' Any nonzero data switches the lights or function on, and 0 switches it
                        ' off.
                        Case "Lights" : loco.LightsEnabled = (value <> 0)
                        Case "F1" : loco.EnableF1 = (value <> 0)
                        Case "F2" : loco.EnableF2 = (value <> 0)
                        Case "F3" : loco.EnableF3 = (value <> 0)
                        Case "F4" : loco.EnableF4 = (value <> 0)
                        ' Returns False until the locomotive's velocity equals the commanded
                        ' velocity, so the command is retried until the speed change is complete.
                        Case "Wait" : Return loco.CommandVelocity = loco.Velocity
                    End Select
                    Return True
                Next
            Case "Sensor"
                For Each sensor As SensorDevice In [Global].Layout.DeviceList.SensorDeviceList
                    ' The command waits until the sensor is active. If no sensor has this address,
                    ' it is done at once.
                    If sensor.Address = mAddress Then Return sensor.Active
                Next
            Case "Accessory"
                For Each accessory As AccessoryDevice In [Global].Layout.DeviceList.AccessoryDeviceList
                    If accessory.Address <> mAddress Then Continue For
                    ' Any function other than "On" sets the accessory red.
                    If mFunction = "On" Then accessory.OnGreen() Else accessory.OnRed()
                    Return True
                Next
            Case "Turnout"
                For Each turnout As TurnoutDevice In [Global].Layout.DeviceList.TurnoutDeviceList
                    If turnout.Address <> mAddress Then Continue For
                    ' Any function other than "Curved" sets the turnout straight.
                    If mFunction = "Curved" Then turnout.OnCurved() Else turnout.OnStraight()
                    Return True
                Next
            Case "Clock"
                If mFunction = "Reset" Then
                    [Global].Layout.TimeTable.ResetClock()
                    Return True
                End If
                ' The first call stamps the start time, and later calls compare the elapsed time
                ' with it. With data "5", calls at 0 s and 3 s return False and a call at 5.1 s
                ' returns True. mStarted stays True afterwards until OnStart or OnStop clears it.
                If Not mStarted Then
                    mStarted = True
                    mStartTime = DateTime.Now
                End If
                ' Data of 0 or no number finishes the delay on the first call.
                Return DateTime.Now.Subtract(mStartTime).TotalSeconds >= value
        End Select
        Return True
    End Function

End Class

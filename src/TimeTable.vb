Option Strict On
Option Explicit On 
Imports System
Imports System.Xml.Serialization

''' <summary>
''' Summary of TimeTable.
''' </summary>
Public class TimeTable
  Inherits Object

  ''' <summary>
  ''' Current set of events.
  ''' </summary>
  Private mEvents As New TimeTableEventList

  ''' <summary>
  ''' Accessor for list of events.
  ''' </summary>
  <XmlElementAttribute("Event", GetType(TimeTableEvent))> _
  Public Property EventList() As TimeTableEventList
    Get
      Return mEvents
    End Get
    Set(Value As TimeTableEventList)
      mEvents = Value
    End Set
  End Property

  ''' <summary>
  ''' Current event that is going to be triggered next.
  ''' </summary>
  Private mCurrentEvent As Integer

  ''' <summary>
  ''' Timer for running clock.
  ''' </summary>
  Private mTimer As New System.Windows.Forms.Timer()

  ''' <summary>
  ''' Time period of timetable.
  ''' </summary>
  Private mTime As TimeSpan = New System.TimeSpan(0)

  Public Sub New()
    AddHandler mTimer.Tick, New EventHandler(AddressOf OnTick)
    ' One tick adds one second of timetable time, for example 00:00:59 becomes 00:01:00.
    mTimer.Interval = 1000
  End Sub

  ''' <summary>
  ''' Accessor for current time.
  ''' </summary>
  <XmlIgnoreAttribute> _
  Public Property Time() As TimeSpan
    Get
      Return mTime
    End Get
    Set(Value As TimeSpan)
      mTime = Value
      ' Both the main form and the timetable form must exist before Time is set.
      MainForm.mTimePanel.Text = mTime.ToString
      MainForm.mTimeTableForm.mTimePanel.Text = mTime.ToString
    End Set
  End Property

  ''' <summary>
  ''' Return true if clock is running
  ''' </summary>
  Public ReadOnly Property IsRunning() As Boolean
    Get
      Return mTimer.Enabled
    End Get
  End Property

  ''' <summary>
  ''' Check whether current or new events need triggering.
  ''' </summary>
  Private Sub CheckEvents()
    If mCurrentEvent < mEvents.Count Then
      Dim anEvent As TimeTableEvent
      anEvent = mEvents.Item(mCurrentEvent)
      If anEvent Is Nothing Then
        Exit Sub
      End If
      ' Events must be sorted by time, because checking stops at the first event not yet due.
      ' All events that have become due are triggered in the same tick. For example, at 00:00:05
      ' events at 00:00:04 and 00:00:05 both fire. An event Time that TimeSpan.Parse cannot read
      ' throws here.
      While TimeSpan.Compare(mTime, TimeSpan.Parse(anEvent.Time)) >= 0
        ' The index advances before OnTrigger, so an event is never triggered twice by this
        ' loop.
        mCurrentEvent += 1
        anEvent.OnTrigger()
        If mCurrentEvent >= mEvents.Count Then
          Exit Sub
        End If
        anEvent = mEvents.Item(mCurrentEvent)
      End While
    Else
      ' Every event has been triggered, so the clock only waits for each one to finish its
      ' commands. An empty list counts as complete and stops the clock on the first check.
      Dim complete As Boolean = True
      ' Check whether all events are complete
      For Each anEvent As TimeTableEvent In mEvents
        If anEvent.IsComplete() = False Then
          complete = False
        End If
      Next
      If complete Then
        StopClock()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Handle timer events from time table.
  ''' </summary>
  Private Sub OnTick(myObject As Object, myEventArgs As EventArgs)
    Time = Time.Add(New System.TimeSpan(0, 0, 1))
    CheckEvents()
  End Sub

  ''' <summary>
  ''' Start running clock.
  ''' </summary>
  Private Sub InternalStartClock()
    If mTimer.Enabled Then
      Exit Sub
    End If
    For Each anEvent As TimeTableEvent In mEvents
      anEvent.OnStart()
    Next
    mCurrentEvent = 0
    Time = New TimeSpan(0)
    ' The timer is started before CheckEvents because InternalStopClock does nothing while the
    ' timer is disabled. An empty timetable could not otherwise stop itself.
    mTimer.Start()
    ' This initial check triggers events at 00:00:00 at once. Later events fire on the tick that
    ' brings Time up to them, so 00:00:05 fires on the fifth tick.
    CheckEvents()
    MainForm.mTimeTableForm.RefreshEvents()
    MainForm.mTimeTableForm.mStatePanel.Text = "Running"
  End Sub

  ''' <summary>
  ''' Stop running clock and reset time to zero
  ''' </summary>
  Private Sub InternalStopClock()
    If mTimer.Enabled = False Then
      Exit Sub
    End If
    mTimer.Stop()
    Time = New TimeSpan(0)
    For Each anEvent As TimeTableEvent In mEvents
      anEvent.OnStop()
    Next
    MainForm.mTimeTableForm.RefreshEvents()
    MainForm.mTimeTableForm.mStatePanel.Text = "Stopped"
  End Sub

  ''' <summary>
  ''' Start clock.
  ''' </summary>
  Public Sub StartClock()
    InternalStartClock()
  End Sub

  ''' <summary>
  ''' Stop clock and reset time to zero.
  ''' </summary>
  Public Sub StopClock()
    ' Locomotives are switched off even when the clock was already stopped.
    InternalStopClock()
    ' Now need to switch off all trains
    For Each aDevice As LocomotiveDevice In [Global].Layout.DeviceList.LocomotiveDeviceList
      aDevice.OnStop()
    Next
  End Sub

  ''' <summary>
  ''' Stop and start clock again.
  ''' </summary>
  Public Sub ResetClock()
    ' Unlike StopClock, this does not switch off the locomotives.
    InternalStopClock()
    InternalStartClock()
  End Sub

  ''' <summary>
  ''' Clear timetable
  ''' </summary>
  Public Sub Clear()
    ' A running clock is stopped as by Clock Stop, so no event of the old table keeps running
    ' its commands.
    InternalStopClock()
    mEvents.Clear()
  End Sub

End Class

''' <summary>
''' Class containing details of event in timetable.
''' </summary>
Public Class TimeTableEvent
  Implements IComparable

  ''' <summary>
  ''' Status field for event.
  ''' </summary>
  Private Enum STATUS_ENUM
    IDLE
    PENDING
    IN_PROGRESS
    COMPLETE
  End Enum

  ''' <summary>
  ''' Strings corresponding to status values.
  ''' </summary>
  Private mStatusStrings As String() = New String() {"Idle", "Pending", "In Progress", "Complete"}

  ''' <summary>
  ''' Current status of event.
  ''' </summary>
  Private mStatus As STATUS_ENUM = STATUS_ENUM.IDLE

  ''' <summary>
  ''' Return status of event as string.
  ''' </summary>
  <XmlIgnoreAttribute> _
  Public ReadOnly Property Status() As String
    Get
      ' The enum value indexes mStatusStrings, so both must keep the same order.
      Return mStatusStrings(mStatus)
    End Get
  End Property

  ''' <summary>
  ''' Timer event for calling commands.
  ''' </summary>
  Private mTimer As New System.Windows.Forms.Timer()

  ''' <summary>
  ''' Time to execute event.
  ''' </summary>
  Private mTime As String = "00:00:00"

  ''' <summary>
  ''' Accessor for time of event.
  ''' </summary>
  <XmlAttributeAttribute()> _
  Public Property Time() As String
    Get
      Return mTime
    End Get
    Set(Value As String)
      mTime = Value
    End Set
  End Property

  ''' <summary>
  ''' Description of event.
  ''' </summary>
  Private mDescription As String = ""

  ''' <summary>
  ''' Accessor for description of event.
  ''' </summary>
  <XmlAttributeAttribute()> _
  Public Property Description() As String
    Get
      Return mDescription
    End Get
    Set(Value As String)
      mDescription = Value
    End Set
  End Property

  ''' <summary>
  ''' List of commands to execute for timetable event.
  ''' </summary>
  Private mCommandList As New CommandList

  ''' <summary>
  ''' Accessor for list of commands.
  ''' </summary>
  <XmlElementAttribute("Command", GetType(Command))> _
  Public Property CommandList() As CommandList
    Get
      Return mCommandList
    End Get
    Set(Value As CommandList)
      mCommandList = Value
    End Set
  End Property

  ''' <summary>
  ''' Constructor for class.
  ''' </summary>
  Public Sub New()
    AddHandler mTimer.Tick, New EventHandler(AddressOf OnTick)
    ' Set timer to run every 100 ms
    mTimer.Interval = 100
  End Sub

  ''' <summary>
  ''' Called from properties dialog to edit properties.
  ''' </summary>
  Public Sub OnProperties()
    Dim aDialog As New TimeTableEventProperties(Me)
    aDialog.ShowDialog()
  End Sub

  ''' <summary>
  ''' Comparison method called by sort to sort events.
  ''' </summary>
  Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
    Dim anEvent As TimeTableEvent = CType(obj, TimeTableEvent)
    ' Times compare as text, so this order matches time order only when all times use the same
    ' zero-padded hh:mm:ss form.
    Dim result As Integer = Time.CompareTo(anEvent.Time)
    If result = 0 Then
      result = Description.CompareTo(anEvent.Description)
    End If
    Return result
  End Function

  ''' <summary>
  ''' Called when event is started - sets initial status.
  ''' </summary>
  Public Sub OnStart()
    mStatus = STATUS_ENUM.PENDING
    MainForm.mTimeTableForm.RefreshEventStatus()
    For Each aCommand As Command In mCommandList
      aCommand.OnStart()
    Next
    mActiveCommand = 0
  End Sub

  ''' <summary>
  ''' Called when event needs to be triggered.
  ''' </summary>
  Public Sub OnTrigger()
    ' Only a pending event can be triggered. Idle events, and events already triggered since the
    ' last start, are ignored.
    If mStatus <> STATUS_ENUM.PENDING Then
      Exit Sub
    End If
    mActiveCommand = 0
    mStatus = STATUS_ENUM.IN_PROGRESS
    OnUpdate()
    MainForm.mTimeTableForm.RefreshEventStatus()
  End Sub

  ''' <summary>
  ''' Called to complete event
  ''' </summary>
  Public Sub OnComplete()
    mTimer.Stop()
    mStatus = STATUS_ENUM.COMPLETE
    MainForm.mTimeTableForm.RefreshEventStatus()
  End Sub

  ''' <summary>
  ''' Called when event is stopped and resets event.
  ''' </summary>
  Public Sub OnStop()
    mTimer.Stop()
    For Each aCommand As Command In mCommandList
      aCommand.OnStop()
    Next
    ' Reset to idle
    mStatus = STATUS_ENUM.IDLE
    MainForm.mTimeTableForm.RefreshEventStatus()
    mActiveCommand = 0
  End Sub

  ''' <summary>
  ''' Index of command to call when timer event comes.
  ''' </summary>
  Private mActiveCommand As Integer

  ''' <summary>
  ''' Carries out next command at regular intervals to put events into timetable.
  ''' </summary>
  Private Sub OnUpdate()
    ' The timer is stopped while a command runs, so a tick cannot start the same command again.
    ' It is restarted only while the event is still in progress.
    mTimer.Stop()
    If mStatus = STATUS_ENUM.IN_PROGRESS Then
      ' An event with no commands completes as soon as it is triggered.
      If mActiveCommand >= CommandList.Count Then
        OnComplete()
      Else
        Dim aCommand As Command
        aCommand = CommandList.Item(mActiveCommand)
        ' A command that returns False is retried on the next 100 ms tick. The event moves on
        ' only after it succeeds.
        If aCommand.Execute() Then
          mActiveCommand += 1
          If mActiveCommand >= CommandList.Count Then
            OnComplete()
          End If
        End If
      End If
    End If
    If mStatus = STATUS_ENUM.IN_PROGRESS Then
      mTimer.Start()
    End If
  End Sub

  ''' <summary>
  ''' Timer event handler
  ''' </summary>
  Private Sub OnTick(myObject As Object, myEventArgs As EventArgs)
    OnUpdate()
  End Sub

  ''' <summary>
  ''' Return true if event is complete
  ''' </summary>
  Public Function IsComplete() As Boolean
    Return mStatus = STATUS_ENUM.COMPLETE
  End Function

End Class

''' <summary>
''' Collection of TimeTableEvents.
''' </summary>
Public Class TimeTableEventList
  Inherits System.Collections.CollectionBase
  Default Public Property Item(ByVal Index As Integer) As TimeTableEvent
    Get
      Return CType(InnerList(Index), TimeTableEvent)
    End Get
    Set(Value As TimeTableEvent)
      InnerList(Index) = Value
    End Set
  End Property

  Public Function Add(ByVal Item As TimeTableEvent) As Integer
    Return InnerList.Add(Item)
  End Function
  Public Sub Remove(ByVal Item As TimeTableEvent)
    InnerList.Remove(Item)
  End Sub
  Public Sub Sort()
    ' Sorting uses TimeTableEvent.CompareTo, which orders by time and then by description.
    InnerList.Sort()
  End Sub
End Class

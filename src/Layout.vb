''' <summary>
''' Holds one whole model railway (track, scenery, rolling stock, devices, timetable and labels) and
''' serves as the root object for XML save and load, where the attributes map element names to
''' concrete subclasses. Dirty and LabelList carry XmlIgnore, so they are never written or read.
''' Switching power on or off and clearing the layout all pass through Home, which stops the clock,
''' restores device defaults, takes every piece of stock off the track and unlinks locomotives from
''' their devices. Only after that are stock and locomotive devices resolved against the shared tile
''' map.
''' </summary>
Public Class Layout
    ' Fields
    Private mHasPower As Boolean = False
    Private mDirty As Boolean = False
    Private mTrackList As New TrackList
    Private mSceneryList As New SceneryList
    Private mStockList As New StockList
    Private mDeviceList As New DeviceCollection
    Private mTimeTable As New TimeTable
    Private mLabelList As New SceneryList

    ' Properties
    Public ReadOnly Property HasPower() As Boolean
        Get
            Return mHasPower
        End Get
    End Property
    Public Sub PowerOn()
        mHasPower = True
        Home()
    End Sub
    Public Sub PowerOff()
        mHasPower = False
        Home()
    End Sub
    <Xml.Serialization.XmlIgnoreAttribute()> Public Property Dirty() As Boolean
        Get
            Return mDirty
        End Get
        Set(ByVal AValue As Boolean)
            mDirty = AValue
        End Set
    End Property
    <Xml.Serialization.XmlArrayItemAttribute("Bumper", GetType(BumperTrack)), _
    Xml.Serialization.XmlArrayItemAttribute("RightTurnout", GetType(RightTurnout)), _
    Xml.Serialization.XmlArrayItemAttribute("LeftTurnout", GetType(LeftTurnout)), _
    Xml.Serialization.XmlArrayItemAttribute("Crossing", GetType(Crossing)), _
    Xml.Serialization.XmlArrayItemAttribute("RightCurve", GetType(RightCurve)), _
    Xml.Serialization.XmlArrayItemAttribute("LeftCurve", GetType(LeftCurve)), _
    Xml.Serialization.XmlArrayItemAttribute("Straight", GetType(StraightTrack))> Public Property TrackList() As TrackList
        Get
            Return mTrackList
        End Get
        Set(ByVal Value As TrackList)
            mTrackList = Value
        End Set
    End Property
    <Xml.Serialization.XmlArrayItemAttribute("Label", GetType(Label)), _
    Xml.Serialization.XmlArrayItemAttribute("Trees", GetType(Trees)), _
    Xml.Serialization.XmlArrayItemAttribute("Road", GetType(Road)), _
    Xml.Serialization.XmlArrayItemAttribute("Building", GetType(Building)), _
    Xml.Serialization.XmlArrayItemAttribute("Water", GetType(Water))> Public Property SceneryList() As SceneryList
        Get
            Return mSceneryList
        End Get
        Set(ByVal Value As SceneryList)
            mSceneryList = Value
        End Set
    End Property
    <Xml.Serialization.XmlArrayItemAttribute("Boxcar", GetType(Boxcar)), _
    Xml.Serialization.XmlArrayItemAttribute("Locomotive", GetType(Locomotive))> Public Property StockList() As StockList
        Get
            Return mStockList
        End Get
        Set(ByVal Value As StockList)
            mStockList = Value
        End Set
    End Property
    Public Property DeviceList() As DeviceCollection
        Get
            Return mDeviceList
        End Get
        Set(ByVal Value As DeviceCollection)
            mDeviceList = Value
        End Set
    End Property
    Public Property TimeTable() As TimeTable
        Get
            Return mTimeTable
        End Get
        Set(ByVal Value As TimeTable)
            mTimeTable = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnoreAttribute()> Public Property LabelList() As SceneryList
        Get
            Return mLabelList
        End Get
        Set(ByVal Value As SceneryList)
            mLabelList = Value
        End Set
    End Property

    ' Public Methods
    Public Sub Clear()
        ' PowerOff runs Home on the current contents, so stock and devices are detached and
        ' unlinked before the lists are emptied.
        PowerOff()
        mTrackList.Clear()
        mSceneryList.Clear()
        mStockList.Clear()
        mDeviceList.Clear()
        mLabelList.Clear()
        mTimeTable.Clear()
    End Sub
    Public Sub Home()
        Dim stock As RollingStock
        Dim locoDevice As LocomotiveDevice

        ' The clock is stopped first so nothing scheduled can act on stock while it is being
        ' detached and relinked.
        Me.TimeTable.StopClock()
        Me.DeviceList.RestoreDefaults()

        For Each stock In Me.StockList
            stock.DetachFromTrack()
        Next
        ' The link is cleared on both sides, so no locomotive keeps a reference to a device and no
        ' device keeps a reference to a locomotive.
        For Each locoDevice In Me.DeviceList.LocomotiveDeviceList
            If locoDevice.Locomotive IsNot Nothing Then
                locoDevice.Locomotive.Device = Nothing
                locoDevice.Locomotive = Nothing
            End If
        Next
        ' Resolving comes last, after every old link has been cleared, so positions and references
        ' are rebuilt from the tile map rather than from leftover state.
        Me.StockList.Resolve(Tile.mTileMap)
        Me.DeviceList.LocomotiveDeviceList.Resolve(Tile.mTileMap)
    End Sub
End Class

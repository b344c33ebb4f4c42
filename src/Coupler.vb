''' <summary>
''' Links rolling stock end to end. Each Coupler belongs to one RollingStock, and Couple sets
''' mRemoteCoupler on both sides while Uncouple clears both. Callers walk a train by alternating
''' hops: across RemoteCoupler, then to that stock's LocalCoupler.
''' </summary>
Public Class Coupler
    Private mLocalCoupler As Coupler          'used by remote coupler
    Private mRemoteCoupler As Coupler        'used to find other coupler
    Private mStock As RollingStock

    Public Property LocalCoupler() As Coupler
        Get
            Return mLocalCoupler
        End Get
        Set(ByVal Value As Coupler)
            mLocalCoupler = Value
        End Set
    End Property

    Public Property RemoteCoupler() As Coupler
        Get
            Return mRemoteCoupler
        End Get
        Set(ByVal Value As Coupler)
            mRemoteCoupler = Value
        End Set
    End Property

    Public Property Stock() As RollingStock
        Get
            Return mStock
        End Get
        Set(ByVal Value As RollingStock)
            mStock = Value
        End Set
    End Property

    Public Sub New(ByVal parent As RollingStock)
        mLocalCoupler = Nothing
        mRemoteCoupler = Nothing
        mStock = parent
    End Sub

    Public Sub Couple(ByRef coupler As Coupler)
        If coupler Is Nothing Then Exit Sub
        ' The request is silently ignored if either side is already linked, so no coupler holds
        ' two partners.
        If coupler.mRemoteCoupler IsNot Nothing Then Exit Sub
        If mRemoteCoupler IsNot Nothing Then Exit Sub

        mRemoteCoupler = coupler
        coupler.mRemoteCoupler = Me
    End Sub

    Public Sub Uncouple()
        If mRemoteCoupler Is Nothing Then Exit Sub
        ' The partner is cleared first, because mRemoteCoupler is still needed to reach it.
        mRemoteCoupler.mRemoteCoupler = Nothing
        mRemoteCoupler = Nothing
    End Sub
End Class

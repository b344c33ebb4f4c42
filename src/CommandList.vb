''' <summary>
''' Holds an ordered list of Command objects and offers it for data binding, reporting every change
''' through ListChanged. Adds, removals, replacements and clears made through the inner List reach
''' CollectionBase's completion hooks, and each hook raises ListChanged with the matching change
''' type and index. The list reports change notification but no sorting, searching, or editing,
''' adding or removing through binding. Reordering goes through MoveUp and MoveDown, and Clone
''' builds a second list from each command's Clone result.
''' </summary>
Public Class CommandList
    Inherits CollectionBase
    Implements System.ComponentModel.IBindingList
    Implements ICloneable

    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

    ''' <summary>
    ''' Casts the stored object back to Command; assigning through the setter raises ItemChanged for
    ''' that index.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Command
        Get
            Return CType(List(Index), Command)
        End Get


        Set(ByVal Value As Command)
            List(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the index the command was stored at, and the insert raises ItemAdded.
    ''' </summary>
    Public Function Add(ByVal Item As Command) As Integer
        Return List.Add(Item)
    End Function

    ''' <summary>
    ''' Moves the command one place earlier; index 0 or below leaves the list unchanged. For A,B,C
    ''' and index 2, C is removed giving A,B, then reinserted at 1 giving A,C,B, so listeners see
    ''' ItemDeleted at 2 then ItemAdded at 1.
    ''' </summary>
    Public Sub MoveUp(ByVal index As Integer)
        If index > 0 Then
            ' Read before RemoveAt, because afterwards that slot holds the following command.
            Dim item As Command = Me(index)
            Me.List.RemoveAt(index)
            Me.List.Insert(index - 1, item)
        End If
    End Sub

    ''' <summary>
    ''' Moves the command one place later; the last index leaves the list unchanged. For A,B,C and
    ''' index 0, A is removed giving B,C and reinserted at 1 giving B,A,C.
    ''' </summary>
    Public Sub MoveDown(ByVal index As Integer)
        If index < Me.List.Count - 1 Then
            Dim item As Command = Me(index)
            Me.List.RemoveAt(index)
            Me.List.Insert(index + 1, item)
        End If
    End Sub

    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew

    End Function

    ''' <summary>
    ''' These three Allow properties return False, so binding consumers are told items cannot be
    ''' edited, added or removed through the binding interface.
    ''' </summary>
    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort

    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find

    End Function

    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex

    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort

    End Sub

    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get

        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get

        End Get
    End Property

    ''' <summary>
    ''' True because the four overrides below raise ListChanged for every change made through List.
    ''' </summary>
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A clear empties the whole list, so one Reset with index 0 is raised instead of a deletion
    ''' per item.
    ''' </summary>
    Protected Overrides Sub OnClearComplete()
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.Reset, 0))
    End Sub

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemAdded, index))
    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemDeleted, index))
    End Sub

    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        RaiseEvent ListChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, index))
    End Sub

    ''' <summary>
    ''' The copy is filled through its own List, so its hooks run, but nothing can be subscribed to
    ''' the new list yet.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim item As Command
        Dim CopyOfList As New CommandList

        For Each item In Me.List
            CopyOfList.List.Add(item.Clone)
        Next

        Return CopyOfList
    End Function
End Class

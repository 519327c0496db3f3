Imports System.ComponentModel

''' <summary>
''' A sorted view over another list: the items stay in the source, the view keeps them in the
''' order of one of their properties. DataGrids bind to it by its type name.
''' </summary>
Public Class SortedCollectionBase
    Implements IBindingList

    ''' <summary>
    ''' The list the view was built from; it is read again only by RemoveSort, to reload the view,
    ''' and by the string ApplySort, for its type.
    ''' </summary>
    Private _source As IList
    ''' <summary>
    ''' The view's own copy of the items, in display order; every read member goes to it, so changes
    ''' made to the source after construction show only after RemoveSort.
    ''' </summary>
    Private _items As New ArrayList
    Private _sortProperty As PropertyDescriptor
    ''' <summary>
    ''' Kept when the sort is removed; IsSorted looks only at _sortProperty.
    ''' </summary>
    Private _sortDirection As ListSortDirection = ListSortDirection.Ascending

    Public Event ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Implements IBindingList.ListChanged

    Public Sub New(ByVal source As IList)
        _source = source
        _items.AddRange(source)
    End Sub

    ''' <summary>Sorts the view on the named property of its items.</summary>
    Public Sub ApplySort(ByVal propertyName As String, ByVal direction As ListSortDirection)
        Dim descriptor As PropertyDescriptor = Nothing
        ' The name is matched case-sensitively against the run-time type of the first item, and
        ' the descriptor found is then read on every item.
        If _items.Count > 0 Then descriptor = TypeDescriptor.GetProperties(_items(0)).Find(propertyName, False)
        If descriptor Is Nothing Then
            ' An empty list is sorted on the property of the type its indexer returns.
            Dim indexer As Reflection.PropertyInfo = _source.GetType().GetProperty("Item", New Type() {GetType(Integer)})
            If indexer IsNot Nothing Then descriptor = TypeDescriptor.GetProperties(indexer.PropertyType).Find(propertyName, False)
        End If
        ' When no descriptor is found, the call below clears the sort instead of failing, and it
        ' still raises a Reset.
        ApplySort(descriptor, direction)
    End Sub

    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
        _sortProperty = [property]
        _sortDirection = direction
        If [property] IsNot Nothing Then
            ' A stable sort, so items with equal values keep their order in the source.
            Dim order As New List(Of Integer)(Enumerable.Range(0, _items.Count))
            ' Multiplying by -1 flips each comparison: 3 against 5 compares as -1, which
            ' Descending turns into 1, so 5 comes first.
            Dim sign As Integer = If(direction = ListSortDirection.Descending, -1, 1)
            ' The lambda captures this local, so it keeps reading the unsorted list while _items
            ' is replaced below.
            Dim items As ArrayList = _items
            order.Sort(Function(a As Integer, b As Integer)
                           ' Comparer.Default puts Nothing before any value, and it throws when
                           ' the two values cannot be compared through IComparable.
                           Dim result As Integer = sign * Comparer.Default.Compare([property].GetValue(items(a)), [property].GetValue(items(b)))
                           ' Equal values are ordered by their positions in the list as it stood
                           ' before this sort, without the sign, so ties keep that order in both
                           ' directions.
                           Return If(result <> 0, result, a.CompareTo(b))
                       End Function)
            Dim sorted As New ArrayList
            For Each index As Integer In order
                sorted.Add(items(index))
            Next
            _items = New ArrayList(sorted)
        End If
        ' Bound grids reload on Reset; it is raised even when the property is Nothing, which only
        ' clears the sort and leaves the items in their current order.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Public Sub RemoveSort() Implements IBindingList.RemoveSort
        ' Reloading from the source restores its order and picks up any items added to it or
        ' removed from it since the view was built.
        _items = New ArrayList(_source)
        _sortProperty = Nothing
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Public ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
        Get
            Return _sortProperty
        End Get
    End Property

    Public ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Public ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
        Get
            ' A name that ApplySort(String) cannot resolve leaves this False.
            Return _sortProperty IsNot Nothing
        End Get
    End Property

    Default Public Property Item(ByVal index As Integer) As Object Implements IList.Item
        Get
            Return _items(index)
        End Get
        Set(ByVal value As Object)
            Throw New NotSupportedException()
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements ICollection.Count
        Get
            Return _items.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
        Return _items.Contains(value)
    End Function

    Public Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
        Return _items.IndexOf(value)
    End Function

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        _items.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' A linear scan with Object.Equals returns the first match in view order, or -1, so after a
    ''' sort the index is a position in the view.
    ''' </summary>
    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
        For i As Integer = 0 To _items.Count - 1
            If Object.Equals([property].GetValue(_items(i)), key) Then Return i
        Next
        Return -1
    End Function

#Region " A read-only view "
    ''' <summary>
    ''' Every IList member below that would change the list throws NotSupportedException, as does
    ''' the Item setter.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
        Get
            Return _items.SyncRoot
        End Get
    End Property

    Public Function Add(ByVal value As Object) As Integer Implements IList.Add
        Throw New NotSupportedException()
    End Function

    Public Sub Clear() Implements IList.Clear
        Throw New NotSupportedException()
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
        Throw New NotSupportedException()
    End Sub

    Public Sub Remove(ByVal value As Object) Implements IList.Remove
        Throw New NotSupportedException()
    End Sub

    Public Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
        Throw New NotSupportedException()
    End Sub

    Public Function AddNew() As Object Implements IBindingList.AddNew
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Adding an index has no effect; Find always scans.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
    End Sub

    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
    End Sub
#End Region

End Class

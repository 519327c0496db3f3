Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports System.Collections
Imports System.Xml.Serialization

''' <summary>
''' Keeps the ordered factors of one load combination and presents them to data-bound grids
''' through IBindingList and ITypedList. Every insert, whether from Add or from a grid's AddNew,
''' runs OnInsertComplete. That subscribes RemoveChild to the factor's RemoveMe event, so a
''' factor can take itself out after a cancelled new-row edit. Inserts, removals, replacements
''' and Clear each raise ListChanged so a bound grid redraws. The column set comes from
''' LoadCombinationFactor's properties, and the list reports no sorting or searching.
''' </summary>
Public Class LoadCombinationFactors
    Inherits CollectionBase
    Implements IBindingList, ITypedList

    '--------------------------------------------------------
    ' private module level variables
    '--------------------------------------------------------

    ' Reference to the parent object
    Private _parent As Object = Nothing

    '--------------------------------------------------------
    ' Properties
    '--------------------------------------------------------

    ' Shared reference to the parent object.
    <XmlIgnore()> Public Property Parent() As Object
        Get
            ' Normally the owning LoadCombination; factors walk up through it to reach the
            ' combination's capacity direction and, further up, the project.
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    '--------------------------------------------------------
    ' Methods
    '--------------------------------------------------------

    ' Constructor.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructor with parent reference.
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    ' Collection function to return a reference to an encapsulated element.
    Default Public ReadOnly Property Item(ByVal index As Integer) As LoadCombinationFactor
        Get
            Return CType(List.Item(index), LoadCombinationFactor)
        End Get
    End Property

    ' Collection function to allow an object to be added to the collection.
    Public Function Add(ByVal value As LoadCombinationFactor) As Integer
        ' Parenting before storing means the factor's AssociatedCapacity setter and its value
        ' lookups work as soon as Add returns; the result is the zero-based position.
        value.Parent = Me
        Return (List.Add(value))
    End Function

    ' Collection procedure to allow an object to be removed from the collection.
    Public Sub Remove(ByVal value As LoadCombinationFactor)
        ' A successful removal raises ItemDeleted through OnRemoveComplete, so a bound grid
        ' drops the row.
        List.Remove(value)
    End Sub

    ' Handles when a load factor is removed from the collection.
    Private Sub RemoveChild(ByVal child As LoadCombinationFactor)
        ' Handler for a factor's RemoveMe event, wired up in OnInsertComplete; it removes the
        ' sender the same way Remove does.
        List.Remove(child)
    End Sub

#Region "Events"

    ' When the collection is cleared.
    Protected Overrides Sub OnClear()
        'Ensure each element is unparented.
        For Each obj As LoadCombinationFactor In List
            ' Runs before the items are dropped, so each factor loses its link to this list
            ' and its lookups no longer reach the combination.
            obj.Parent = Nothing
        Next
    End Sub

    ' When the collection is cleared.
    Protected Overrides Sub OnClearComplete()
        'Raises an event when number of items has changed.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub

    ' When item is removed from the collection.
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        'Raises an event when number of items has changed.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
    End Sub

    ' When an item is set.
    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        'Raises an event when an item has changed.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, index))
    End Sub

    ' When an item is added to the collection.
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        ' Subscribing here rather than in Add covers items added by AddNew as well, since both
        ' go through List.Add.
        AddHandler CType(value, LoadCombinationFactor).RemoveMe, AddressOf RemoveChild
        'Raises an event when number of items has changed.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub
#End Region

#Region "IBindingList"
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        ' The constructor sets Parent to this list, so unlike Add no separate assignment is
        ' needed. List.Add then fires OnInsertComplete, which hooks RemoveMe and raises
        ' ItemAdded.
        Dim lcf As New LoadCombinationFactor(Me)
        List.Add(lcf)
        Return lcf
    End Function

    ''' <summary>
    ''' Grids may edit, add and remove rows; edits on each row go through the factor's
    ''' IEditableObject methods.
    ''' </summary>
    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return True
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

    ''' <summary>
    ''' Raised from the On...Complete overrides; SupportsChangeNotification returning True tells
    ''' binding clients to listen to it.
    ''' </summary>
    Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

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
            Return Nothing
        End Get
    End Property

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

    ''' <summary>
    ''' With sorting and searching reported as unsupported, binding clients are not expected to
    ''' rely on ApplySort, Find or the index methods.
    ''' </summary>
    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        ' Describes the columns from the factor type itself, so a grid can lay out its columns
        ' even when the list is empty.
        Return TypeDescriptor.GetProperties(GetType(LoadCombinationFactor))
    End Function

    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        ' Fixed name reported to binding clients for this list.
        Return "LoadCombinationFactors"
    End Function
#End Region

End Class

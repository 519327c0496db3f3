Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' A named partial load factor: the factor Value applied to one kind of load. Load combination
''' factors refer to it by its Reference text.
''' </summary>
Public Class LoadFactor

    ''' <summary>
    ''' AssociatedLoadConverter makes grids show and accept captions such as "Wind Pressure" in
    ''' place of the member names. A member added here needs a matching value and caption in that
    ''' converter, otherwise its conversion falls to the base TypeConverter.
    ''' </summary>
    <TypeConverter(GetType(AssociatedLoadConverter))> Public Enum AssociatedLoads
        Dead
        Service
        Superimposed
        WindPressure
        WindUplift
        SnowDrift
    End Enum

    ''' <summary>
    ''' Not written to XML; Add sets it to the owning LoadFactors, so a factor gets its Parent only
    ''' once it is added to a collection.
    ''' </summary>
    <XmlIgnore()> Public Property Parent As Object = Nothing
    ''' <summary>
    ''' Load combinations find a factor by this text, so after a rename the string Item returns
    ''' Nothing for the old reference until the combinations use the new one.
    ''' </summary>
    Public Property Reference As String = ""
    Public Property Value As Double
    Public Property AssociatedLoad As AssociatedLoads = AssociatedLoads.Dead

    ''' <summary>
    ''' Both AddNew and XML serialisation need this parameterless constructor. It leaves Value at 0,
    ''' Reference empty and AssociatedLoad as Dead.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Used by SetDefaults. Parent stays Nothing here until Add sets it.
    ''' </summary>
    Public Sub New(ByVal reference As String, ByVal value As Double, ByVal associatedLoad As AssociatedLoads)
        Me.Reference = reference
        Me.Value = value
        Me.AssociatedLoad = associatedLoad
    End Sub

End Class

''' <summary>
''' The project's load factors, bound to the factor grid and looked up by reference from the load
''' combinations. Every change of the list raises ListChanged.
''' </summary>
Public Class LoadFactors
    Inherits CollectionBase
    Implements IBindingList, ITypedList

    <XmlIgnore()> Public Property Parent As Object = Nothing

    Public Sub New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As LoadFactor
        Get
            Return DirectCast(List(index), LoadFactor)
        End Get
    End Property
    ''' <summary>
    ''' The first factor whose Reference matches exactly, or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal reference As String) As LoadFactor
        Get
            ' A scan in list order over every factor, so among factors with the same reference
            ' only the earliest added is ever found by text.
            For Each factor As LoadFactor In List
                If factor.Reference = reference Then Return factor
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Parent is set before List.Add, so it is already in place when OnInsertComplete raises
    ''' ItemAdded. The returned index is the factor's position, Count - 1 after an append.
    ''' </summary>
    Public Function Add(ByVal value As LoadFactor) As Integer
        value.Parent = Me
        Return List.Add(value)
    End Function
    ''' <summary>
    ''' Going through List makes CollectionBase call OnRemoveComplete, which raises ItemDeleted with
    ''' the index the factor had before removal.
    ''' </summary>
    Public Sub Remove(ByVal value As LoadFactor)
        List.Remove(value)
    End Sub

    ''' <summary>
    ''' Replaces the list with the factors LoadCombinations.SetDefaults refers to: BS 5950 partial
    ''' factors of 1.4 dead and 1.6 imposed, 1.2 on every load when wind acts with imposed loads,
    ''' 1.4 with wind alone, 1.0 dead against wind uplift and 1.05 on every load with drifted snow.
    ''' </summary>
    Public Sub SetDefaults()
        ' Clear raises one Reset, then each of the 13 Adds raises ItemAdded, so a bound grid sees
        ' 14 notifications. Factors land at indexes 0 to 12 in the order written.
        Clear()
        Add(New LoadFactor("Download Condition 1 Dead", 1.4, LoadFactor.AssociatedLoads.Dead))
        Add(New LoadFactor("Download Condition 1 Super", 1.6, LoadFactor.AssociatedLoads.Superimposed))
        Add(New LoadFactor("Download Condition 1 Services", 1.6, LoadFactor.AssociatedLoads.Service))
        Add(New LoadFactor("Download Condition 2 Dead", 1.2, LoadFactor.AssociatedLoads.Dead))
        Add(New LoadFactor("Download Condition 2 Super", 1.2, LoadFactor.AssociatedLoads.Superimposed))
        Add(New LoadFactor("Download Condition 2 Service", 1.2, LoadFactor.AssociatedLoads.Service))
        Add(New LoadFactor("Download Condition 2 WindPressure", 1.2, LoadFactor.AssociatedLoads.WindPressure))
        Add(New LoadFactor("Download Condition 3 Dead", 1.4, LoadFactor.AssociatedLoads.Dead))
        Add(New LoadFactor("Download Condition 3 Service", 1.4, LoadFactor.AssociatedLoads.Service))
        Add(New LoadFactor("Download Condition 3 WindPressure", 1.4, LoadFactor.AssociatedLoads.WindPressure))
        Add(New LoadFactor("Uplift Load Condition WindUplift", 1.4, LoadFactor.AssociatedLoads.WindUplift))
        Add(New LoadFactor("Uplift Load Condition Dead", 1.0, LoadFactor.AssociatedLoads.Dead))
        Add(New LoadFactor("Snow Load Condition Drifted Snow", 1.05, LoadFactor.AssociatedLoads.SnowDrift))
    End Sub

#Region "Events"
    ''' <summary>
    ''' Reset tells bound controls to reread the whole list, so the index passed with it carries no
    ''' position.
    ''' </summary>
    Protected Overrides Sub OnClearComplete()
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub
    ''' <summary>
    ''' CollectionBase supplies the insert position, so the grid can add just that row.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, index))
    End Sub
    ''' <summary>
    ''' Runs only when an element of the list is replaced. Editing a factor's own Value or Reference
    ''' does not pass through here, so it raises no ListChanged.
    ''' </summary>
    Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, index))
    End Sub
#End Region

#Region "IBindingList"
    ''' <summary>
    ''' Raised only from the four On...Complete overrides above, after CollectionBase has applied
    ''' the change.
    ''' </summary>
    Public Event ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Implements IBindingList.ListChanged

    ''' <summary>
    ''' A grid's new row becomes a default LoadFactor. Routing it through Add sets its Parent and
    ''' raises ItemAdded like any other insert.
    ''' </summary>
    Public Function AddNew() As Object Implements IBindingList.AddNew
        Dim factor As New LoadFactor
        Add(factor)
        Return factor
    End Function
    ''' <summary>
    ''' Editing, adding and removing are always allowed, so bound grids offer all three.
    ''' </summary>
    Public ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Searching and sorting are reported as unsupported, matching Find returning -1 and the sort
    ''' and index members leaving the list unchanged.
    ''' </summary>
    Public ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Bound controls read these only when sorting is supported, so with IsSorted False the values
    ''' have no effect on the list.
    ''' </summary>
    Public ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
        Get
            Return ListSortDirection.Ascending
        End Get
    End Property
    Public ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
        Get
            Return Nothing
        End Get
    End Property
    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
    End Sub
    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
    End Sub
    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
        Return -1
    End Function
    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
    End Sub
    Public Sub RemoveSort() Implements IBindingList.RemoveSort
    End Sub
#End Region

#Region "ITypedList"
    ''' <summary>
    ''' Ignores listAccessors and always describes LoadFactor, so a grid can build its columns even
    ''' while the list is empty.
    ''' </summary>
    Public Function GetItemProperties(ByVal listAccessors() As PropertyDescriptor) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
        Return TypeDescriptor.GetProperties(GetType(LoadFactor))
    End Function
    ''' <summary>
    ''' A fixed name, whatever accessors the caller passes.
    ''' </summary>
    Public Function GetListName(ByVal listAccessors() As PropertyDescriptor) As String Implements ITypedList.GetListName
        Return "LoadFactors"
    End Function
#End Region

End Class

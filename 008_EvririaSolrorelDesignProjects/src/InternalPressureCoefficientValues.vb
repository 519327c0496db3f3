Imports System
Imports System.ComponentModel
Imports System.Collections
''' <summary>
''' A typed list of internal pressure coefficient cases that a data-bound grid can display.
''' IBindingList tells bound controls that rows may be edited, but not added, removed, sorted,
''' searched or reported as changed, so the list is filled only through Add. ITypedList fixes
''' which item properties become columns and in what order. Parent is set by the owner and is
''' not serialised.
''' </summary>
Public Class InternalPressureCoefficientValues
    Inherits CollectionBase
    Implements IBindingList
    Implements ITypedList
    Private _parent As Object = Nothing


#Region "Class properties and methods"

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub


    ''' <summary>
    ''' List.Item returns Object and the assignment converts it implicitly, so a stored object
    ''' of another type fails here with an InvalidCastException, and an index outside 0 to Count
    ''' - 1 fails in CollectionBase.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As InternalPressureCoefficientValue
        Get
            Dim value As InternalPressureCoefficientValue
            value = List.Item(index)
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Returns the zero-based position of the new item; unlike the load face and frame
    ''' collections, this Add does not set the item's Parent.
    ''' </summary>
    Public Function Add(ByVal value As InternalPressureCoefficientValue) As Integer
        Return List.Add(value)
    End Function
#End Region

#Region " IBindingList Interface "

    ''' <summary>
    ''' Does nothing, in line with SupportsSearching returning False.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
    End Function

    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' With AllowNew and AllowRemove both False, a bound grid offers no new-row or delete
    ''' actions.
    ''' </summary>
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

    ''' <summary>
    ''' Does nothing; SupportsSorting reports False, so bound controls do not expect sorting.
    ''' </summary>
    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
    End Sub

    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
    End Function

    ''' <summary>
    ''' The getter has no Return, so it yields False, the Boolean default, which matches the
    ''' list never being sorted.
    ''' </summary>
    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
        End Get
    End Property

    Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
    End Sub

    ''' <summary>
    ''' With no Return, this yields Ascending, the enum's zero value.
    ''' </summary>
    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returning False tells bound controls that this list raises no change events, so a view
    ''' bound to it is not told when items are added through Add.
    ''' </summary>
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return False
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

#End Region

#Region " ITypedList Interface "
    ''' <summary>
    ''' Builds the column set from the item type's properties and ignores listAccessors. Only
    ''' the six names matched below are kept, so Parent and the two numeric InternalAppliedLoad
    ''' properties never appear as columns, and the loads show only as the combined text.
    ''' </summary>
    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        Dim propDescCollection As New PropertyDescriptorCollection(Nothing)
        Dim propDesc As PropertyDescriptor

        Dim propInternalCoefficientFactor_Cpi_Pressure, propInternalCoefficientFactor_Cpi_Suction As PropertyDescriptor
        Dim propCalculatedDiagonalDimension_a_m As PropertyDescriptor
        Dim propWorstCase_DynamicPressure_q As PropertyDescriptor
        Dim propWorstCase_SizeEffectFactor_Ca As PropertyDescriptor
        Dim propInternalAppliedLoads As PropertyDescriptor


        ' Matching is by exact name string, so a property renamed in
        ' InternalPressureCoefficientValue must be renamed here as well, or its variable stays
        ' Nothing.
        For Each propDesc In TypeDescriptor.GetProperties(GetType(InternalPressureCoefficientValue))
            Select Case propDesc.Name
                Case "WorstCase_DynamicPressure_q" : propWorstCase_DynamicPressure_q = propDesc
                Case "CalculatedDiagonalDimension_a_m" : propCalculatedDiagonalDimension_a_m = propDesc
                Case "WorstCase_SizeEffectFactor_Ca" : propWorstCase_SizeEffectFactor_Ca = propDesc
                Case "InternalCoefficientFactor_Cpi_Pressure" : propInternalCoefficientFactor_Cpi_Pressure = propDesc
                Case "InternalCoefficientFactor_Cpi_Suction" : propInternalCoefficientFactor_Cpi_Suction = propDesc
                Case "InternalAppliedLoads" : propInternalAppliedLoads = propDesc
            End Select
        Next

        ' The order of these Add calls sets the column order: q, a, Ca, Cpi pressure, Cpi
        ' suction, then the loads text.
        propDescCollection.Add(propWorstCase_DynamicPressure_q)
        propDescCollection.Add(propCalculatedDiagonalDimension_a_m)
        propDescCollection.Add(propWorstCase_SizeEffectFactor_Ca)
        propDescCollection.Add(propInternalCoefficientFactor_Cpi_Pressure)
        propDescCollection.Add(propInternalCoefficientFactor_Cpi_Suction)
        propDescCollection.Add(propInternalAppliedLoads)

        Return propDescCollection
    End Function

    ''' <summary>
    ''' The same name is returned whatever accessors are passed.
    ''' </summary>
    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        Return "InternalPressureCoefficientValues"
    End Function
#End Region
End Class

Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports System.Collections
Imports System
Imports System.Xml.Serialization

''' <summary>
''' Holds the project's load combinations in order and exposes them to data-bound grids through
''' IBindingList and ITypedList. Combinations added by Add, Resize, SetDefaults or a grid's
''' AddNew all get this list as their Parent. Their Index and their factors' project lookups
''' depend on that link. NumberOfLoadCombinations reads Count and, when set, resizes the list by
''' appending blank combinations or trimming from the end. SetDefaults appends a standard set of
''' five combinations built from named load factor references, four checked for downward
''' capacity and one for uplift. Every change raises ListChanged so a bound grid stays in step.
''' </summary>
Public Class LoadCombinations
    Inherits CollectionBase
    Implements IBindingList, ITypedList


    '--------------------------------------------------------
    ' private module level variables
    '--------------------------------------------------------

    Private _parent As Object = Nothing

    '--------------------------------------------------------
    ' Properties
    '--------------------------------------------------------

    ' Shared reference to the parent object.
    <XmlIgnore()> Public Property Parent() As Object
        Get
            ' Normally the Project; factors cast this to Project when looking up load factor
            ' values, so it must be set for those lookups to work.
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this is the same as calling Resize: setting 7 on a list of 5 appends two blank
    ''' combinations, and setting 3 drops the last two.
    ''' </summary>
    Public Property NumberOfLoadCombinations() As Integer
        Get
            Return Count
        End Get
        Set(Value As Integer)
            ' Routing the setter through Resize means every added combination is parented and
            ' every change raises ListChanged, just as when Resize is called directly.
            Resize(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' Methods
    '--------------------------------------------------------
    Default Public ReadOnly Property Item(ByVal index As Integer) As LoadCombination
        Get
            ' Casts the stored element back to LoadCombination; its position here is also what
            ' the combination reports as Index.
            Return CType(List.Item(index), LoadCombination)
        End Get
    End Property

    ' Constructor.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructor with parent reference.
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Function Add(ByVal value As LoadCombination) As Integer
        ' The combination is parented before it is stored, so Index and LoadCombinationNumber
        ' work as soon as Add returns; the return value is its zero-based position.
        value.Parent = Me
        Return List.Add(value)
    End Function

    Public Sub Remove(ByVal value As LoadCombination)
        ' Removal shifts every later combination down one place, so their
        ' LoadCombinationNumber values drop by one.
        List.Remove(value)
    End Sub

    Public Function IndexOf(ByVal value As LoadCombination) As Integer
        ' Gives -1 when the combination is not in the list; LoadCombination.Index relies on
        ' this method for its position.
        Return List.IndexOf(value)
    End Function

    Public Sub Resize(ByVal newCount As Integer)
        ' Equal counts need no change. Shrinking to zero uses Clear, which unparents every
        ' combination through OnClear and raises a single Reset instead of one ItemDeleted per
        ' row.
        If newCount = Count Then
        ElseIf newCount < Count Then
            If newCount = 0 Then
                Clear()
            Else
                ' Removes from the end so the surviving combinations keep their positions:
                ' with Count 5 and newCount 2, i takes 5, 4 and 3, removing indices 4, 3 and 2
                ' and raising ItemDeleted for each. The removed combinations keep their Parent
                ' reference, since only Clear resets it.
                For i As Integer = Count To newCount + 1 Step -1
                    RemoveAt(i - 1)
                Next
            End If
        Else
            ' Appends blank combinations through Add so each is parented: going from Count 1
            ' to newCount 3, i takes 2 and 3 and two combinations are added, each selected,
            ' set to Downward and holding no factors.
            For i As Integer = Count + 1 To newCount
                Dim loadCombination As New LoadCombination
                Add(loadCombination)
            Next
        End If

    End Sub

    ' Handles when a LoadCombination is removed from the collection.
    Private Sub RemoveChild(ByVal child As LoadCombination)
        ' Handler for a combination's RemoveMe event, subscribed in OnInsertComplete; it
        ' removes the sender and so raises ItemDeleted like Remove.
        List.Remove(child)
    End Sub

#Region "Events"

    ' When the collection is cleared.
    Protected Overrides Sub OnClear()
        'Ensure each element is unparented.
        For Each obj As LoadCombination In List
            ' Unparents each combination before the list empties, so a cleared combination's
            ' Index no longer points at this list.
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
        ' Subscribing here catches every insert path (Add, Resize, SetDefaults and AddNew)
        ' because all of them end in List.Add.
        AddHandler CType(value, LoadCombination).RemoveMe, AddressOf RemoveChild
        'Raises an event when number of items has changed.
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub
#End Region

#Region "IBindingList"
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub

    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        ' The constructor already sets Parent to this list; List.Add then hooks RemoveMe and
        ' raises ItemAdded for the grid.
        Dim lc As New LoadCombination(Me)
        List.Add(lc)
        Return lc
    End Function

    ''' <summary>
    ''' Grids may edit, add and remove combination rows; the three Allow properties all report
    ''' True.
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
    ''' Raised by the On...Complete overrides for adds, removals, replacements and Clear;
    ''' SupportsChangeNotification tells binding clients to listen for it.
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
    ''' Sorting and searching are reported as unsupported, so binding clients are not expected
    ''' to rely on ApplySort, Find or the index methods.
    ''' </summary>
    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        ' Columns come from the LoadCombination type, so a grid can show them with no rows
        ' present.
        Return TypeDescriptor.GetProperties(GetType(LoadCombination))
    End Function

    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        ' Fixed name reported to binding clients for this list.
        Return "LoadCombinations"
    End Function
#End Region

    ''' <summary>
    ''' Appends five combinations to whatever is already present: on an empty list they become
    ''' numbers 1 to 5, and on a list of 3 they become 4 to 8. Each LoadFactorReference must
    ''' equal a key in the project's LoadFactors exactly. An unmatched reference gives a
    ''' LoadFactorValue of 0 and an AssociatedLoad of Dead rather than an error.
    ''' </summary>
    Public Sub SetDefaults()
        'Here is one example of a load combination which will have been generated
        'automatically in Downloadtable.ExtractLoads() based upon the support case
        'governing for both sides:
        'Density
        'Dead
        'Superimposed
        '100mm packer thickness load case governs strong side of connection soffit and footing
        'Support Load Case 1 (nothing servicewise attached to support) governs 
        'the weak side of connection soffit and footing
        'WindGround for both locations in FlowChart...This functionality is purely based upon
        'the reality that flowchart calculation uses one wind speed (on a given ground roughness)
        'which is most applicable to the weak side of the connection soffit and footing
        'and the strong side can just make use of the same wind speed
        'Run 1 : From column
        Dim LoadCombination1 As New LoadCombination
        ' Adding the combination first gives it this list as Parent, so its factors can later
        ' climb through it to the project.
        Add(LoadCombination1)
        With LoadCombination1.LoadCombinationFactors
            Dim LoadCombinationFactor1 As New LoadCombinationFactor
            ' Each factor is added to the combination's list before its properties are set,
            ' because AssociatedCapacity is stored on the combination and an unparented factor
            ' ignores the assignment.
            LoadCombination1.LoadCombinationFactors.Add(LoadCombinationFactor1)
            With LoadCombinationFactor1
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 1 Dead"
                ' All three factors write Downward to the same combination, which already
                ' defaults to Downward, so the combination ends up checked for downward
                ' capacity.
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor2 As New LoadCombinationFactor
            LoadCombination1.LoadCombinationFactors.Add(LoadCombinationFactor2)
            With LoadCombinationFactor2
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 1 Super"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor3 As New LoadCombinationFactor
            LoadCombination1.LoadCombinationFactors.Add(LoadCombinationFactor3)
            With LoadCombinationFactor3
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 1 Services"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
        End With
        'Run 2 : From column
        Dim LoadCombination2 As New LoadCombination
        ' Second combination: dead, superimposed and service terms for condition 2, followed
        ' by a wind pressure term.
        Add(LoadCombination2)
        With LoadCombination2.LoadCombinationFactors
            Dim LoadCombinationFactor1 As New LoadCombinationFactor
            LoadCombination2.LoadCombinationFactors.Add(LoadCombinationFactor1)
            With LoadCombinationFactor1
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 2 Dead"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor2 As New LoadCombinationFactor
            LoadCombination2.LoadCombinationFactors.Add(LoadCombinationFactor2)
            With LoadCombinationFactor2
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 2 Super"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor3 As New LoadCombinationFactor
            LoadCombination2.LoadCombinationFactors.Add(LoadCombinationFactor3)
            With LoadCombinationFactor3
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 2 Service"
                ' Reference strings are matched as written, so this text must equal the key of
                ' the condition 2 service load factor in the project.
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            'Wind Pressure (as opposed to Wind uplift) will cause an addition
            'to the strong side of the connection when considering downward
            'connection capacity. This applies to all end walls or when ends of roof
            'are downwind of roof to side walls. This is an automatic explicit check
            'Wind pressures do not cause an addition to the weak side of the
            'connection when considering downward capacity
            'So for a duopitched building with all side walls taking wind loading
            'the downward wind pressure will be added to the weak side because all the ends of the roof are upwind of the side walls
            'and there is never an instance where the ends of the roof get loaded because they are downwind of the staggered side walls
            'and a lee side type loading condition is induced on a roof slope as a result in particular of a deciduous tree being next to the side wall...
            'If we have two cases of a wall and footing connection detail i.e. load case 1 & 2 from column...
            'these two load cases have been taken (upwind and downwind case respectively)...
            'They are both triggered from a deciduous tree along the gable end of the
            'duo pitched frame doesn't cause wind action to be applied to the end walls
            'but it can still cause a wind pressure load case at the roof level if
            'it is next to a slope in such a way that it shields the slope and
            'therefore induces the lee side roof load coefficients in flowchart
            'This lee side loading condition cannot/does not occur at a fixed end
            'wall thus we don't have to worry about it
            'For one side of the connection (a simple connection) such as the staggered side wall connection
            'we would have the run for the wall connection being the wind loading
            'case based on the ground roughness and largest F coeff or Kb
            'of the support condition(s) based on the wind action of
            'a GroundRoughness which triggers the wind loading condition
            'We haven't considered the lee side loading condition in this industry
            'yet...So no need to create one instant (or think too deeply)
            'just now...If the few Duopitched buildings we've done have a tree next
            'to the building, bet then that would be the case

            Dim LoadCombinationFactor4 As New LoadCombinationFactor
            ' Added after the three gravity terms, so it appears fourth in the grid; position
            ' within the list follows only the order of Add calls.
            LoadCombination2.LoadCombinationFactors.Add(LoadCombinationFactor4)
            With LoadCombinationFactor4
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 2 WindPressure"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
        End With
        'Run 3 : From column
        Dim LoadCombination3 As New LoadCombination
        ' The third combination has no superimposed term, so it holds three factors: dead,
        ' service and wind pressure for condition 3.
        Add(LoadCombination3)
        With LoadCombination3.LoadCombinationFactors
            Dim LoadCombinationFactor1 As New LoadCombinationFactor
            LoadCombination3.LoadCombinationFactors.Add(LoadCombinationFactor1)
            With LoadCombinationFactor1
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 3 Dead"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor2 As New LoadCombinationFactor
            'the Super dead load doesn't play a part in the weak
            'direction as it will be mopped up by the purlins
            LoadCombination3.LoadCombinationFactors.Add(LoadCombinationFactor2)
            With LoadCombinationFactor2
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                ' The service term takes the second slot because the superimposed term is left
                ' out of this combination.
                .LoadFactorReference = "Download Condition 3 Service"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor3 As New LoadCombinationFactor
            LoadCombination3.LoadCombinationFactors.Add(LoadCombinationFactor3)
            'Wind Pressure (as opposed to Wind uplift) will cause an addition
            'to the strong side of the connection when considering downward
            'connection capacity. This applies to all end walls or when ends of roof
            'are downwind of roof to side walls. This is an automatic explicit check
            'Wind pressures do not cause an addition to the weak side of the
            'connection when considering downward capacity
            'So for a duopitched building with all side walls taking wind loading
            'the downward wind pressure will be added to the weak side because all the ends of the roof are upwind of the side walls
            'and there is never an instance where the ends of the roof get loaded because they are downwind of the staggered side walls
            'and a lee side type loading condition is induced on a roof slope as a result in particular of a deciduous tree being next to the side wall...
            With LoadCombinationFactor3
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 3 WindPressure"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
        End With
        'Run 4 : From column
        Dim LoadCombination4 As New LoadCombination
        ' The fourth combination is the only default one checked against upward capacity.
        Add(LoadCombination4)
        With LoadCombination4.LoadCombinationFactors
            Dim LoadCombinationFactor1 As New LoadCombinationFactor
            LoadCombination4.LoadCombinationFactors.Add(LoadCombinationFactor1)
            'Do we lower the weight of the sections to make the case for a
            'lighter packer thickness and therefore greater uplift?
            With LoadCombinationFactor1
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Uplift Load Condition WindUplift"
                ' Setting Upward on a factor writes to the combination, switching the whole
                ' combination from its Downward default to Upward; the second factor sets the
                ' same value again.
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Upward
            End With
            Dim LoadCombinationFactor2 As New LoadCombinationFactor
            LoadCombination4.LoadCombinationFactors.Add(LoadCombinationFactor2)
            With LoadCombinationFactor2
                ' Subtraction marks the dead load as acting against the wind uplift in this
                ' combination; every other default term uses Addition.
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Subtraction
                .LoadFactorReference = "Uplift Load Condition Dead"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Upward
            End With
        End With
        'Run 5 : From column
        Dim LoadCombination5 As New LoadCombination
        ' The fifth combination reuses the condition 1 dead and services references of the
        ' first combination, leaves out the superimposed term and adds drifted snow.
        Add(LoadCombination5)
        With LoadCombination5.LoadCombinationFactors
            Dim LoadCombinationFactor1 As New LoadCombinationFactor
            LoadCombination5.LoadCombinationFactors.Add(LoadCombinationFactor1)

            With LoadCombinationFactor1
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Download Condition 1 Dead"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With
            Dim LoadCombinationFactor2 As New LoadCombinationFactor
            LoadCombination5.LoadCombinationFactors.Add(LoadCombinationFactor2)
            'Ignore Super imposed dead load as the purlin will spread
            'This loading down the other part of the structure so that the I beam
            'will confidently bear it...i.e carries a much smaller line load which
            'can be easily carried by the I beam in its weak direction
            With LoadCombinationFactor2
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                ' Same reference text as in the first combination, so both combinations
                ' resolve to the same project load factor.
                .LoadFactorReference = "Download Condition 1 Services"
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With

            Dim LoadCombinationFactor4 As New LoadCombinationFactor
            ' This is the third factor in the combination; the variable name does not affect
            ' its position, which follows the order of Add calls.
            LoadCombination5.LoadCombinationFactors.Add(LoadCombinationFactor4)
            'Listed as particular live load in existing structures
            'class books and on page 122 of 246 of the updated SCI
            'E4 Document
            'We would make the weak connection case from both sides of the frame for consideration in
            'this packer thickness calculation as the snow loading on the roof only
            'affects the connection between the roof and the side walls which is
            'strong capacity in as much as the purlins are spanning onto the connection from this direction
            'Snow load will have minimal effect on the connection between
            'the roof the side wall. This may be used to justify the use
            'of a different packer thickness...(Wasn't done by the engineering dept and
            'would not be advised however).
            'The strength of the connection is compromised by this direction of loading
            'and the actual packer thickness being used.
            'You'd need to cater for this in your assessment. Snow load would be a
            'worsening effect acting on the roof connection and the strong side of the side wall connection
            'on the strong side of the connection, from the roof or wall or what
            With LoadCombinationFactor4
                .Operator = Evriria.Solrorel.Design.Projects.LoadCombinationFactor.Operators.Addition
                .LoadFactorReference = "Snow Load Condition Drifted Snow"
                ' Downward again, so the fifth combination stays checked for downward capacity
                ' like the first three.
                .AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward
            End With

        End With
    End Sub
End Class

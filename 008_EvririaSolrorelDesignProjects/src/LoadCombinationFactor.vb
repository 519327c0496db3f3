Option Explicit On
Option Strict On
Option Infer Off

Imports System

Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Represents one term in a load combination: an operator, a string that names a load factor in
''' the project, and editing support for data-bound grids. Its value and load type are found by
''' walking Parent from the factor list to the combination, then to the LoadCombinations list
''' and to the Project. Its capacity direction is read from and written to the owning
''' combination rather than stored here. BeginEdit snapshots the editable fields. CancelEdit
''' restores them and, for a row never committed, raises RemoveMe so the owning list drops it.
''' EndEdit commits.
''' </summary>
Public Class LoadCombinationFactor
    Implements IEditableObject

    '--------------------------------------------------------
    'Enums
    '--------------------------------------------------------

    <TypeConverter(GetType(OperatorConverter))> Public Enum Operators
        Addition
        Subtraction
    End Enum

    '--------------------------------------------------------
    ' private module level variables
    '--------------------------------------------------------

    Private _parent As Object = Nothing
    Private _operator As Operators = Operators.Addition
    Private _loadFactorReference As String
    ''' <summary>
    ''' _editing stops a second BeginEdit from overwriting the snapshot; _isNew stays True until
    ''' the first EndEdit or CancelEdit, marking a row that has not yet been committed.
    ''' </summary>
    Private _editing As Boolean = False
    Private _isNew As Boolean = True
    Private _oldOperator As Operators
    Private _oldloadFactorReference As String
    ''' <summary>
    ''' Snapshot fields filled by BeginEdit and read back by CancelEdit.
    ''' </summary>
    Private _oldAssociatedCapacity As LoadCombination.AssociatedCapacities
    '--------------------------------------------------------
    ' Events
    '--------------------------------------------------------

    Friend Event RemoveMe(ByVal obj As LoadCombinationFactor)

    '--------------------------------------------------------
    ' Properties
    '--------------------------------------------------------

    ' Parent reference to the owning collection.
    <XmlIgnore()> Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Property [Operator]() As Operators
        Get
            Return _operator
        End Get
        Set(Value As Operators)
            _operator = Value
        End Set
    End Property

    Public Property LoadFactorReference() As String
        Get
            Return _loadFactorReference
        End Get
        Set(Value As String)
            _loadFactorReference = Value
        End Set
    End Property

    Public Property AssociatedCapacity As LoadCombination.AssociatedCapacities
        Get
            ' The getter casts without a null check, so the factor must be inside a
            ' LoadCombinationFactors list whose Parent is a LoadCombination. All factors in
            ' one combination share this single value, so setting it on one factor changes it
            ' for the others.
            Return CType(CType(_parent, LoadCombinationFactors).Parent, LoadCombination).AssociatedCapacity
        End Get
        Set(value As LoadCombination.AssociatedCapacities)
            If _parent IsNot Nothing Then
                ' An unparented factor ignores the assignment, which is why a factor must be
                ' added to its list before AssociatedCapacity is set.
                CType(CType(_parent, LoadCombinationFactors).Parent, LoadCombination).AssociatedCapacity = value
            End If
        End Set
    End Property

    Public ReadOnly Property LoadFactorValue As Double
        Get
            ' Climbs four parents (factor list, combination, LoadCombinations, then Project),
            ' so the factor must sit in a combination that is inside the project's list.
            Dim p As Project = CType(CType(CType(CType(_parent, LoadCombinationFactors).Parent, LoadCombination).Parent, LoadCombinations).Parent, Project)

            ' A reference with no matching load factor yields 0 instead of a value.
            If p.LoadFactors(_loadFactorReference) Is Nothing Then Return 0

            Return p.LoadFactors(_loadFactorReference).Value
        End Get
    End Property

    Public ReadOnly Property AssociatedLoad As LoadFactor.AssociatedLoads
        Get
            Dim p As Project = CType(CType(CType(CType(_parent, LoadCombinationFactors).Parent, LoadCombination).Parent, LoadCombinations).Parent, Project)

            ' With no matching load factor, the load type reported is Dead.
            If p.LoadFactors(_loadFactorReference) Is Nothing Then Return LoadFactor.AssociatedLoads.Dead

            Return p.LoadFactors(_loadFactorReference).AssociatedLoad
        End Get
    End Property

    '--------------------------------------------------------
    ' Methods
    '--------------------------------------------------------

    'Class constructor
    Public Sub New()
        MyBase.New()
    End Sub

    'Class constructor (assigns reference to the owning collection)
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent

    End Sub

    Public Sub BeginEdit() Implements System.ComponentModel.IEditableObject.BeginEdit
        If Not _editing Then
            _editing = True
            _oldOperator = _operator
            _oldloadFactorReference = _loadFactorReference
            ' Reading AssociatedCapacity here needs the full parent chain up to the
            ' combination.
            _oldAssociatedCapacity = AssociatedCapacity
        End If
    End Sub

    Public Sub CancelEdit() Implements System.ComponentModel.IEditableObject.CancelEdit
        If _editing Then
            _editing = False
            _operator = _oldOperator
            _loadFactorReference = _oldloadFactorReference
            ' Restoring the capacity writes to the owning combination, so a cancelled edit also
            ' undoes a capacity change made through this factor.
            AssociatedCapacity = _oldAssociatedCapacity
        End If

        ' _isNew is cleared before RemoveMe is raised so that a repeated cancel cannot remove
        ' the row twice. The owning list subscribed to RemoveMe when the factor was inserted
        ' and removes it in RemoveChild.
        If _isNew Then
            _isNew = False
            RaiseEvent RemoveMe(Me)
        End If
    End Sub

    Public Sub [EndEdit]() Implements System.ComponentModel.IEditableObject.EndEdit
        ' Commits by dropping the editing and new-row flags; after this, a CancelEdit neither
        ' restores the snapshot nor removes the factor.
        _editing = False
        _isNew = False

    End Sub
End Class

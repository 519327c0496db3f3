Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml.Serialization

''' <summary>
''' Represents one load combination: a flag saying whether it is selected, the capacity
''' direction it is checked against, and its own list of factors. The combination finds its
''' position by asking its owning LoadCombinations list. Its factor list is created pointing
''' back at the combination, so each factor can climb to it for the capacity direction and on up
''' to the project.
''' </summary>
Public Class LoadCombination

    '--------------------------------------------------------
    'Enums
    '--------------------------------------------------------
    Public Enum AssociatedCapacities
        Downward
        Upward
    End Enum
    '--------------------------------------------------------
    ' private module level variables
    '--------------------------------------------------------

    Private _parent As Object = Nothing
    ''' <summary>
    ''' New combinations start selected and are checked for downward capacity.
    ''' </summary>
    Private _selected As Boolean = True
    Private _associatedCapacity As AssociatedCapacities = AssociatedCapacities.Downward
    ''' <summary>
    ''' The field initializer runs during construction with Me as the parent, so every factor
    ''' list built here already knows its combination; factors read and write AssociatedCapacity
    ''' through this link.
    ''' </summary>
    Private _loadCombinationFactors As LoadCombinationFactors = New LoadCombinationFactors(Me)

    '--------------------------------------------------------
    ' Events
    '--------------------------------------------------------

    Friend Event RemoveMe(ByVal obj As LoadCombination)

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

    Public ReadOnly Property Index() As Integer
        Get
            ' Works only while Parent is the owning LoadCombinations; IndexOf gives -1 if this
            ' combination is not in that list.
            Return CType(_parent, LoadCombinations).IndexOf(Me)
        End Get
    End Property

    Public ReadOnly Property LoadCombinationNumber() As Integer
        Get
            ' One-based number for display: the third combination has Index 2 and number 3.
            Return (Index() + 1)
        End Get
    End Property

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal Value As Boolean)
            _selected = Value
        End Set
    End Property

    Public Property AssociatedCapacity() As AssociatedCapacities
        Get
            Return _associatedCapacity
        End Get
        Set(ByVal Value As AssociatedCapacities)
            _associatedCapacity = Value
        End Set
    End Property

    Public Property LoadCombinationFactors() As LoadCombinationFactors
        Get
            Return _loadCombinationFactors
        End Get
        Set(ByVal Value As LoadCombinationFactors)
            ' A list assigned here must have this combination as its Parent for its factors to
            ' resolve the capacity direction and the load factor values.
            _loadCombinationFactors = Value
        End Set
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

End Class

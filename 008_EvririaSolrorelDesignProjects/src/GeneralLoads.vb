Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml.Serialization

''' <summary>
''' Holds a project's three unfactored loads (dead, service and superimposed) together with an
''' untyped reference to the owner. Each load is a Double in the units of the _kNm2 suffix. The
''' values are plain stored fields with no validation or change events. The parent reference is
''' excluded from XML serialization, so only the three loads are written.
''' </summary>
Public Class GeneralLoads

    '--------------------------------------------------------
    ' private module level variables
    '--------------------------------------------------------

    Private _parent As Object = Nothing

    Private _unfactoredDeadLoad_kNm2 As Double
    Private _unfactoredServiceLoad_kNm2 As Double
    Private _unfactoredSuperimposedLoad_kNm2 As Double

    '--------------------------------------------------------
    ' Events
    '--------------------------------------------------------

    'None

    '--------------------------------------------------------
    ' Properties
    '--------------------------------------------------------

    ' Parent reference.
    <XmlIgnore()> Public Property Parent() As Object
        Get
            ' Setting the property name inside Get returns the stored owner; XmlIgnore keeps
            ' this back-reference out of the serialized data.
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made: zero, a negative value or any other Double is stored as given,
    ''' and the same holds for the other two loads.
    ''' </summary>
    Public Property UnfactoredDeadLoad_kNm2() As Double
        Get
            Return _unfactoredDeadLoad_kNm2
        End Get
        Set(Value As Double)
            _unfactoredDeadLoad_kNm2 = Value
        End Set
    End Property

    'Service load excluding the superimposed loading (i.e. excluding cladding )
    Public Property UnfactoredServiceLoad_kNm2() As Double
        Get
            Return _unfactoredServiceLoad_kNm2
        End Get
        Set(Value As Double)
            _unfactoredServiceLoad_kNm2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from the service load so that each can be read and set on its own; all
    ''' three start at 0 until assigned.
    ''' </summary>
    Public Property UnfactoredSuperimposedLoad_kNm2() As Double
        Get
            Return _unfactoredSuperimposedLoad_kNm2
        End Get
        Set(Value As Double)
            _unfactoredSuperimposedLoad_kNm2 = Value
        End Set
    End Property

    '--------------------------------------------------------
    ' Methods
    '--------------------------------------------------------

    'Class constructor
    Public Sub New()
        MyBase.New()
    End Sub

    'Class constructor (assigns parent reference)
    Public Sub New(ByVal parent As Object)
        ' Runs the parameterless constructor and then records the owner, which may be any
        ' object.
        Me.New()
        _parent = parent
    End Sub

End Class

Option Explicit On 

Imports Evriria.Reporting

''' <summary>
''' Carries the toolkit settings for a report page: the page and report it belongs to, the
''' collection and item objects that actions work on, one Allow flag per action, and the option to
''' preselect. Values are set either all at once through the full constructor, or through the
''' parameterless constructor followed by property sets. No member checks the values or relates them
''' to each other. Until set, every flag is False, every object is Nothing and DefaultOption is
''' None.
''' </summary>
Public Class ToolkitOption
    Private _page As WizardPageFormBase = Nothing
    Private _report As IReport = Nothing
    ''' <summary>
    ''' Typed as Object so any collection can be held. Code that reads it must cast it to the type
    ''' it expects.
    ''' </summary>
    Private _collectionObject As Object = Nothing
    Private _itemObject As Object = Nothing
    Private _allowAdd As Boolean = False
    Private _allowEdit As Boolean = False
    Private _allowDelete As Boolean = False
    Private _allowPrint As Boolean = False
    Private _allowOutputToWord As Boolean = False
    ''' <summary>
    ''' This can name an action whose Allow flag is False, because nothing here links the default to
    ''' the flags.
    ''' </summary>
    Private _defaultOption As OptionTypes = OptionTypes.None
    ''' <summary>
    ''' Values are explicit and skip 6, so anything that stores these as integers must use these
    ''' numbers, not positions. PrintPreview and OutputToWordDocument have no Allow flag of their
    ''' own.
    ''' </summary>
    Enum OptionTypes
        ''' <summary>
        ''' Zero is also the default of an uninitialised OptionTypes, so an instance built without a
        ''' default option reports None.
        ''' </summary>
        None = 0
        Add = 1
        Edit = 2
        Delete = 3
        Print = 4
        PrintPreview = 5
        OutputToWord = 7
        OutputToWordDocument = 8
    End Enum

#Region " Property Stuff - Public "
    Public Property Page() As WizardPageFormBase
        Get
            Return _page
        End Get
        Set(ByVal Value As WizardPageFormBase)
            _page = Value
        End Set
    End Property
    Public Property Report() As IReport
        Get
            Return _report
        End Get
        Set(ByVal Value As IReport)
            _report = Value
        End Set
    End Property
    Public Property CollectionObject() As Object
        Get
            Return _collectionObject
        End Get
        Set(ByVal Value As Object)
            _collectionObject = Value
        End Set
    End Property
    Public Property ItemObject() As Object
        Get
            Return _itemObject
        End Get
        Set(ByVal Value As Object)
            _itemObject = Value
        End Set
    End Property
    Public Property AllowAdd() As Boolean
        Get
            Return _allowAdd
        End Get
        Set(ByVal Value As Boolean)
            _allowAdd = Value
        End Set
    End Property
    Public Property AllowEdit() As Boolean
        Get
            Return _allowEdit
        End Get
        Set(ByVal Value As Boolean)
            _allowEdit = Value
        End Set
    End Property
    Public Property AllowDelete() As Boolean
        Get
            Return _allowDelete
        End Get
        Set(ByVal Value As Boolean)
            _allowDelete = Value
        End Set
    End Property
    Public Property AllowPrint() As Boolean
        Get
            Return _allowPrint
        End Get
        Set(ByVal Value As Boolean)
            _allowPrint = Value
        End Set
    End Property
    Public Property AllowOutputToWord() As Boolean
        Get
            Return _allowOutputToWord
        End Get
        Set(ByVal Value As Boolean)
            _allowOutputToWord = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter does no range check, so an integer converted to OptionTypes outside the listed
    ''' values is stored as given.
    ''' </summary>
    Public Property DefaultOption() As OptionTypes
        Get
            Return _defaultOption
        End Get
        Set(ByVal Value As OptionTypes)
            _defaultOption = Value
        End Set
    End Property
#End Region

#Region " Overloaded Constructors "
    ''' <summary>
    ''' Leaves every field at its declared initial value.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal page As WizardPageFormBase, _
                   ByVal report As IReport, _
                   ByVal collectionObject As Object, _
                   ByVal itemObject As Object, _
                   ByVal allowAdd As Boolean, _
                   ByVal allowEdit As Boolean, _
                   ByVal allowDelete As Boolean, _
                   ByVal allowPrint As Boolean, _
                   ByVal allowOutputToWord As Boolean, _
                   ByVal defaultOption As OptionTypes)
        ' Chains to the parameterless constructor, then overwrites every field, so none of the
        ' initial defaults survive this overload.
        Me.New()

        ' Each argument is stored as given, with no Nothing or consistency checks.
        _page = page
        _report = report
        _collectionObject = collectionObject
        _itemObject = itemObject
        _allowAdd = allowAdd
        _allowEdit = allowEdit
        _allowDelete = allowDelete
        _allowPrint = allowPrint
        _allowOutputToWord = allowOutputToWord
        _defaultOption = defaultOption
    End Sub
#End Region

End Class

Imports Evriria.Solrorel.Sections

''' <summary>
''' One load entry on a purlin: the reference is the key that BayPurlinAppliedLoads looks it up
''' by, and the type and factor value are stored next to the worst-case and four per-face loads.
''' No value is derived from another inside this class, so the factored figures are only what
''' callers assign.
''' </summary>
Public Class BayPurlinAppliedLoad
  ''' <summary>
  ''' Back-reference to the owner; BayPurlinAppliedLoads.Add sets it to the collection itself, not
  ''' to the object that owns that collection.
  ''' </summary>
  Private _parent              As Object
  Private _loadFactorReference As String
  Private _loadFactorValue As Double
  Private _associatedLoad As LoadFactor.AssociatedLoads
  ''' <summary>
  ''' Worst-case and per-face values are plain stored numbers; setting one face does not update
  ''' the worst case or the factored values.
  ''' </summary>
  Private _unfactoredLoad_WorstCase_kNm2 As Double
  Private _factoredLoad_WorstCase_kNm2 As Double
  Private _unfactoredLoad_Face1_kNm2 As Double
  Private _unfactoredLoad_Face2_kNm2 As Double
  Private _unfactoredLoad_Face3_kNm2 As Double
  Private _unfactoredLoad_Face4_kNm2 As Double
  Private _factoredLoad_Face1_kNm2 As Double
  Private _factoredLoad_Face2_kNm2 As Double
  Private _factoredLoad_Face3_kNm2 As Double
  Private _factoredLoad_Face4_kNm2 As Double


  ''' <summary>
  ''' Kept out of XML output so serialization does not walk back up to the owner; after loading,
  ''' Parent stays Nothing until code assigns it again.
  ''' </summary>
  <Xml.Serialization.XmlIgnore()>
  Public Property Parent() As Object
    Get
      Return _parent
    End Get
    Set(ByVal Value As Object)
      _parent = Value
    End Set
  End Property

  Public Property LoadFactorReference As String
    Get
      Return _loadFactorReference
    End Get
    Set(value As String)
      _loadFactorReference = value
    End Set
  End Property

  Public Property loadFactorValue As Double
    Get
      Return _loadFactorValue
    End Get
    Set(value As Double)
      _loadFactorValue = value
    End Set
  End Property


  Public Property AssociatedLoad As LoadFactor.AssociatedLoads
    Get
      Return _associatedLoad
    End Get
    Set(value As LoadFactor.AssociatedLoads)
      _associatedLoad = value
    End Set
  End Property

  Public Property UnfactoredLoad_WorstCase_kNm2 As Double
    Get
      Return _unfactoredLoad_WorstCase_kNm2
    End Get
    Set(value As Double)
      _unfactoredLoad_WorstCase_kNm2 = value
    End Set
  End Property

  Public Property FactoredLoad_WorstCase_kNm2 As Double
    Get
      Return _factoredLoad_WorstCase_kNm2
    End Get
    Set(value As Double)
      _factoredLoad_WorstCase_kNm2 = value
    End Set
  End Property

  Public Property UnfactoredLoad_Face1_kNm2 As Double
    Get
      Return _unfactoredLoad_Face1_kNm2
    End Get
    Set(value As Double)
      _unfactoredLoad_Face1_kNm2 = value
    End Set
  End Property

  Public Property UnfactoredLoad_Face2_kNm2 As Double
    Get
      Return _unfactoredLoad_Face2_kNm2
    End Get
    Set(value As Double)
      _unfactoredLoad_Face2_kNm2 = value
    End Set
  End Property

  Public Property UnfactoredLoad_Face3_kNm2 As Double
    Get
      Return _unfactoredLoad_Face3_kNm2
    End Get
    Set(value As Double)
      _unfactoredLoad_Face3_kNm2 = value
    End Set
  End Property

  Public Property UnfactoredLoad_Face4_kNm2 As Double
    Get
      Return _unfactoredLoad_Face4_kNm2
    End Get
    Set(value As Double)
      _unfactoredLoad_Face4_kNm2 = value
    End Set
  End Property

  Public Property FactoredLoad_Face1_kNm2 As Double
    Get
      Return _factoredLoad_Face1_kNm2
    End Get
    Set(value As Double)
      _factoredLoad_Face1_kNm2 = value
    End Set
  End Property

  Public Property FactoredLoad_Face2_kNm2 As Double
    Get
      Return _factoredLoad_Face2_kNm2
    End Get
    Set(value As Double)
      _factoredLoad_Face2_kNm2 = value
    End Set
  End Property

  Public Property FactoredLoad_Face3_kNm2 As Double
    Get
      Return _factoredLoad_Face3_kNm2
    End Get
    Set(value As Double)
      _factoredLoad_Face3_kNm2 = value
    End Set
  End Property

  Public Property FactoredLoad_Face4_kNm2 As Double
    Get
      Return _factoredLoad_Face4_kNm2
    End Get
    Set(value As Double)
      _factoredLoad_Face4_kNm2 = value
    End Set
  End Property


  ''' <summary>
  ''' Defaults give an empty reference, a zero factor, the Dead load type and zero for every load,
  ''' so a new entry adds nothing until its values are set.
  ''' </summary>
  Public Sub New()
    _parent = Nothing
    _loadFactorReference = ""
    _loadFactorValue = 0
    _associatedLoad = LoadFactor.AssociatedLoads.Dead
    _unfactoredLoad_WorstCase_kNm2 = 0
    _factoredLoad_WorstCase_kNm2 = 0
    _unfactoredLoad_Face1_kNm2 = 0
    _unfactoredLoad_Face2_kNm2 = 0
    _unfactoredLoad_Face3_kNm2 = 0
    _unfactoredLoad_Face4_kNm2 = 0
    _factoredLoad_Face1_kNm2 = 0
    _factoredLoad_Face2_kNm2 = 0
    _factoredLoad_Face3_kNm2 = 0
    _factoredLoad_Face4_kNm2 = 0
  End Sub

  ''' <summary>
  ''' MyClass.New runs first so every default is in place before the parent is stored; reversing
  ''' the order would wipe the parent back to Nothing.
  ''' </summary>
  Public Sub New(ByVal parent As Object)
    MyClass.New()
    _parent = parent
  End Sub

End Class

''' <summary>
''' Typed list of applied loads with lookup by position or by load-factor reference.
''' </summary>
Public Class BayPurlinAppliedLoads
  Inherits System.Collections.CollectionBase

  Private _parent As Object

  ''' <summary>
  ''' Excluded from XML for the same back-reference reason as on each load.
  ''' </summary>
  <Xml.Serialization.XmlIgnore()>
  Public Property Parent() As Object
    Get
      Return _parent
    End Get
    Set(ByVal Value As Object)
      _parent = Value
    End Set
  End Property

  Public Sub New()
    _parent = Nothing
  End Sub

  Public Sub New(ByVal parent As Object)
    MyClass.New()
    _parent = parent
  End Sub


  ''' <summary>
  ''' Casts the stored item; an index outside 0 to Count - 1 throws from the underlying list.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As BayPurlinAppliedLoad
    Get
      Return CType(List.Item(index), BayPurlinAppliedLoad)
    End Get
  End Property

  ''' <summary>
  ''' Linear search that returns the first entry whose reference matches, so with duplicate
  ''' references the later ones can't be reached by name; returns Nothing when none matches.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal loadFactorReference As String) As BayPurlinAppliedLoad
    Get
      For Each fl As BayPurlinAppliedLoad In Me
        If fl.LoadFactorReference = loadFactorReference Then
          Return fl
        End If
      Next
      Return Nothing
    End Get
  End Property


  ''' <summary>
  ''' Sets the load's Parent to this collection before storing it and returns its new index; a
  ''' Nothing value fails on the Parent assignment.
  ''' </summary>
  Public Function Add(ByVal value As BayPurlinAppliedLoad) As Integer
    value.Parent = Me
    Return (List.Add(value))
  End Function


  ''' <summary>
  ''' CollectionBase's list throws ArgumentException when the object is not in the collection, so
  ''' callers should check IndexOf first if unsure.
  ''' </summary>
  Public Sub Remove(ByVal obj As BayPurlinAppliedLoad)
    List.Remove(obj)
  End Sub


  ''' <summary>
  ''' Returns -1 when the load is absent.
  ''' </summary>
  Public Function IndexOf(ByVal value As BayPurlinAppliedLoad) As Integer
    Return (List.IndexOf(value))
  End Function


End Class

''' <summary>
''' Purlins of one bay, held as a typed list that grid views can bind to read-only for structure:
''' rows can be edited but not added, removed, sorted or searched through the binding.
''' </summary>
Public Class BayPurlins
  Inherits System.Collections.CollectionBase
  Implements System.ComponentModel.IBindingList

  Private _parent As Object

  <Xml.Serialization.XmlIgnore()>
  Public Property Parent() As Object
    Get
      Return _parent
    End Get
    Set(ByVal Value As Object)
      _parent = Value
    End Set
  End Property

  ''' <summary>
  ''' Makes a fresh GUID in the 32-hex-digit "N" form on every read, so two reads never return the
  ''' same value; it is not checked against IDs already in the list.
  ''' </summary>
  Public ReadOnly Property NextUniquePurlinID As String
    Get
      Return System.Guid.NewGuid().ToString("N")
    End Get
  End Property


  ''' <summary>
  ''' Counts this bay and every bay after it.
  ''' </summary>
  Public ReadOnly Property RemainingNumberOfBaySpans As Integer
    Get
      ' Requires Parent to be a Bay whose own Parent is a Bays list; with no parent the next
      ' line fails on Nothing.
      Dim thisBay As Bay = _parent
      Dim allBays As Bays = thisBay.Parent
      ' Example: with 5 bays and this bay numbered 2, the result is 5 - (2 - 1) = 4, which
      ' assumes bay numbers start at 1 and match their order.
      Return (allBays.Count - (thisBay.BayNumber - 1))
    End Get
  End Property


  Public Sub New()
    _parent = Nothing
  End Sub

  Public Sub New(ByVal parent As Object)
    MyClass.New()
    _parent = parent
  End Sub


  ''' <summary>
  ''' Casts the stored item; an out-of-range index throws from the underlying list.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As BayPurlin
    Get
      Return CType(List.Item(index), BayPurlin)
    End Get
  End Property

  ''' <summary>
  ''' Returns the first purlin with a matching MemberID, or Nothing when there is none.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal memberId As String) As BayPurlin
    Get
      For Each m As BayPurlin In Me
        If m.MemberID = memberId Then
          Return m
        End If
      Next
      Return Nothing
    End Get
  End Property


  ''' <summary>
  ''' Sets the purlin's Parent to this collection, copies in the project's general loads and then
  ''' stores it, returning the new index.
  ''' </summary>
  Public Function Add(ByVal value As BayPurlin) As Integer
    value.Parent = Me
    ' With a shared project, its dead, service and superimposed loads overwrite whatever the
    ' purlin already held; without one, the purlin keeps its own values. The copy is taken once
    ' here, so later changes to the project's loads do not reach purlins already added.
    If (Not Project.SharedInstance Is Nothing) Then
      With Project.SharedInstance.GeneralLoads
        value.UnfactoredDeadLoad_kNm2 = .UnfactoredDeadLoad_kNm2
        value.UnfactoredServiceLoad_kNm2 = .UnfactoredServiceLoad_kNm2
        value.UnfactoredSuperimposedLoad_kNm2 = .UnfactoredSuperimposedLoad_kNm2
      End With
    End If
    Return (List.Add(value))
  End Function

  ''' <summary>
  ''' Throws ArgumentException if the purlin is not in the collection.
  ''' </summary>
  Public Sub Remove(ByVal obj As BayPurlin)
    List.Remove(obj)
  End Sub

  Public Function IndexOf(ByVal value As BayPurlin) As Integer
    Return (List.IndexOf(value))
  End Function

  'Implement IBindingList, to support databinding to this collection
  '(for grid views etc)
  Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
  End Sub
  Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
  End Function
  ''' <summary>
  ''' Bound controls may edit existing purlins in place.
  ''' </summary>
  Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
    Get
      Return True
    End Get
  End Property
  ''' <summary>
  ''' Both are False, so a bound grid offers no new-row or delete actions; purlins must be added
  ''' through Add so they receive the parent and the project loads.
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
  Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
  End Sub
  Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
  End Function
  ''' <summary>
  ''' Sorting is not supported, so direction and sort property return fixed values that binders do
  ''' not act on.
  ''' </summary>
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
      Return ComponentModel.ListSortDirection.Ascending
    End Get
  End Property
  Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
    Get
      Return Nothing
    End Get
  End Property
  Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged
  ''' <summary>
  ''' False tells bound controls not to wait for ListChanged, so they must be refreshed by hand
  ''' after Add or Remove.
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
End Class

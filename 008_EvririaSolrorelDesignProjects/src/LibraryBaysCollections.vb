Imports System.ComponentModel
''' <summary>
''' Typed list of Bay objects built on CollectionBase. It implements IBindingList and ITypedList so
''' a grid can bind to it and edit cells, but cannot add or delete rows. ListChanged is raised only
''' after a clear or an insert. IsAlongTheBuildingBays, IsAcrossTheBuildingBays and the purlin-run
''' methods depend on Parent being the owning BuildingBays and on each bay knowing its Index.
''' </summary>
Public Class Bays
    Inherits CollectionBase
    Implements IBindingList, ITypedList

    ''' <summary>
    ''' Owning object. The BuildingBays property setters assign it. IsAlongTheBuildingBays and
    ''' IsAcrossTheBuildingBays cast it to BuildingBays, so any other type there throws
    ''' InvalidCastException.
    ''' </summary>
    Private _parent As Object = Nothing
    ''' <summary>
    ''' Kept out of XML serialization, so the owner reference is not written. A deserialized
    ''' collection has no parent until a BuildingBays setter assigns one.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor. Parent stays Nothing until it is
    ''' set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal parent As Object)
        Me.New()
        Me._parent = parent
    End Sub

    ''' <summary>
    ''' Default indexer. An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from the
    ''' inner list, and a non-Bay item would fail the DirectCast.
    ''' </summary>
    Default Public ReadOnly Property Bay(ByVal index As Integer) As Bay
        Get
            Return DirectCast(List(index), Bay)
        End Get
    End Property

    ''' <summary>
    ''' Sets the bay's back reference before inserting, then numbers it from its 1-based position.
    ''' For example, the first bay gets index 0 and BayNumber 1. A Nothing value throws
    ''' NullReferenceException at the Parent assignment. BayNumber is set only here and in AddNew,
    ''' so removing a bay does not renumber the others.
    ''' </summary>
    Public Function Add(ByVal value As Bay) As Integer
        value.Parent = Me
        Dim index As Integer
        ' List.Add runs OnInsertComplete, which raises ListChanged before the next line sets
        ' BayNumber. Handlers therefore see the new bay still unnumbered.
        index = List.Add(value)
        value.BayNumber = index + 1
        Return index
    End Function
    
    ''' <summary>
    ''' CollectionBase's IList.Remove throws ArgumentException when the bay is not in the list. No
    ''' ListChanged event follows, because OnRemoveComplete is not overridden.
    ''' </summary>
    Public Sub Remove(ByVal obj As Bay)
        List.Remove(obj)
    End Sub
    
    ''' <summary>
    ''' Returns -1 when the bay is not in the list.
    ''' </summary>
    Public Function IndexOf(ByVal value As Bay) As Integer
        Return List.IndexOf(value)
    End Function

    ''' <summary>
    ''' Brings Count to newCount by trimming from the end or appending new bays. Bays that remain
    ''' keep their indices and BayNumbers. Going from 5 to 3 removes indices 4 and 3. Going from 2
    ''' to 4 appends bays numbered 3 and 4. A negative newCount removes every bay and then throws
    ''' ArgumentOutOfRangeException from RemoveAt(-1).
    ''' </summary>
    Public Sub Resize(ByVal newCount As Integer)
        ' Equal counts leave the list untouched and raise no event.
        If newCount = Me.Count Then
        ElseIf newCount < Me.Count Then
            ' Clear raises a single Reset through OnClearComplete. The RemoveAt path below raises
            ' no ListChanged at all, because removals are not overridden.
            If newCount = 0 Then
                Me.Clear()
            Else
                ' Counts down so each RemoveAt(i - 1) always takes the current last item. For
                ' Count 5 and newCount 3, i runs 5 then 4.
                For i As Integer = Me.Count To newCount + 1 Step -1
                    Me.RemoveAt(i - 1)
                Next
            End If
        Else
            ' Each new bay goes through Add, so it gets Parent and a BayNumber equal to its
            ' position.
            For i As Integer = Me.Count + 1 To newCount
                Dim AnItem As New Bay()
                Me.Add(AnItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Total of all bay sizes in a Single, using the function name as the accumulator. An empty
    ''' list gives 0. UpdateBaysAlongTheBuilding and UpdateBaysAcrossTheBuilding use it to size the
    ''' last bay.
    ''' </summary>
    Public Function SumOfBaySize_mm() As Single
        SumOfBaySize_mm = 0
        For Each aBay As Bay In Me
            SumOfBaySize_mm += aBay.BaySize_mm
        Next aBay
    End Function

    ''' <summary>
    ''' True when this collection is the owner's along list. The test is by reference, not by
    ''' content. With a Nothing parent the DirectCast yields Nothing and the member access throws
    ''' NullReferenceException.
    ''' </summary>
    Public ReadOnly Property IsAlongTheBuildingBays() As Boolean
        Get
            Dim buildingBays As BuildingBays = DirectCast(_parent, BuildingBays)
            Return Me Is buildingBays.AlongTheBuildingBays
        End Get
    End Property

    ''' <summary>
    ''' Same reference test against the owner's across list, with the same requirement that Parent
    ''' is a BuildingBays.
    ''' </summary>
    Public ReadOnly Property IsAcrossTheBuildingBays() As Boolean
        Get
            Dim buildingBays As BuildingBays = DirectCast(_parent, BuildingBays)
            Return Me Is buildingBays.AcrossTheBuildingBays
        End Get
    End Property

    ' Right Boundary point/centreline, distance from type, distance
    Public Function AddPurlinRun(ByVal startBayPurlins As BayPurlins, ByVal systemType As BayPurlin.SystemTypes, ByVal numberOfBaySpans As Integer, ByVal startBaySpanType As BayPurlin.SpanTypes, ByVal bayPosition As BayPurlin.BayPositions, ByVal distanceFromType As BayPurlin.DistanceFromTypes, ByVal distance_mm As Double, ByVal restrictSectionSelection As Boolean, ByVal restrictToSectionDepth As Integer, ByVal deflectionLimit_Downward As Integer, ByVal deflectionLimit_Upward As Integer, ByVal rafterStays As Boolean) As BayPurlin
        ' Creates the first purlin of a run in the bay that owns startBayPurlins, then adds one
        ' continuation purlin per span step across the following bays of this list. It returns the
        ' first purlin, or Nothing when the first position is invalid; in that case no
        ' continuation is created. FirstBaySpan is the 1-based span number given to each purlin
        ' created. Purlins in one run share StartPurlinID and StartBayIndex.
        Dim FirstBaySpan As Integer = 1
        Dim firstBayPurlin As New BayPurlin
        With firstBayPurlin
            ' The ID comes from the start bay's own purlin list. Each continuation below takes its
            ' ID from its own bay's list instead.
            .MemberID = startBayPurlins.NextUniquePurlinID
            .SystemType = systemType
            .NumberOfBaySpans = numberOfBaySpans
            .BaySpan = FirstBaySpan
            FirstBaySpan += 1
            .StartBaySpanType = startBaySpanType
            .StartBayIndex = DirectCast(startBayPurlins.Parent, Bay).Index
            .SpanType = startBaySpanType
            .InitialSpanType = startBaySpanType
            .BayPosition = bayPosition
            .DistanceFromType = distanceFromType
            .RestrictSectionSelection = restrictSectionSelection
            .RestrictToSectionDepth = restrictToSectionDepth
            .DeflectionLimit_Downward = deflectionLimit_Downward
            .DeflectionLimit_Upward = deflectionLimit_Upward
            .RafterStay = rafterStays
            ' The purlin is fully configured before it joins the bay's purlin list.
            .DefaultSection()
        End With
        ' The purlin is added before its distance is set, and it is taken out again if that
        ' distance proves invalid.
        startBayPurlins.Add(firstBayPurlin)
        ' PositionFromFirstPurlinRightBoundary 
        firstBayPurlin.StartPurlinID = firstBayPurlin.MemberID
        ' SpanType and StartBaySpanType were equal when the purlin was created. A difference here
        ' can only come from the Add call or the DistanceFrom_mm assignment, and StartBaySpanType
        ' is then brought into line with it.
        With firstBayPurlin
            .DistanceFrom_mm = distance_mm
            If .SpanType <> .StartBaySpanType Then
                .StartBaySpanType = .SpanType
            End If
        End With
        ' Callers must check for Nothing. The first purlin has already been removed from its bay,
        ' so nothing of the run is left behind.
        If Not firstBayPurlin.DistanceFromValid Then
            startBayPurlins.Remove(firstBayPurlin)
            Return Nothing
        End If

        ' Double-span systems step two bays per purlin and single-span systems step one. A
        ' SystemTypes value matching neither case leaves spanIncrement at 0 and aSpanType at its
        ' default.
        Dim aSpanType As BayPurlin.SpanTypes
        Dim spanIncrement As Integer
        Select Case systemType
            Case BayPurlin.SystemTypes.DoubleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths
                aSpanType = BayPurlin.SpanTypes.DoubleSpan
                spanIncrement = 2

            Case BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths, BayPurlin.SystemTypes.SingleSpanLengths
                aSpanType = BayPurlin.SpanTypes.SingleSpan
                spanIncrement = 1

        End Select

        Dim purlinBay As Bay = DirectCast(startBayPurlins.Parent, Bay)


        ' A single-span first purlin covers only its own bay, so the next purlin starts one bay
        ' on. A double-span first purlin covers two bays, so the next starts two bays on.
        Dim firstBaySpanIndex As Integer
        If startBaySpanType = BayPurlin.SpanTypes.SingleSpan Then
            firstBaySpanIndex = purlinBay.Index + 1
        Else
            firstBaySpanIndex = purlinBay.Index + 2
        End If

        ' The index of the last bay the run touches. Starting at index 2 with 5 spans gives 6.
        ' That bay must exist, or Me(baySpanIndex) throws ArgumentOutOfRangeException.
        Dim lastBaySpanIndex As Integer = purlinBay.Index + (numberOfBaySpans - 1)

        ' Worked example, double-span system starting DoubleSpan at index 2 with 5 spans: the loop
        ' visits 4 and 6, and bay 6 becomes single. The result is spans 2-3, 4-5 and 6. Starting
        ' SingleSpan with 4 spans gives first index 3 and last 5: the loop visits 3 and 5, and bay
        ' 5 becomes single.
        For baySpanIndex As Integer = firstBaySpanIndex To lastBaySpanIndex Step spanIncrement
            purlinBay = Me(baySpanIndex)
            Dim aBayPurlin As New BayPurlin

            With aBayPurlin
                .MemberID = purlinBay.BayPurlins.NextUniquePurlinID
                .SystemType = systemType
                .NumberOfBaySpans = numberOfBaySpans
                .BaySpan = FirstBaySpan
                FirstBaySpan += 1
                .StartBaySpanType = startBaySpanType
                ' Continuations take the first purlin's BayIndex and MemberID, which ties every
                ' purlin of the run back to its start.
                .StartBayIndex = firstBayPurlin.BayIndex
                .StartPurlinID = firstBayPurlin.MemberID

                ' A double-span step that lands exactly on the last bay has only one bay left to
                ' cover. That holds when an odd span count starts double, or an even span count
                ' starts single. It then gets SingleSpan. With 5 spans starting double, bays 2-3
                ' and 4-5 are paired and bay 6 remains on its own.
                If baySpanIndex = lastBaySpanIndex AndAlso spanIncrement = 2 Then ' if heavy end bay
                    If numberOfBaySpans Mod 2 <> 0 AndAlso startBaySpanType = BayPurlin.SpanTypes.DoubleSpan OrElse _
                        numberOfBaySpans Mod 2 = 0 AndAlso startBaySpanType = BayPurlin.SpanTypes.SingleSpan Then
                        .SpanType = BayPurlin.SpanTypes.SingleSpan
                        ' Jumps past the default assignment so the SingleSpan just chosen is kept.
                        GoTo SpanTypeDetermined
                    End If
                End If
                .SpanType = aSpanType
' Records the span type the run assigned, in whichever way it was reached.
SpanTypeDetermined:             .InitialSpanType = .SpanType
                .BayPosition = bayPosition
                .DistanceFromType = distanceFromType
                .RestrictSectionSelection = restrictSectionSelection
                .RestrictToSectionDepth = restrictToSectionDepth
                .DeflectionLimit_Downward = deflectionLimit_Downward
                .DeflectionLimit_Upward = deflectionLimit_Upward
                .RafterStay = rafterStays
                .DefaultSection()
            End With

            purlinBay.BayPurlins.Add(aBayPurlin)
            With aBayPurlin
                .DistanceFrom_mm = distance_mm
            End With
            ' An invalid continuation is dropped and its span number handed back, so the next
            ' purlin takes the same BaySpan and the numbers stay consecutive. The loop goes on,
            ' and the run is still returned through its first purlin.
            If Not aBayPurlin.DistanceFromValid Then
                FirstBaySpan -= 1
                purlinBay.BayPurlins.Remove(aBayPurlin)
            End If
        Next

        ' Returned even when some continuations were dropped.
        Return firstBayPurlin
    End Function

    ''' <summary>
    ''' Same run-building as AddPurlinRun, but each purlin is placed at the absolute y_mm through
    ''' PositionFromY, whose Boolean result becomes DistanceFromValid. Unlike AddPurlinRun, no
    ''' purlin here has DefaultSection called on it. The span-type check also runs before
    ''' positioning, so it reflects only what Add changed.
    ''' </summary>
    Public Function AddPurlinRunFromY(ByVal startBayPurlins As BayPurlins, ByVal systemType As BayPurlin.SystemTypes, ByVal numberOfBaySpans As Integer, ByVal startBaySpanType As BayPurlin.SpanTypes, ByVal bayPosition As BayPurlin.BayPositions, ByVal distanceFromType As BayPurlin.DistanceFromTypes, ByVal y_mm As Double, ByVal restrictSectionSelection As Boolean, ByVal restrictToSectionDepth As Integer, ByVal deflectionLimit_Downward As Integer, ByVal deflectionLimit_Upward As Integer, ByVal rafterStays As Boolean) As BayPurlin
        Dim FirstBaySpan As Integer = 1
        Dim firstBayPurlin As New BayPurlin
        With firstBayPurlin
            .MemberID = startBayPurlins.NextUniquePurlinID
            .SystemType = systemType
            .NumberOfBaySpans = numberOfBaySpans
            .BaySpan = FirstBaySpan
            FirstBaySpan += 1
            .StartBaySpanType = startBaySpanType
            .StartBayIndex = DirectCast(startBayPurlins.Parent, Bay).Index
            .SpanType = startBaySpanType
            .InitialSpanType = startBaySpanType
            .BayPosition = bayPosition
            .DistanceFromType = distanceFromType
            .RestrictSectionSelection = restrictSectionSelection
            .RestrictToSectionDepth = restrictToSectionDepth
            .DeflectionLimit_Downward = deflectionLimit_Downward
            .DeflectionLimit_Upward = deflectionLimit_Upward
            .RafterStay = rafterStays
        End With
        startBayPurlins.Add(firstBayPurlin)
        ' PositionFromFirstPurlinRightBoundary 
        firstBayPurlin.StartPurlinID = firstBayPurlin.MemberID
        With firstBayPurlin
            If .SpanType <> .StartBaySpanType Then
                .StartBaySpanType = .SpanType
            End If
            ' PositionFromY reports whether the position fits, and that value decides whether the
            ' purlin is kept.
            .DistanceFromValid = .PositionFromY(y_mm)
        End With
        ' As in AddPurlinRun, an invalid first position returns Nothing and builds nothing
        ' further.
        If Not firstBayPurlin.DistanceFromValid Then
            startBayPurlins.Remove(firstBayPurlin)
            Return Nothing
        End If

        Dim aSpanType As BayPurlin.SpanTypes
        Dim spanIncrement As Integer
        Select Case systemType
            Case BayPurlin.SystemTypes.DoubleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths
                aSpanType = BayPurlin.SpanTypes.DoubleSpan
                spanIncrement = 2

            Case BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths, BayPurlin.SystemTypes.SingleSpanLengths
                aSpanType = BayPurlin.SpanTypes.SingleSpan
                spanIncrement = 1

        End Select

        Dim purlinBay As Bay = DirectCast(startBayPurlins.Parent, Bay)


        Dim firstBaySpanIndex As Integer
        ' Same start offset as AddPurlinRun: one bay on after a single-span start, two bays on
        ' after a double-span start.
        If startBaySpanType = BayPurlin.SpanTypes.SingleSpan Then
            firstBaySpanIndex = purlinBay.Index + 1
        Else
            firstBaySpanIndex = purlinBay.Index + 2
        End If

        ' Same bound as AddPurlinRun. The run must not reach past the last bay of this list.
        Dim lastBaySpanIndex As Integer = purlinBay.Index + (numberOfBaySpans - 1)

        For baySpanIndex As Integer = firstBaySpanIndex To lastBaySpanIndex Step spanIncrement
            purlinBay = Me(baySpanIndex)
            Dim aBayPurlin As New BayPurlin

            With aBayPurlin
                .MemberID = purlinBay.BayPurlins.NextUniquePurlinID
                .SystemType = systemType
                .NumberOfBaySpans = numberOfBaySpans
                .BaySpan = FirstBaySpan
                FirstBaySpan += 1
                .StartBaySpanType = startBaySpanType
                .StartBayIndex = firstBayPurlin.BayIndex
                .StartPurlinID = firstBayPurlin.MemberID

                ' Same heavy-end-bay rule as AddPurlinRun. A final double step that covers only
                ' one bay becomes SingleSpan.
                If baySpanIndex = lastBaySpanIndex AndAlso spanIncrement = 2 Then ' if heavy end bay
                    If numberOfBaySpans Mod 2 <> 0 AndAlso startBaySpanType = BayPurlin.SpanTypes.DoubleSpan OrElse _
                        numberOfBaySpans Mod 2 = 0 AndAlso startBaySpanType = BayPurlin.SpanTypes.SingleSpan Then
                        .SpanType = BayPurlin.SpanTypes.SingleSpan
                        GoTo SpanTypeDetermined
                    End If
                End If
                .SpanType = aSpanType
SpanTypeDetermined:             .InitialSpanType = .SpanType
                .BayPosition = bayPosition
                .DistanceFromType = distanceFromType
                .RestrictSectionSelection = restrictSectionSelection
                .RestrictToSectionDepth = restrictToSectionDepth
                .DeflectionLimit_Downward = deflectionLimit_Downward
                .DeflectionLimit_Upward = deflectionLimit_Upward
                .RafterStay = rafterStays
            End With

            purlinBay.BayPurlins.Add(aBayPurlin)
            With aBayPurlin
                ' Every continuation is placed at the same absolute y_mm as the first purlin.
                .DistanceFromValid = .PositionFromY(y_mm)
            End With
            If Not aBayPurlin.DistanceFromValid Then
                ' Hands the span number back so the numbering of the run stays unbroken.
                FirstBaySpan -= 1
                purlinBay.BayPurlins.Remove(aBayPurlin)
            End If
        Next

        Return firstBayPurlin
    End Function

#Region " IBindingList members "
    ''' <summary>
    ''' Accepted and ignored, whereas RemoveIndex throws.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex
    End Sub
    ''' <summary>
    ''' Builds the bay with this list as its parent through the constructor rather than through Add,
    ''' then numbers it the same way. Binding controls do not normally call it while AllowNew is
    ''' False.
    ''' </summary>
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
        Dim index As Integer
        Dim NewBay As New Bay(Me)
        index = List.Add(NewBay)
        NewBay.BayNumber = index + 1
        Return NewBay
    End Function
    ''' <summary>
    ''' Cells can be edited in a bound grid, but rows cannot be added or deleted. Changing the bay
    ''' count goes through Resize.
    ''' </summary>
    ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property
    ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property
    ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Sorting and searching always throw, in line with SupportsSorting and SupportsSearching
    ''' returning False.
    ''' </summary>
    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort
        Throw New NotSupportedException
    End Sub
    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find
        Throw New NotSupportedException
    End Function
    ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Raised only from OnClearComplete and OnInsertComplete. Removals and edits to a bay's
    ''' properties raise nothing through this list.
    ''' </summary>
    Public Event ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Implements System.ComponentModel.IBindingList.ListChanged

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex
        Throw New NotSupportedException
    End Sub
    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort
        Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' Nothing converts to the enum's zero value, Ascending. This matters little, since IsSorted is
    ''' always False.
    ''' </summary>
    ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get
            Return Nothing
        End Get
    End Property
    ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Tells binding sources to listen to ListChanged instead of polling the list.
    ''' </summary>
    ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property
    ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property
    ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
#End Region

#Region " ITypedList members "

    ''' <summary>
    ''' Gives bound controls the Bay properties minus Parent, so no column is shown for the back
    ''' reference. listAccessors is ignored, so every caller gets the same set.
    ''' </summary>
    Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties

        Dim propertiesCollection As System.ComponentModel.PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(Bay))
        Dim newPropertiesCollection As New PropertyDescriptorCollection(Nothing)

        For Each aPropertyDescriptor As System.ComponentModel.PropertyDescriptor In propertiesCollection
            ' Exact, case-sensitive name match. Only a property named exactly Parent is left out.
            If aPropertyDescriptor.Name <> "Parent" Then
                newPropertiesCollection.Add(aPropertyDescriptor)
            End If
        Next aPropertyDescriptor
        Return newPropertiesCollection
    End Function

    Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        Return "Bays"
    End Function

#End Region

#Region " Override CollectionBase OnClear "
    'Purpose: Add functionality to the CollectionBase.OnClear
    'Notes: We don't validate here.
    '       We make only one change notification and that is after the items have been cleared.
    Protected Overrides Sub OnClearComplete()
        ' Sends one Reset after the base clear, whether Clear was called directly or from Resize.
        MyBase.OnClearComplete()
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.Reset, 0))
    End Sub
#End Region

#Region " Override CollectionBase OnInsertComplete "
    'Purpose: Add functionality to the CollectionBase.OnInsertComplete
    'Notes:   We don't validate here. Generally, we always have to do one of the following:
    '         1. Validate the object being passed (type checking, or range checking).
    '         2. make sure this object is not a duplicate.
    '         We also want to make only one change notification and that is after the item inserted.
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        ' Reports the insert position. Add, AddNew and Resize all insert through List.Add, so
        ' every new bay raises ItemAdded.
        MyBase.OnInsertComplete(index, value)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub
#End Region

End Class

''' <summary>
''' Owns two Bays lists, one along the building in X and one across it in Y, plus the count wanted
''' for each. Setting a count changes nothing until the matching Update method runs. Those methods
''' resize the list and lay the bays out from a parent that must be a BuildingDimensionsFrame. The
''' support methods then walk the sized bays and pass column and rafter lines to each one.
''' </summary>
Public Class BuildingBays

    ''' <summary>
    ''' Set only by the constructor or the Parent property. The Update methods cast it to
    ''' BuildingDimensionsFrame once a count is nonzero.
    ''' </summary>
    Private _parent As Object = Nothing
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    ''' <summary>
    ''' The wanted number of along bays. Changing it does not resize AlongTheBuildingBays;
    ''' UpdateBaysAlongTheBuilding must be called for that.
    ''' </summary>
    Private _numberOfBaysAlongTheBuilding As Integer = 0
    Public Property NumberOfBaysAlongTheBuilding() As Integer
        Get
            Return _numberOfBaysAlongTheBuilding
        End Get
        Set(ByVal value As Integer)
            _numberOfBaysAlongTheBuilding = value
        End Set
    End Property
    Private WithEvents _alongTheBuildingBays As Bays
    ''' <summary>
    ''' The setter points the list back at this object, which IsAlongTheBuildingBays relies on.
    ''' Assigning Nothing throws NullReferenceException.
    ''' </summary>
    Public Property AlongTheBuildingBays() As Bays
        Get
            Return _alongTheBuildingBays
        End Get
        Set(ByVal value As Bays)
            value.Parent = Me
            _alongTheBuildingBays = value
        End Set
    End Property

    Private _numberOfBaysAcrossTheBuilding As Integer = 0
    Public Property NumberOfBaysAcrossTheBuilding() As Integer
        Get
            Return _numberOfBaysAcrossTheBuilding
        End Get
        Set(ByVal value As Integer)
            _numberOfBaysAcrossTheBuilding = value
        End Set
    End Property
    Private WithEvents _acrossTheBuildingBays As Bays
    ''' <summary>
    ''' Same back-reference rule as AlongTheBuildingBays, which IsAcrossTheBuildingBays relies on.
    ''' </summary>
    Public Property AcrossTheBuildingBays() As Bays
        Get
            Return _acrossTheBuildingBays
        End Get
        Set(ByVal value As Bays)
            value.Parent = Me
            _acrossTheBuildingBays = value
        End Set
    End Property

    ''' <summary>
    ''' Both lists are created through the property setters, so each gets this object as its Parent.
    ''' </summary>
    Public Sub New()
        AlongTheBuildingBays = New Bays()
        AcrossTheBuildingBays = New Bays()
    End Sub

    ''' <summary>
    ''' Both counts are still 0 at this point, so the two Update calls only clear the lists and
    ''' return early. They never cast the parent.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me._parent = parent
        UpdateBaysAlongTheBuilding()
        UpdateBaysAcrossTheBuilding()
    End Sub

    ''' <summary>
    ''' Resizes the along list and places the bays end to end in X from 0 at the frame's origin Y.
    ''' Every bay but the last gets length / count. The last bay takes the remainder, so the sizes
    ''' add up exactly to the building length despite Single rounding.
    ''' </summary>
    Public Sub UpdateBaysAlongTheBuilding()
        With _alongTheBuildingBays
            .Resize(_numberOfBaysAlongTheBuilding)
            If _numberOfBaysAlongTheBuilding = 0 Then
                Exit Sub
            End If
            ' Reached only with a nonzero count. A parent that is not a BuildingDimensionsFrame
            ' throws InvalidCastException here.
            Dim buildingDimensionsFrame As BuildingDimensionsFrame = DirectCast(_parent, BuildingDimensionsFrame)
            Dim lengthOfBuilding_mm As Single = buildingDimensionsFrame.Length_mm
            ' For example, 20000 mm over 3 bays gives 6666.667 mm per typical bay.
            Dim typicalBaySize_mm As Single = lengthOfBuilding_mm / _numberOfBaysAlongTheBuilding
            Dim originY_mm As Single = buildingDimensionsFrame.Origin_mm.Y
            Dim originX_mm As Single = 0
            ' Covers every bay except the last. With a count of 1 the loop is empty, and the
            ' single bay gets the whole length at X 0.
            For bayNumber As Integer = 1 To _numberOfBaysAlongTheBuilding - 1
                With .Bay(bayNumber - 1)
                    .BayOrigin_mm = New Evriria.Drawing.Point3DF(originX_mm, originY_mm, 0)
                    .BaySize_mm = typicalBaySize_mm
                    originX_mm += .BaySize_mm
                End With
            Next
            ' Continuing the example, the last bay starts at X 13333.33 and gets 20000 minus the
            ' sum of the other two.
            With .Bay(_numberOfBaysAlongTheBuilding - 1)
                .BayOrigin_mm = New Evriria.Drawing.Point3DF(originX_mm, originY_mm, 0)
                ' Zeroed first because SumOfBaySize_mm includes this bay. The sum below then
                ' counts only the other bays, whatever size this bay held before.
                .BaySize_mm = 0
                .BaySize_mm = lengthOfBuilding_mm - _alongTheBuildingBays.SumOfBaySize_mm
            End With
        End With
    End Sub

    ''' <summary>
    ''' Same layout as UpdateBaysAlongTheBuilding, but in Y using the building width. Both
    ''' coordinates start from the frame's origin, and the last bay takes the remainder.
    ''' </summary>
    Public Sub UpdateBaysAcrossTheBuilding()
        With _acrossTheBuildingBays
            .Resize(_numberOfBaysAcrossTheBuilding)
            If _numberOfBaysAcrossTheBuilding = 0 Then
                Exit Sub
            End If
            Dim buildingDimensionsFrame As BuildingDimensionsFrame = DirectCast(_parent, BuildingDimensionsFrame)
            Dim widthOfBuilding_mm As Single = buildingDimensionsFrame.Width_mm
            Dim typicalBaySize_mm As Single = widthOfBuilding_mm / _numberOfBaysAcrossTheBuilding
            Dim originX_mm As Single = buildingDimensionsFrame.Origin_mm.X
            Dim originY_mm As Single = buildingDimensionsFrame.Origin_mm.Y
            For bayNumber As Integer = 1 To _numberOfBaysAcrossTheBuilding - 1
                With .Bay(bayNumber - 1)
                    .BayOrigin_mm = New Evriria.Drawing.Point3DF(originX_mm, originY_mm, 0)
                    .BaySize_mm = typicalBaySize_mm
                    ' Each bay starts where the previous one ends in Y, while X stays fixed at the
                    ' origin.
                    originY_mm += .BaySize_mm
                End With
            Next
            With .Bay(_numberOfBaysAcrossTheBuilding - 1)
                .BayOrigin_mm = New Evriria.Drawing.Point3DF(originX_mm, originY_mm, 0)
                ' Zeroed for the same reason as the along case: the sum below must exclude this
                ' bay's old size.
                .BaySize_mm = 0
                .BaySize_mm = widthOfBuilding_mm - _acrossTheBuildingBays.SumOfBaySize_mm
            End With
        End With
    End Sub

    ''' <summary>
    ''' For each along bay, builds two vertical column lines and two rafter lines in the plane at
    ''' that bay's starting X, then hands them to the bay with the references and flags. The early
    ''' exit tests the stored count, while the loop uses the list's actual Count. These differ if
    ''' the count changed without UpdateBaysAlongTheBuilding being called.
    ''' </summary>
    Public Sub UpdateBaySupports(ByVal lastFrame As Boolean, ByVal Origin_mm As Evriria.Drawing.Point3DF, ByVal leftHandColumnReference As String, ByVal rightHandColumnReference As String, ByVal columnBottom_mm As Double, ByVal leftHandColumnTop_mm As Double, ByVal rightHandColumnTop_mm As Double, ByVal leftHandColumnY_mm As Double, ByVal rightHandColumnY_mm As Double, ByVal rafterReference As String, ByVal leftHandRafterTop_mm As Double, ByVal rightHandRafterTop_mm As Double, ByVal leftHandRafterBottom_mm As Double, ByVal rightHandRafterBottom_mm As Double, ByVal alongLeftHandRafterStartY_mm As Double, ByVal alongLeftHandRafterEndY_mm As Double, ByVal alongRightHandRafterStartY_mm As Double, ByVal alongRightHandRafterEndY_mm As Double)
        If _numberOfBaysAlongTheBuilding = 0 Then
            Exit Sub
        End If

        Dim columnLeftHandLine3DRL As Evriria.Drawing.Line3DR
        Dim rafterLeftHandLine3DRL As Evriria.Drawing.Line3DR
        Dim rafterRightHandLine3DRL As Evriria.Drawing.Line3DR
        Dim columnRightHandLine3DRL As Evriria.Drawing.Line3DR

        Dim isLastBayAlongTheBuilding As Boolean = False
        ' X is summed from 0 using BaySize_mm, which matches the positions
        ' UpdateBaysAlongTheBuilding gives the bays.
        Dim bayOriginX_mm As Single = 0
        Dim Bay As Bay
        For BayNumber As Integer = 0 To _alongTheBuildingBays.Count - 1
            Bay = _alongTheBuildingBays.Bay(BayNumber)
            With Bay
                ' Columns run from the shared bottom level to each side's own top level, at that
                ' side's Y.
                columnLeftHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, leftHandColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, leftHandColumnY_mm, leftHandColumnTop_mm))
                columnRightHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, rightHandColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, rightHandColumnY_mm, rightHandColumnTop_mm))
                ' Each rafter slopes from its start Y at the bottom level to its end Y at the top
                ' level, so left and right may differ.
                rafterLeftHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, alongLeftHandRafterStartY_mm, leftHandRafterBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, alongLeftHandRafterEndY_mm, leftHandRafterTop_mm))
                rafterRightHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, alongRightHandRafterStartY_mm, rightHandRafterBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, alongRightHandRafterEndY_mm, rightHandRafterTop_mm))
                ' Becomes True only on the final bay, so each bay learns whether it closes the
                ' building.
                If BayNumber = _alongTheBuildingBays.Count - 1 Then
                    isLastBayAlongTheBuilding = True
                End If
                .UpdateBaySupports(lastFrame, isLastBayAlongTheBuilding, leftHandColumnReference, rightHandColumnReference, columnLeftHandLine3DRL, columnRightHandLine3DRL, rafterReference, rafterLeftHandLine3DRL, rafterRightHandLine3DRL)
                ' Moves to the next bay's starting X.
                bayOriginX_mm += .BaySize_mm
            End With
        Next BayNumber
    End Sub

    ''' <summary>
    ''' Same walk as the overload above, but with one rafter line per bay running from
    ''' rafterStartY_mm at rafterBottom_mm to rafterEndY_mm at rafterTop_mm, for roofs that need no
    ''' separate left and right rafters.
    ''' </summary>
    Public Sub UpdateBaySupports(ByVal lastFrame As Boolean, ByVal Origin_mm As Evriria.Drawing.Point3DF, ByVal leftHandColumnReference As String, ByVal rightHandColumnReference As String, ByVal columnBottom_mm As Double, ByVal leftHandColumnTop_mm As Double, ByVal rightHandColumnTop_mm As Double, ByVal leftHandColumnY_mm As Double, ByVal rightHandColumnY_mm As Double, ByVal rafterReference As String, ByVal rafterTop_mm As Double, ByVal rafterBottom_mm As Double, ByVal rafterStartY_mm As Double, ByVal rafterEndY_mm As Double)
        If _numberOfBaysAlongTheBuilding = 0 Then
            Exit Sub
        End If

        Dim columnLeftHandLine3DRL As Evriria.Drawing.Line3DR
        Dim columnRightHandLine3DRL As Evriria.Drawing.Line3DR
        Dim rafterLine3DRL As Evriria.Drawing.Line3DR

        Dim isLastBayAlongTheBuilding As Boolean = False
        Dim bayOriginX_mm As Single = 0
        Dim Bay As Bay
        For BayNumber As Integer = 0 To _alongTheBuildingBays.Count - 1
            Bay = _alongTheBuildingBays.Bay(BayNumber)
            With Bay
                columnLeftHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, leftHandColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, leftHandColumnY_mm, leftHandColumnTop_mm))
                columnRightHandLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, rightHandColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, rightHandColumnY_mm, rightHandColumnTop_mm))
                rafterLine3DRL = New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, rafterStartY_mm, rafterBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, rafterEndY_mm, rafterTop_mm))
                ' True only for the last bay, as in the other overload.
                If BayNumber = _alongTheBuildingBays.Count - 1 Then
                    isLastBayAlongTheBuilding = True
                End If
                .UpdateBaySupports(lastFrame, isLastBayAlongTheBuilding, leftHandColumnReference, rightHandColumnReference, columnLeftHandLine3DRL, columnRightHandLine3DRL, rafterReference, rafterLine3DRL)
                bayOriginX_mm += .BaySize_mm
            End With
        Next BayNumber
    End Sub

    ''' <summary>
    ''' Rebuilds supports for a hipped roof section. It first clears every bay's supports in both
    ''' lists, then gives each along bay south and north face columns at its starting X. Each across
    ''' bay gets west and east face columns at its starting Y, offset by Origin_mm.Y. The rafter is
    ''' passed to each bay only as top and bottom slope levels, not as a line.
    ''' </summary>
    Public Sub UpdateHippedRoofBaySupports(ByVal lastFrame As Boolean, _
                                           ByVal Origin_mm As Evriria.Drawing.Point3DF, _
                                           ByVal southFaceColumnReference As String, _
                                           ByVal northFaceColumnReference As String, _
                                           ByVal westFaceColumnReference As String, _
                                           ByVal eastFaceColumnReference As String, _
                                           ByVal columnBottom_mm As Double, _
                                           ByVal southFaceColumnTop_mm As Double, _
                                           ByVal southFaceColumnY_mm As Double, _
                                           ByVal northFaceColumnTop_mm As Double, _
                                           ByVal northFaceColumnY_mm As Double, _
                                           ByVal westFaceColumnTop_mm As Double, _
                                           ByVal westFaceColumnX_mm As Double, _
                                           ByVal eastFaceColumnTop_mm As Double, _
                                           ByVal eastFaceColumnX_mm As Double, _
                                           ByVal rafterReference As String, _
                                           ByVal rafterSlopeTop_mm As Double, _
                                           ByVal rafterSlopeBottom_mm As Double)

        Dim aBay As Bay

        ' clear bay supports because only 2 bay readjustments can occur when a change is made to this roof section, ie from the previous roof section or next roof section
        For Each aBay In _alongTheBuildingBays
            ' Supports in both lists are cleared before either count is checked. A direction with
            ' a zero count still loses whatever supports its bays held.
            aBay.BaySupports.Clear()
        Next
        For Each aBay In _acrossTheBuildingBays
            aBay.BaySupports.Clear()
        Next

        ' along the building
        If _numberOfBaysAlongTheBuilding <> 0 Then

            Dim isLastBayAlongTheBuilding As Boolean = False

            ' X starts at 0 with no Origin_mm offset, matching the along layout.
            Dim bayOriginX_mm As Single = 0
            For BayNumber As Integer = 0 To _alongTheBuildingBays.Count - 1
                aBay = _alongTheBuildingBays.Bay(BayNumber)
                With aBay
                    ' Both face columns stand at the bay's starting X, with bottom and top levels
                    ' taken from the arguments.
                    Dim columnSouthFaceLine3DRL As New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, southFaceColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, southFaceColumnY_mm, southFaceColumnTop_mm))
                    Dim columnNorthFaceLine3DRL As New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(bayOriginX_mm, northFaceColumnY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(bayOriginX_mm, northFaceColumnY_mm, northFaceColumnTop_mm))
                    If BayNumber = _alongTheBuildingBays.Count - 1 Then
                        isLastBayAlongTheBuilding = True
                    End If

                    ' Along bays get the rafter slope levels rather than rafter lines, and only
                    ' the last one gets a True last-bay flag.
                    .UpdateHippedRoofBaySupportsAlong(lastFrame, isLastBayAlongTheBuilding, southFaceColumnReference, northFaceColumnReference, columnSouthFaceLine3DRL, columnNorthFaceLine3DRL, rafterReference, rafterSlopeTop_mm, rafterSlopeBottom_mm)
                    bayOriginX_mm += .BaySize_mm
                End With
            Next BayNumber

        End If

        If _numberOfBaysAcrossTheBuilding <> 0 Then

            ' True for the bay at index 0 of the across list only, and cleared after its call.
            Dim firstBayAlongTheBuilding As Boolean = True
            ' In this loop the flag marks the last bay of the across list.
            Dim isLastBayAlongTheBuilding As Boolean = False

            ' Y is summed from 0 and offset by Origin_mm.Y in each point, unlike the X of the
            ' along loop above.
            Dim bayOriginY_mm As Single = 0
            For BayNumber As Integer = 0 To _acrossTheBuildingBays.Count - 1
                aBay = _acrossTheBuildingBays.Bay(BayNumber)
                With aBay
                    ' West and east columns keep fixed X values and step through Y bay by bay.
                    Dim columnWestFaceLine3DRL As New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(westFaceColumnX_mm, Origin_mm.Y + bayOriginY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(westFaceColumnX_mm, Origin_mm.Y + bayOriginY_mm, westFaceColumnTop_mm))
                    Dim columnEastFaceLine3DRL As New Evriria.Drawing.Line3DR(New Evriria.Drawing.Point3DR(eastFaceColumnX_mm, Origin_mm.Y + bayOriginY_mm, columnBottom_mm), New Evriria.Drawing.Point3DR(eastFaceColumnX_mm, Origin_mm.Y + bayOriginY_mm, eastFaceColumnTop_mm))
                    If BayNumber = _acrossTheBuildingBays.Count - 1 Then
                        isLastBayAlongTheBuilding = True
                    End If

                    .UpdateHippedRoofBaySupportsAcross(lastFrame, firstBayAlongTheBuilding, isLastBayAlongTheBuilding, westFaceColumnReference, eastFaceColumnReference, columnWestFaceLine3DRL, columnEastFaceLine3DRL, rafterReference, rafterSlopeTop_mm, rafterSlopeBottom_mm)
                    firstBayAlongTheBuilding = False
                    ' Moves to the next across bay's starting Y.
                    bayOriginY_mm += .BaySize_mm
                End With
            Next BayNumber
        End If
    End Sub

End Class

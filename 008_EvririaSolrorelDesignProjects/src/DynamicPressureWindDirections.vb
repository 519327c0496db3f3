Imports System.ComponentModel
''' <summary>
''' Holds the twelve wind-direction sectors as a collection that can be bound to grids.
''' Calculate fills it from the engine. DataView and DataTable present it as a pivoted table
''' with one column per sector, and SaveData copies the edited pressure and Ca rows back into
''' the items.
''' </summary>
Public Class DynamicPressureWindDirections : Inherits CollectionBase : Implements ITypedList, IBindingList
    Private _breApps As BreApps
    ''' <summary>
    ''' Kept as a field so that SaveData reads the same table that DataView last bound. SaveData
    ''' must therefore run after DataView, because a new view has no table until DataView
    ''' assigns one.
    ''' </summary>
    Private _dataView As New DataView
    Private _saveDataRun As Boolean = False
    ''' <summary>
    ''' The owner object. OverrideCalculatedResults casts it to DynamicPressures, so it must be
    ''' of that type before that property is read.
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
    ''' Reads and writes the flag on the parent. DirectCast throws InvalidCastException if the
    ''' parent is another type, and a Nothing parent gives a NullReferenceException. The flag
    ''' decides whether DataView allows edits and whether CreateRows builds only the two
    ''' overridable rows.
    ''' </summary>
    Public Property OverrideCalculatedResults As Boolean
        Get
            Return DirectCast(_parent, DynamicPressures).OverrideCalculatedResults
        End Get
        Set(value As Boolean)
            DirectCast(_parent, DynamicPressures).OverrideCalculatedResults = value
        End Set
    End Property
    Public Sub New()
        MyBase.new()
        _breApps = BreApps.SharedInstance
    End Sub
    Public Sub New(ByVal parent As Object)
        ' Chains to the parameterless constructor so the engine reference is set before the
        ' parent is stored.
        Me.New()
        Me._parent = parent
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As DynamicPressureWindDirection
        Get
            Return DirectCast(Me.List.Item(index), DynamicPressureWindDirection)
        End Get
    End Property
    ''' <summary>
    ''' Sets the item's Parent to this collection before appending it. Calculate uses Add when
    ''' it creates the twelve sectors, so each item's position equals its sector number.
    ''' </summary>
    Public Function Add(ByVal value As DynamicPressureWindDirection) As Integer
        value.Parent = Me
        Return MyBase.List.Add(value)
    End Function
    ''' <summary>
    ''' Pushes the site inputs and each sector's stored terrain data into the late-bound engine,
    ''' runs it three times and copies the results into the items. The first run uses the
    ''' diagonal size and Units 0 and gives the factors and Ca. The second run uses A = 5 and
    ''' gives Sb and the wind speeds. The third run uses Units 1 and gives the gust pressure.
    ''' Items 0 to 11 are taken as sectors 0 to 11, so the collection must hold either none or
    ''' at least twelve.
    ''' </summary>
    Public Sub Calculate(ByVal annualRisk As Single, _
                         ByVal duration As Site.Durations, _
                         ByVal startMonth As Site.StartMonths, _
                         ByVal altitudeFactorBasedUpon As Site.AltitudeFactorBasedUponTypes, _
                         ByVal siteAltitude_m As Single, _
                         ByVal basicWindSpeed_Vb_ms As Single, _
                         ByVal heightAboveGround_m As Single, _
                         ByVal diagonalDimension_m As Single)
        ' Declared as Object so that member calls are resolved at run time. The member names
        ' differ between engine versions, which is why the branches below pick different
        ' names.
        Dim obj As Object = Me._breApps.BreVeControl
        ' Runs only when the engine is the new kind or when the derestrict call returns true.
        ' Otherwise the method leaves the collection and its values unchanged.
        If Me._breApps.IsNewBreVe OrElse CBool(obj.derestrict(13240897)) Then
            obj.Risk = annualRisk
            obj.Season = duration
            obj.StartMonth = startMonth
            ' Altitude maps to TopogMode 2 and Topography maps to 0. Any other value leaves
            ' the engine's TopogMode as it was before this call.
            Select Case altitudeFactorBasedUpon
                Case Site.AltitudeFactorBasedUponTypes.Altitude
                    obj.TopogMode = 2
                Case Site.AltitudeFactorBasedUponTypes.Topography
                    obj.TopogMode = 0
            End Select
            obj.SiteAltitude = siteAltitude_m
            ' The same basic wind speed goes to a differently named property, chosen by
            ' checking the version flags in the order 32, then 31, then anything else.
            If Me._breApps.IsBreVe32 Then
                obj.BSVb = basicWindSpeed_Vb_ms
            ElseIf Me._breApps.IsBreVe31 Then
                obj.BSBaseV = basicWindSpeed_Vb_ms
            Else
                obj.BaseV = basicWindSpeed_Vb_ms
            End If
            ' bool is True when the collection is empty. In that case the terrain push is
            ' skipped and twelve new items are created after the first run. Otherwise items 0
            ' to 11 supply their terrain values to the engine.
            Dim c As Integer, drn As DynamicPressureWindDirection, bool As Boolean = (Me.Count = 0)
            If Not bool Then
                For c = 0 To 11
                    drn = Me.Item(c)
                    If Me._breApps.IsNewBreVe Then
                        ' Each setter is called only when the stored value differs from the
                        ' engine's current value. The new engine is read through get* methods
                        ' and older ones through indexed properties, but both are written
                        ' through the set* methods.
                        If drn.CrestHeight_Z <> obj.getCrestHt(c) Then obj.setCrestHt(c, drn.CrestHeight_Z)
                        If drn.SiteLocation_X <> obj.getCrestX(c) Then obj.setCrestX(c, drn.SiteLocation_X)
                        If drn.UpwindLength_LU <> obj.getUpwLen(c) Then obj.setUpwLen(c, drn.UpwindLength_LU)
                        If drn.DownwindLength_LD <> obj.getDnwLen(c) Then obj.setDnwLen(c, drn.DownwindLength_LD)
                        If drn.BaseAltitude <> obj.getBaseAlt(c) Then obj.setBaseAlt(c, drn.BaseAltitude)
                        If drn.ObstructionHeight_Ho <> obj.getObsHt(c) Then obj.setObsHt(c, drn.ObstructionHeight_Ho)
                        If drn.ObstructionSpacing_Xo <> obj.getObsSep(c) Then obj.setObsSep(c, drn.ObstructionSpacing_Xo)
                        If drn.FetchesToSea <> obj.getToSea(c) Then obj.setToSea(c, drn.FetchesToSea)
                        If drn.FetchesInTown <> obj.getInTown(c) Then obj.setInTown(c, drn.FetchesInTown)
                    Else
                        If drn.CrestHeight_Z <> obj.CrestHt(c) Then obj.setCrestHt(c, drn.CrestHeight_Z)
                        If drn.SiteLocation_X <> obj.CrestX(c) Then obj.setCrestX(c, drn.SiteLocation_X)
                        If drn.UpwindLength_LU <> obj.UpwLen(c) Then obj.setUpwLen(c, drn.UpwindLength_LU)
                        If drn.DownwindLength_LD <> obj.DnwLen(c) Then obj.setDnwLen(c, drn.DownwindLength_LD)
                        If drn.BaseAltitude <> obj.BaseAlt(c) Then obj.setBaseAlt(c, drn.BaseAltitude)
                        If drn.ObstructionHeight_Ho <> obj.ObsHt(c) Then obj.setObsHt(c, drn.ObstructionHeight_Ho)
                        If drn.ObstructionSpacing_Xo <> obj.ObsSep(c) Then obj.setObsSep(c, drn.ObstructionSpacing_Xo)
                        If drn.FetchesToSea <> obj.ToSea(c) Then obj.setToSea(c, drn.FetchesToSea)
                        If drn.FetchesInTown <> obj.InTown(c) Then obj.setInTown(c, drn.FetchesInTown)
                    End If
                Next c
            End If
            obj.H = heightAboveGround_m
            ' A diagonal of zero or less, such as 0 when no building size is given, is
            ' replaced by 1 so the engine always receives a positive size.
            If diagonalDimension_m <= 0 Then
                obj.A = 1
            Else
                obj.A = diagonalDimension_m
            End If
            ' Units stays 0 for the first two runs and switches to 1 only for the third,
            ' before BSGust is read.
            obj.Units = 0
            obj.Calculate()
            For c = 0 To 11
                ' Starting from an empty collection, sector c is appended at index c. After
                ' this loop Item(c) therefore holds sector c, which the next two loops rely
                ' on.
                If bool Then
                    drn = New DynamicPressureWindDirection
                    Me.Add(drn)
                Else
                    drn = Me.Item(c)
                End If
                'Site Wind Speeds
                drn.WindSector = c
                drn.TopographicIncrement_Sh = obj.Sh(c)
                drn.FetchFactor_Sc = obj.Sc(c)
                drn.FetchAdjustmentFactor_Tc = obj.Tc(c)
                drn.TurbulenceFactor_St = obj.St(c)
                drn.TurbulenceAdjustmentFactor_Tt = obj.Tt(c)
                drn.DirectionFactor_Sd = obj.Sd(c)
                If Me._breApps.IsNewBreVe Then
                    drn.DistanceToSea_km = obj.getToSea(c)
                    drn.DistanceToTown_km = obj.getInTown(c)
                    drn.ObstructionHeight_Ho_m = obj.getObsHt(c)
                    drn.ObstructionSpacing_Xo_m = obj.getObsSep(c)
                Else
                    drn.DistanceToSea_km = obj.ToSea(c)
                    drn.DistanceToTown_km = obj.InTown(c)
                    drn.ObstructionHeight_Ho_m = obj.ObsHt(c)
                    drn.ObstructionSpacing_Xo_m = obj.ObsSep(c)
                End If
                drn.AltitudeFactor_Sa = obj.Sa(c)
                drn.DisplacementHeight_Hd = obj.Zd(c)
                drn.EffectiveHeight_He = obj.He(c)
                ' A fixed value, not read from the engine.
                drn.GustPeakFactor_gt = 3.44
                ' Ca comes from the first run, in which A is the diagonal (or 1), so it
                ' reflects the building size.
                If Me._breApps.IsNewBreVe Then
                    drn.SizeEffectFactor_Ca_calculated = obj.BSHybCa(c)
                Else
                    drn.SizeEffectFactor_Ca_calculated = obj.HybridCa(c)
                End If
            Next
            ' Reruns with A fixed at 5. Sb is read from this run rather than from the
            ' diagonal-sized run, while Ca keeps its first-run value.
            obj.A = 5
            obj.Calculate()
            For c = 0 To 11
                Me.Item(c).TerrainAndBuildingFactor_Sb = obj.Sb(c)
                ' Vs = Vb × Sa(c) × Sd(c) × Ss × Sp, where Ss and Sp are the same for every
                ' sector. For example, Vb 21, Sa 1.1, Sd 0.9 and Ss = Sp = 1 give 20.79 m/s.
                ' With Sb 1.8, Ve is then 37.422 m/s.
                Me.Item(c).SiteWindSpeed_Vs = basicWindSpeed_Vb_ms * obj.Sa(c) * obj.Sd(c) * obj.Ss * obj.Sp
                Me.Item(c).EffectiveWindSpeed_Ve = Me.Item(c).SiteWindSpeed_Vs * Me.Item(c).TerrainAndBuildingFactor_Sb
            Next
            ' The third run switches units before BSGust is read. Dividing by 1000 brings the
            ' value to the scale shown by the kN/m² row label, so 1200 is stored as 1.2.
            obj.Units = 1
            obj.Calculate()
            For c = 0 To 11
                With Me.Item(c)
                    ' Fills the calculated pressure. The table row and SaveData use
                    ' DynamicPressure_q instead.
                    .DynamicPressure_q_calculated = obj.BSGust(c) / 1000
                End With
            Next
        End If
        ' Releases only this local reference. _breApps still holds the engine.
        obj = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the table on every call and attaches it to the same view object, so any unsaved
    ''' grid edits in the previous table are discarded. Rows can never be added or deleted, and
    ''' editing is allowed only while overriding.
    ''' </summary>
    Public Function DataView() As DataView
        _dataView.AllowNew = False
        If OverrideCalculatedResults Then
            _dataView.AllowEdit = True
        Else
            _dataView.AllowEdit = False
        End If
        _dataView.AllowDelete = False
        _dataView.Table = DataTable()
        Return _dataView
    End Function
    ''' <summary>
    ''' Builds a pivoted table. The first column holds the row label, followed by one text
    ''' column per sector named by its wind angle, such as "30". The angles must be distinct,
    ''' because duplicate column names are rejected. An empty collection returns a table with no
    ''' columns or rows.
    ''' </summary>
    Public Function DataTable() As DataTable
        Dim ret As New DataTable
        ret.TableName = "Pressures"
        If Me.Count <> 0 Then
            ' Created with the caption "Wind Direction" and then renamed, so code that reads
            ' the label column by name must use "PropertyName".
            Dim col As DataColumn = ret.Columns.Add("Wind Direction", GetType(String))
            col.ColumnName = "PropertyName"
            For c As Integer = 0 To 11
                col = ret.Columns.Add(Me.Item(c).WindAngle_degrees.ToString, GetType(String))
                col.ColumnName = Me.Item(c).WindAngle_degrees.ToString
            Next c
            CreateRows(ret)
        End If
        Return ret
    End Function
    Private Sub CreateRows(ByVal dt As DataTable)
        ' While overriding, only the q and Ca rows are built, which are the two rows SaveData
        ' reads back. Their labels must stay identical to the strings SaveData compares.
        If Not OverrideCalculatedResults Then
            CreateRow("Topographic Increment - Sh", dt, "TopographicIncrement_Sh")
            CreateRow("Fetch Factor - Sc", dt, "FetchFactor_Sc")
            CreateRow("Fetch Adjustment Factor - Tc", dt, "FetchAdjustmentFactor_Tc")
            CreateRow("Turbulence Factor - St", dt, "TurbulenceFactor_St")
            CreateRow("Turbulence Adjustment Factor - Tt", dt, "TurbulenceAdjustmentFactor_Tt")

            CreateRow("Effective Wind Speed - Ve (m/s)", dt, "EffectiveWindSpeed_Ve")

            CreateRow("Direction Factor - Sd", dt, "DirectionFactor_Sd")

            CreateRow("Distance To Sea (km)", dt, "DistanceToSea_km")
            CreateRow("Distance To Town (km)", dt, "DistanceToTown_km")
            CreateRow("Altitude Factor - Sa", dt, "AltitudeFactor_Sa")
            CreateRow("Obstruction Height - Ho (metres)", dt, "ObstructionHeight_Ho_m")
            CreateRow("Obstruction Spacing - Xo (metres)", dt, "ObstructionSpacing_Xo_m")
            CreateRow("Displacement Height - Hd (metres)", dt, "DisplacementHeight_Hd")
            CreateRow("Effective Height - He (metres)", dt, "EffectiveHeight_He")
            CreateRow("Gust Peak Factor - gt", dt, "GustPeakFactor_gt")

            CreateRow("Site Wind Speed - Vs (m/s)", dt, "SiteWindSpeed_Vs")
            CreateRow("Terrain and Building Factor - Sb", dt, "TerrainAndBuildingFactor_Sb")
        End If
        CreateRow("Dynamic Pressure - q (kN/m²)", dt, "DynamicPressure_q")
        CreateRow("Size Effect Factor - Ca", dt, "SizeEffectFactor_Ca")
    End Sub
    ''' <summary>
    ''' The row is added first and then filled. For columns 1 to 12, the named property is found
    ''' on item i-1 through TypeDescriptor and written rounded to three places, so 1.23456
    ''' becomes "1.235" and 0.5 becomes "0.500". If the name matches no property, the cell stays
    ''' DBNull. A property value that CSng cannot convert throws.
    ''' </summary>
    Private Sub CreateRow(ByVal Name As String, ByVal dt As DataTable, ByVal PropertyName As String)
        Dim row As DataRow = dt.NewRow
        row(0) = Name
        dt.Rows.Add(row)

        Dim descriptors As PropertyDescriptorCollection = Nothing
        For i As Integer = 1 To 12
            descriptors = TypeDescriptor.GetProperties(Item(i - 1))
            For Each descriptor As PropertyDescriptor In descriptors
                If descriptor.Name = PropertyName Then
                    row(i) = String.Format("{0:#########0.000}", Math.Round(CSng(descriptor.GetValue(Item(i - 1))), 3))
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Works in two passes. The first pass checks every q cell against 0 to 10 and every Ca
    ''' cell against 0 to 5, counting failures and appending messages. The second pass writes
    ''' values to the items only if ErrorCount is still zero. ErrorCount is not reset here, so a
    ''' caller passing a nonzero count blocks all writes. Cells are parsed with CSng, so empty
    ''' or non-numeric text throws InvalidCastException instead of being counted as an error.
    ''' </summary>
    Public Sub SaveData(ByRef ErrorCount As Integer, ByRef ErrorString As String)
        For Each row As DataRow In _dataView.Table.Rows
            If row.Item(0).ToString = "Dynamic Pressure - q (kN/m²)" Then
                For i As Integer = 1 To 12
                    If Not (CSng(row(i).ToString) >= 0 AndAlso CSng(row(i).ToString) <= 10) Then
                        ErrorCount += 1
                        ' Appends to the existing text. The column name supplies the angle,
                        ' giving for example "Dynamic Pressure For Wind Direction 30° Must Be
                        ' Between 0 and 10" followed by a line break.
                        ErrorString = String.Format("{0} Dynamic Pressure For Wind Direction {1}° Must Be Between 0 and 10 {2}", ErrorString, _dataView.Table.Columns(i).ColumnName, vbCrLf)
                    End If
                Next
            ElseIf row.Item(0).ToString = "Size Effect Factor - Ca" Then
                For i As Integer = 1 To 12
                    If Not (CSng(row(i).ToString) >= 0 AndAlso CSng(row(i).ToString) <= 5) Then
                        ErrorCount += 1
                        ErrorString = String.Format("{0} Size Effect Factor For Wind Direction {1}° Must Be Between 0 and 5 {2}", ErrorString, _dataView.Table.Columns(i).ColumnName, vbCrLf)
                    End If
                Next
            End If
        Next
        If ErrorCount = 0 Then
            For Each row As DataRow In _dataView.Table.Rows
                If row.Item(0).ToString = "Dynamic Pressure - q (kN/m²)" Then
                    For i As Integer = 1 To 12
                        If CSng(row(i).ToString) >= 0 AndAlso CSng(row(i).ToString) <= 10 Then
                            ' Column i maps to sector i-1. The value goes into the override
                            ' property, not into DynamicPressure_q_calculated.
                            Me.Item(i - 1).DynamicPressure_q = CSng(row(i).ToString)
                        Else
                            ErrorCount += 1
                            ErrorString = String.Format("{0} Dynamic Pressure For Wind Direction {1}° Must Be Between 0 and 10 {2}", ErrorString, _dataView.Table.Columns(i).ColumnName, vbCrLf)
                        End If
                    Next
                ElseIf row.Item(0).ToString = "Size Effect Factor - Ca" Then
                    For i As Integer = 1 To 12
                        If CSng(row(i).ToString) >= 0 AndAlso CSng(row(i).ToString) <= 5 Then
                            ' Stores the edited value in SizeEffectFactor_Ca, leaving
                            ' SizeEffectFactor_Ca_calculated as Calculate set it.
                            Me.Item(i - 1).SizeEffectFactor_Ca = CSng(row(i).ToString)
                        Else
                            ErrorCount += 1
                            ErrorString = String.Format("{0} Size Effect Factor For Wind Direction {1}° Must Be Between 0 and 5 {2}", ErrorString, _dataView.Table.Columns(i).ColumnName, vbCrLf)
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Binders receive the public properties of DynamicPressureWindDirection for every request,
    ''' whatever listAccessors contains.
    ''' </summary>
    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        Dim fooGetItemProperties As System.ComponentModel.PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(DynamicPressureWindDirection))
        Return fooGetItemProperties
    End Function
    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        ' A fixed list name returned for every request.
        Return "DynamicPressureWindDirections"
    End Function
    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub
    Public Function AddNew() As Object Implements System.ComponentModel.IBindingList.AddNew
    End Function
    ''' <summary>
    ''' Items in the collection report as editable. The view returned by DataView applies its
    ''' own edit rule, based on OverrideCalculatedResults.
    ''' </summary>
    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Together with AllowRemove, this tells binders that the list is a fixed set of sectors,
    ''' which only Calculate fills.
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
    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get
        End Get
    End Property
    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged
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
    ''' <summary>
    ''' Binders are told there are no change notifications, and this class never raises
    ''' ListChanged, so a bound grid must be rebound to show new values after Calculate.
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
    ''' <summary>
    ''' With searching and sorting both reported as unsupported, binders keep the sectors in the
    ''' order they were added.
    ''' </summary>
    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property
End Class

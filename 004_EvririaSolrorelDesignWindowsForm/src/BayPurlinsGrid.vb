Option Explicit On 
Option Strict On

Imports Evriria.Solrorel.Sections
Imports Evriria.Windows.Forms
Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Child window that shows a sorted view of a BayPurlins collection in the DataGrid dgr. It
''' tracks one selected BayPurlin through mouse clicks, current-cell moves and property
''' assignment. Column commits become GridValueChanged events that carry the edited run. Assign
''' SelectedBayPurlins to load data; the constructor builds the column styles once through
''' SetUpGrid.
''' </summary>
Public Class BayPurlinsGrid


#Region " Events "

    ''' <summary>
    ''' Raised at the end of dgr_MouseDown, after the click has updated the selection, so
    ''' handlers can already read SelectedBayPurlin.
    ''' </summary>
    Public Event MouseDown As MouseEventHandler
    ''' <summary>
    ''' Raised after a combo or numeric column commits. The args carry a column key string and
    ''' the BayPurlin of the committed row, taken from the sorted view.
    ''' </summary>
    Public Event GridValueChanged As GridValueChangedEventHandler
    ''' <summary>
    ''' Raised only with a run that is not Nothing; clearing the selection raises nothing.
    ''' </summary>
    Public Event SelectedBayPurlinChanged(ByVal sender As Object, ByVal e As SelectedBayPurlinChangedEventArgs)


#End Region


#Region " Member Variables "

    Private _selectedBayPurlin As BayPurlin
    Private _selectedBayPurlins As BayPurlins
    ''' <summary>
    ''' Sorted view over _selectedBayPurlins and the grid's DataSource, so grid rows and commit
    ''' event rows index into it. It is rebuilt on every list change and keeps the previous
    ''' view's sort property and direction.
    ''' </summary>
    Private _selectedBayPurlinsSorted As SortedCollectionBase
    ''' <summary>
    ''' Shared section catalogue, read once in SetUpGrid to fill the Selected Section drop-down.
    ''' </summary>
    Private _sections As Sections.Sections = Sections.Sections.SharedInstance

    ''' <summary>
    ''' Read-only columns are built by DoDataGridLabelColumn during field initialization, before
    ''' the constructor body runs; SetUpGrid only adds them to the table style.
    ''' </summary>
    Private dgcPurlinNumber As DataGridLabelColumn = DoDataGridLabelColumn("PurlinRunNumber", "Purlin Run", 76)
    Private dgcSystemType As DataGridLabelColumn = DoDataGridLabelColumn("SystemType", "System Type", 195)
    Private dgcSpanType As DataGridLabelColumn = DoDataGridLabelColumn("SpanType", "Span Type", 78)
    Private dgcBayLocation As DataGridLabelColumn = DoDataGridLabelColumn("BayLocation", "Bay Location", 89)
    ''' <summary>
    ''' Editable columns are declared WithEvents so the DataGridColumnCommittedEvent handlers
    ''' below attach to them; SetUpGrid sets their mapping names and item lists.
    ''' </summary>
    Private WithEvents dgcBayPosition As DataGridComboBoxColumn = New DataGridComboBoxColumn
    Private WithEvents dgcDistanceFrom As DataGridComboBoxColumn = New DataGridComboBoxColumn
    Private WithEvents dgcDistance As DataGridNumericTextBoxColumn = New DataGridNumericTextBoxColumn
    Private WithEvents dgcSelected As DataGridComboBoxColumn = New DataGridComboBoxColumn
    Private dgcSectionWeight As DataGridLabelColumn = DoDataGridLabelColumn("FormattedSectionWeight_kgm", "Section Weight", 99)
    Private dgcRestraintType As DataGridLabelColumn = DoDataGridLabelColumn("RestraintType", "Restraint Type", 104)
    Private WithEvents dgcSelectedNumberOfRestraintsA As DataGridComboBoxColumn = New DataGridComboBoxColumn
    Private WithEvents dgcSelectedNumberOfRestraintsB As DataGridComboBoxColumn = New DataGridComboBoxColumn
    Private dgcAppliedCapacityDownward As DataGridLabelColumn = DoDataGridLabelColumn("FormattedAppliedCapacity_Downward_Ratio", "Downward App/Cap", 124)
    Private dgcAppliedCapacityUpward As DataGridLabelColumn = DoDataGridLabelColumn("FormattedAppliedCapacity_Upward_Ratio", "Upward App/Cap", 110)
    Private dgcAppliedDeflectionDownward As DataGridLabelColumn = DoDataGridLabelColumn("FormattedDeflection_Downward_Ratio", "Downward Deflection", 130)
    Private dgcAppliedDeflectionUpward As DataGridLabelColumn = DoDataGridLabelColumn("FormattedDeflection_Upward_Ratio", "Upward Deflection", 116)
    Private dgcSectionCondition As DataGridLabelColumn = DoDataGridLabelColumn("SectionCondition", "Section Condition", 166)
    Private WithEvents dgcRafterStay As DataGridComboBoxColumn = New DataGridComboBoxColumn

#End Region

#Region " EventArg Classes "

    ''' <summary>
    ''' Carries the newly selected run to SelectedBayPurlinChanged handlers.
    ''' </summary>
    Public Class SelectedBayPurlinChangedEventArgs
        Inherits EventArgs

        Private _selectedBayPurlin As BayPurlin

        Public Property SelectedBayPurlin() As BayPurlin
            Get
                Return _selectedBayPurlin
            End Get
            Set(ByVal Value As BayPurlin)
                _selectedBayPurlin = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal selectedBayPurlin As BayPurlin)

            Me.new()
            _selectedBayPurlin = selectedBayPurlin
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Clicking a cell selects the BayPurlin bound to that row, and notifies only when it is a
    ''' different object by reference. Clicking anything else, such as a header or the empty
    ''' area, sets the selection to Nothing. OnSelectedBayPurlinChanged then returns early, so
    ''' no event is raised and the columns keep their last selected row.
    ''' </summary>
    Private Sub dgr_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgr.MouseDown
        Dim hti As DataGrid.HitTestInfo = dgr.HitTest(e.X, e.Y)
        Dim cm As CurrencyManager

        Select Case hti.Type
            Case DataGrid.HitTestType.Cell
                ' The currency manager's List is the sorted view, so hti.Row maps straight to
                ' the run shown on that row.
                cm = CType(dgr.BindingContext(dgr.DataSource), CurrencyManager)
                If cm.List(hti.Row) IsNot _selectedBayPurlin Then
                    _selectedBayPurlin = CType(cm.List(hti.Row), BayPurlin)
                    OnSelectedBayPurlinChanged()
                End If
            Case Else
                _selectedBayPurlin = Nothing
                OnSelectedBayPurlinChanged()
        End Select
        ' Forwarded for every click, hit or miss, with the grid rather than this window as
        ' sender.
        RaiseEvent MouseDown(sender, e)

    End Sub

    ''' <summary>
    ''' InitializeComponent must run first because it creates dgr, which SetUpGrid then styles.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        FormInitialization()

    End Sub

#Region " Properties "

    ''' <summary>
    ''' Assigning a different object updates the grid and raises SelectedBayPurlinChanged;
    ''' assigning the same object does nothing. That reference check also stops dgr_MouseDown
    ''' and dgr_CurrentCellChanged from notifying twice for one click.
    ''' </summary>
    Public Property SelectedBayPurlin() As BayPurlin
        Get
            Return _selectedBayPurlin
        End Get
        Set(ByVal Value As BayPurlin)
            If Value IsNot _selectedBayPurlin Then
                _selectedBayPurlin = Value
                OnSelectedBayPurlinChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a new collection reference rebinds the grid. After changing items inside the same
    ''' collection, call UpdateGrid.
    ''' </summary>
    Public Property SelectedBayPurlins() As BayPurlins
        Get
            Return _selectedBayPurlins
        End Get
        Set(ByVal Value As BayPurlins)
            If Value IsNot _selectedBayPurlins Then
                _selectedBayPurlins = Value
                OnSelectedBayPurlinsChanged()
            End If
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Rebinds first and reselects second. OnSelectedBayPurlinChanged searches the currently
    ''' bound view for the selected run, so it must see the new view.
    ''' </summary>
    Public Sub UpdateGrid()
        OnSelectedBayPurlinsChanged()
        OnSelectedBayPurlinChanged()
    End Sub

    ''' <summary>
    ''' Builds a fresh sorted view over the current collection and binds it to the grid, keeping
    ''' the current sort.
    ''' </summary>
    Private Sub OnSelectedBayPurlinsChanged()



        ' Unbinds first, so the grid is bound again only once the new view is fully sorted.
        dgr.DataSource = Nothing

        Dim propertyName As String
        Dim direction As System.ComponentModel.ListSortDirection

        ' The first load sorts by PurlinRunNumber ascending. Later loads reuse the previous
        ' view's sort: a view sorted by SystemType descending gives a new view sorted the same
        ' way.
        If _selectedBayPurlinsSorted Is Nothing Then
            propertyName = "PurlinRunNumber"
            direction = System.ComponentModel.ListSortDirection.Ascending

        Else
            propertyName = _selectedBayPurlinsSorted.SortProperty.Name
            direction = _selectedBayPurlinsSorted.SortDirection

        End If

        _selectedBayPurlinsSorted = New SortedCollectionBase(_selectedBayPurlins)
        _selectedBayPurlinsSorted.ApplySort(propertyName, direction)

        dgr.DataSource = _selectedBayPurlinsSorted


    End Sub

    ''' <summary>
    ''' Raises SelectedBayPurlinChanged, then makes the selected run the grid's current row. It
    ''' tells every custom column which row is selected and locks or unlocks the two restraint
    ''' columns for that run.
    ''' </summary>
    Private Sub OnSelectedBayPurlinChanged()
        Dim intRow As Integer

        If _selectedBayPurlin IsNot Nothing Then
            RaiseEvent SelectedBayPurlinChanged(Me, New SelectedBayPurlinChangedEventArgs(_selectedBayPurlin))
        End If
        ' With no selection nothing below runs, so the grid's current row and column state
        ' stay as they were.
        If _selectedBayPurlin Is Nothing Then
            intRow = -1
            Return
        End If


        Dim k As Integer


        Dim cm As CurrencyManager = CType(Me.dgr.BindingContext(Me.dgr.DataSource), CurrencyManager)

        ' Linear search by reference. If the run is not in the view, intRow keeps its default
        ' of 0 and the first row becomes current.
        For k = 0 To cm.Count - 1
            If cm.List(k) Is _selectedBayPurlin Then
                intRow = k

                Exit For

            End If

        Next k
        ' Setting the current row can fire dgr_CurrentCellChanged, which assigns
        ' SelectedBayPurlin. When that row holds the same run, the property's reference check
        ' prevents a second notification.
        Me.dgr.CurrentRowIndex = intRow

        Dim dgts As DataGridTableStyle = Me.dgr.TableStyles(0)
        Dim intColumn As Integer

        Dim dgcs As DataGridColumnStyle

        For intColumn = 0 To dgts.GridColumnStyles.Count - 1
            dgcs = dgts.GridColumnStyles(intColumn)

            ' Select Case True takes the first matching branch; Nothing entries and column
            ' styles of other types are left untouched.
            Select Case True
                Case dgcs Is Nothing
                Case TypeOf dgcs Is DataGridLabelColumn
                    CType(dgcs, DataGridLabelColumn).SelectedRow = intRow

                Case TypeOf dgcs Is DataGridComboBoxColumn
                    CType(dgcs, DataGridComboBoxColumn).SelectedRow = intRow

                Case TypeOf dgcs Is DataGridNumericTextBoxColumn
                    CType(dgcs, DataGridNumericTextBoxColumn).SelectedRow = intRow

            End Select

        Next


        ' Each restraint drop-down is editable only when the run's value is above -1: a run
        ' holding -1 gets a locked cell, while 0 or more allows a choice. Looking up by
        ' MappingName returns the same column objects held in the fields.
        CType(dgts.GridColumnStyles(dgcSelectedNumberOfRestraintsA.MappingName), DataGridComboBoxColumn).AllowEdit = _selectedBayPurlin.SelectedNumberOfRestraintsA > -1
        CType(dgts.GridColumnStyles(dgcSelectedNumberOfRestraintsB.MappingName), DataGridComboBoxColumn).AllowEdit = _selectedBayPurlin.SelectedNumberOfRestraintsB > -1


        dgts = Nothing
        dgcs = Nothing

    End Sub

    Private Sub FormInitialization()
        SetUpGrid()
    End Sub

    ''' <summary>
    ''' Builds the single table style: sets up the editable columns, then adds all eighteen
    ''' columns in display order.
    ''' </summary>
    Private Sub SetUpGrid()
        Dim dgts As DataGridTableStyle
        Dim cboSectionReference As System.Windows.Forms.ComboBox
        Dim dgcbco As DataGridComboBoxColumn
        Dim dgcntbc As DataGridNumericTextBoxColumn
        Dim ntb As NumericTextBox
        Dim mb As MultibeamSection


#Region " Grid Columns Setup "

        ' Cleared first so the grid holds only this one style.
        dgr.TableStyles.Clear()
        dgts = New DataGridTableStyle


#Region " Add Combo Box Columns "

        dgcbco = dgcBayPosition
        With dgcbco
            .MappingName = "BayPosition"
            .HeaderText = "Bay Position"
            .Width = 135
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                ' DropDownList limits each cell to the listed items and allows no free text.
                .DropDownStyle = ComboBoxStyle.DropDownList

                .Items.AddRange(New Object() _
                    {"Left Hand Side of Bay", _
                    "Right Hand Side of Bay"} _
                    )

            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

        dgcbco = dgcDistanceFrom
        With dgcbco
            .MappingName = "DistanceFromType"
            .HeaderText = "Distance From"
            .Width = 100
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                .Items.AddRange(New Object() _
                    {"Apex to Eaves", _
                    "Eaves to Apex"} _
                    )
            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

        dgcbco = dgcSelected
        With dgcbco
            .MappingName = "SelectedSectionName"
            .HeaderText = "Selected Section"
            .Width = 109
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                ' Filled once from the shared catalogue's MultibeamSections. SetUpGrid runs
                ' only from the constructor, so sections added to the catalogue later are not
                ' listed.
                For Each mb In _sections.MultibeamSections
                    .Items.Add(mb.SectionReference)
                Next

            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

        dgcntbc = dgcDistance
        With dgcntbc
            .MappingName = "DistanceFrom_mm"
            .HeaderText = "Distance (mm)"
            .Width = 97
            .UseSelectedRow = True

            ' Distance input is numeric, non-negative and at most 8 characters. As a .NET
            ' custom format, #######0 shows a whole number with no grouping, so 12500 shows as
            ' 12500 and 0 shows as 0, not blank.
            ntb = .NumericTextBox
            With ntb
                .Numeric = True
                .MaxLength = 8
                .CanBeNegative = False
                .FormatString = "#######0"
            End With
            ntb = Nothing
        End With
        dgcntbc = Nothing

        dgcbco = dgcSelectedNumberOfRestraintsA
        With dgcbco
            .MappingName = "SelectedNumberOfRestraintsA"
            .HeaderText = "No. of Restraints (A)"
            .Width = 124
            ' Of all the columns, only the two restraint columns set
            ' CommitOnSelectedIndexChanged; both offer the same three items.
            .CommitOnSelectedIndexChanged = True
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                .Items.AddRange(New Object() _
                    {"No ties required", _
                    "Mid span", _
                    "Third points"} _
                    )
            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

        dgcbco = dgcSelectedNumberOfRestraintsB
        With dgcbco
            .MappingName = "SelectedNumberOfRestraintsB"
            .HeaderText = "No. of Restraints (B)"
            .Width = 124
            .CommitOnSelectedIndexChanged = True
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                .Items.AddRange(New Object() _
                    {"No ties required", _
                    "Mid span", _
                    "Third points"} _
                    )
            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

        dgcbco = dgcRafterStay
        With dgcbco
            .MappingName = "RafterStay"
            .HeaderText = "Rafter Stay"
            .Width = 81
            .UseSelectedRow = True

            cboSectionReference = .ComboBox
            With cboSectionReference
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                .Items.AddRange(New Object() {"Yes", "No"})
            End With
            cboSectionReference = Nothing
        End With
        dgcbco = Nothing

#End Region

#Region " Set DataGridTableStyle Properties "

        With dgts
            ' Matches the type name of the sorted view assigned as DataSource, which is how
            ' the DataGrid pairs this style with the list; under another name these columns
            ' would not be applied.
            .MappingName = "SortedCollectionBase"
            .RowHeadersVisible = False

#Region " Add Grid Column Styles "

            ' Add order is display order, left to right. Distance follows Distance From even
            ' though it was configured after Selected Section.
            .GridColumnStyles.Add(dgcPurlinNumber)
            .GridColumnStyles.Add(dgcSystemType)
            .GridColumnStyles.Add(dgcSpanType)
            .GridColumnStyles.Add(dgcBayLocation)
            .GridColumnStyles.Add(dgcBayPosition)
            .GridColumnStyles.Add(dgcDistanceFrom)
            .GridColumnStyles.Add(dgcDistance)
            .GridColumnStyles.Add(dgcSelected)
            .GridColumnStyles.Add(dgcSectionWeight)
            .GridColumnStyles.Add(dgcRestraintType)
            .GridColumnStyles.Add(dgcSelectedNumberOfRestraintsA)
            .GridColumnStyles.Add(dgcSelectedNumberOfRestraintsB)
            .GridColumnStyles.Add(dgcAppliedCapacityDownward)
            .GridColumnStyles.Add(dgcAppliedCapacityUpward)
            .GridColumnStyles.Add(dgcAppliedDeflectionDownward)
            .GridColumnStyles.Add(dgcAppliedDeflectionUpward)
            .GridColumnStyles.Add(dgcSectionCondition)
            .GridColumnStyles.Add(dgcRafterStay)


#End Region

        End With

#End Region

        dgr.CaptionVisible = False
        dgr.TableStyles.Add(dgts)

#End Region


    End Sub

    ''' <summary>
    ''' Builds a read-only column highlighted by selected row. It uses no instance fields, so it
    ''' works from field initializers before the constructor runs.
    ''' </summary>
    Private Function DoDataGridLabelColumn( _
    ByVal mappingName As String, _
    ByVal headerText As String, _
    ByVal colWidth As Integer _
    ) As DataGridLabelColumn

        Dim dgc As DataGridLabelColumn = New DataGridLabelColumn

        With dgc
            .MappingName = mappingName
            .HeaderText = headerText
            .Width = colWidth
            .UseSelectedRow = True
        End With


        Return dgc

    End Function

    ''' <summary>
    ''' Serves three columns. Position, distance-from and distance commits all report the key
    ''' dgcDistance, so listeners cannot tell them apart by key. e.Row indexes the sorted view;
    ''' a row of -1 raises nothing.
    ''' </summary>
    Private Sub dgcDistance_DataGridColumnCommittedEvent( _
    ByVal sender As Object, _
    ByVal e As DataGridColumnCommittedEventArgs) _
    Handles dgcDistance.DataGridColumnCommittedEvent, dgcDistanceFrom.DataGridColumnCommittedEvent, dgcBayPosition.DataGridColumnCommittedEvent

        Dim row As Integer = e.Row

        If row > -1 Then
            RaiseEvent GridValueChanged(Me, New GridValueChangedEventArgs("dgcDistance", CType(_selectedBayPurlinsSorted.Item(row), BayPurlin)))

        End If

    End Sub

    ''' <summary>
    ''' Reports a changed section choice under the key dgcSelected, for the run at e.Row in the
    ''' sorted view.
    ''' </summary>
    Private Sub dgcSelected_DataGridColumnCommittedEvent( _
    ByVal sender As Object, _
    ByVal e As DataGridColumnCommittedEventArgs) _
    Handles dgcSelected.DataGridColumnCommittedEvent

        Dim row As Integer = e.Row

        If row > -1 Then
            RaiseEvent GridValueChanged(Me, New GridValueChangedEventArgs("dgcSelected", CType(_selectedBayPurlinsSorted.Item(row), BayPurlin)))

        End If

    End Sub

    ''' <summary>
    ''' Reports a rafter stay commit under the key dgcRafterStay, skipping row -1.
    ''' </summary>
    Private Sub dgcRafterStay_DataGridColumnCommittedEvent( _
    ByVal sender As Object, _
    ByVal e As DataGridColumnCommittedEventArgs) _
    Handles dgcRafterStay.DataGridColumnCommittedEvent

        Dim row As Integer = e.Row

        If row > -1 Then
            RaiseEvent GridValueChanged(Me, New GridValueChangedEventArgs("dgcRafterStay", CType(_selectedBayPurlinsSorted.Item(row), BayPurlin)))

        End If

    End Sub

    ''' <summary>
    ''' Reports a restraint A commit under a key equal to the field name.
    ''' </summary>
    Private Sub dgcSelectedNumberOfRestraintsA_DataGridColumnCommittedEvent( _
    ByVal sender As Object, _
    ByVal e As DataGridColumnCommittedEventArgs) _
    Handles dgcSelectedNumberOfRestraintsA.DataGridColumnCommittedEvent

        Dim row As Integer = e.Row

        If row > -1 Then
            RaiseEvent GridValueChanged(Me, New GridValueChangedEventArgs("dgcSelectedNumberOfRestraintsA", CType(_selectedBayPurlinsSorted.Item(row), BayPurlin)))

        End If

    End Sub

    ''' <summary>
    ''' Reports a restraint B commit under a key equal to the field name.
    ''' </summary>
    Private Sub dgcSelectedNumberOfRestraintsB_DataGridColumnCommittedEvent( _
    ByVal sender As Object, _
    ByVal e As DataGridColumnCommittedEventArgs) _
    Handles dgcSelectedNumberOfRestraintsB.DataGridColumnCommittedEvent

        Dim row As Integer = e.Row

        If row > -1 Then
            RaiseEvent GridValueChanged(Me, New GridValueChangedEventArgs("dgcSelectedNumberOfRestraintsB", CType(_selectedBayPurlinsSorted.Item(row), BayPurlin)))

        End If

    End Sub

    ''' <summary>
    ''' Mouse and keyboard moves of the current cell select the run at the currency manager's
    ''' position, through the property, so the usual reference check applies.
    ''' </summary>
    Private Sub dgr_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgr.CurrentCellChanged

        Dim cm As CurrencyManager = CType(Me.dgr.BindingContext(Me.dgr.DataSource), CurrencyManager)

        Dim pos As Integer
        pos = dgr.BindingContext(Me.dgr.DataSource).Position
        ' Position is -1 when the list is empty, which leaves the selection unchanged.
        If pos > -1 Then
            SelectedBayPurlin = CType(cm.List(pos), BayPurlin)
        End If

    End Sub

End Class

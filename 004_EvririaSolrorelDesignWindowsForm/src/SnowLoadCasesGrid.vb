Option Explicit On 

Imports System.Windows.Forms
Imports System.Drawing

Imports Evriria.Solrorel.Design.Links.Fastrak
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Sections
Imports Evriria.Drawing
Imports Evriria.Reporting


Imports Evriria.Solrorel.Design.Projects

Imports Evriria.Windows.Forms


''' <summary>
''' Shows snow load cases in a grid. Assigning SelectedSnowLoadCases rebinds the grid, and the
''' grid's single table style maps five columns onto each case's formatted case number, drift type,
''' drift scenario and two drift positions. The column objects are built by field initializers,
''' which run before the constructor body, so they already exist when SetUpGrid adds them to the
''' style after InitializeComponent creates dgr. Mouse-down on the grid is raised again as this
''' form's MouseDown event, and every click on the grid suspends and then resumes its currency
''' manager.
''' </summary>
Public Class SnowLoadCasesGrid
    Inherits Evriria.Windows.Forms.ChildFormBase

    ''' <summary>
    ''' Backing field for SelectedSnowLoadCases. Only the property setter writes it, so every change
    ''' also rebinds the grid.
    ''' </summary>
    Private _selectedSnowLoadCases As SnowLoadCases
    ''' <summary>
    ''' Each mapping name must be a property of the items in the bound collection. Widths are in
    ''' pixels, so the five columns total 59 + 107 + 318 + 208 + 208 = 900.
    ''' </summary>
    Private dgcCaseNumber As DataGridLabelColumn = _
        DoDataGridLabelColumn("FormattedCaseNumber", "Snow load", 59)
    Private dgcDriftType As DataGridLabelColumn = _
        DoDataGridLabelColumn("DriftType", "Drift Type", 107)
    Private dgcDriftScenario As DataGridLabelColumn = _
        DoDataGridLabelColumn("DriftScenario", "Drift Scenario", 318)
    Private dgcDrift1Position As DataGridLabelColumn = _
        DoDataGridLabelColumn("FormattedDrift1_Position_mm", "Drift 1 Position (mm)", 208)
    Private dgcDrift2Position As DataGridLabelColumn = _
        DoDataGridLabelColumn("FormattedDrift2_Position_mm", "Drift 2 Position (mm)", 208)
#Region " Events "
    Public Event MouseDown As MouseEventHandler
    Public Event GridValueChanged As GridValueChangedEventHandler
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Passes the grid as sender, so the mouse coordinates in e are relative to the grid, not to
    ''' this form.
    ''' </summary>
    Private Sub dgr_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgr.MouseDown        ' Translate to display clicking event
        RaiseEvent MouseDown(sender, e)
    End Sub ' dgr_MouseDown
#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Set up the grid
        SetUpGrid()
    End Sub 'New
#End Region

#Region " SelectedSnowLoadCases Stuff - Public Property, OnSelectedSnowLoadCasesChanged() "
    Public Property SelectedSnowLoadCases() As SnowLoadCases
        Get
            Return _selectedSnowLoadCases
        End Get
        Set(ByVal Value As SnowLoadCases)
            ' The field is stored before rebinding because OnSelectedSnowLoadCasesChanged reads
            ' the field, not the value.
            _selectedSnowLoadCases = Value
            OnSelectedSnowLoadCasesChanged()
        End Set
    End Property

    Private Sub OnSelectedSnowLoadCasesChanged()
        ' We have a new SnowLoadCases

        ' Associate grid with the SnowLoadCases
        dgr.DataSource = Nothing
        ' Clearing DataSource first makes the grid drop its old binding before it takes the new
        ' collection. If Value is Nothing, the grid is left empty.
        dgr.DataSource = _selectedSnowLoadCases
    End Sub
#End Region

#Region " SetUpGrid() "
    Private Sub SetUpGrid()
        ' Set up the grid with appropriate tablestyle and columns.

        ' Clear existing table styles
        dgr.TableStyles.Clear()

        ' Create a new table style for the data grid
        Dim dgts As New DataGridTableStyle
        With dgts
            ' If the grid's list name for the bound collection differs from this mapping name, the
            ' style is ignored and the grid shows default columns.
            .MappingName = "SnowLoadCases"       'MUST match datamember of DataGrid
            .RowHeadersVisible = False
            ' Columns appear left to right in the order they are added here.
            .GridColumnStyles.Add(dgcCaseNumber)
            .GridColumnStyles.Add(dgcDriftType)
            .GridColumnStyles.Add(dgcDriftScenario)
            .GridColumnStyles.Add(dgcDrift1Position)
            .GridColumnStyles.Add(dgcDrift2Position)
        End With

        dgr.CaptionVisible = False

        ' The style is added only after all five columns are attached, so the grid picks up the
        ' complete layout.
        dgr.TableStyles.Add(dgts)
    End Sub 'SetUpGrid
#End Region

#Region " DoDataGridLabelColumn() - DataGridLabelColumn factory "
    ''' <summary>
    ''' Called only from the field initializers above, so it must not touch dgr, which does not
    ''' exist yet at that point.
    ''' </summary>
    Private Function DoDataGridLabelColumn(ByVal mappingName As String, _
                                           ByVal headerText As String, _
                                           ByVal colWidth As Integer) As DataGridLabelColumn
        Dim dgcb As New DataGridLabelColumn

        With dgcb
            .MappingName = mappingName
            .HeaderText = headerText
            .Width = colWidth
        End With

        DoDataGridLabelColumn = dgcb
    End Function
#End Region

#Region " dgr_Click "
    Private Sub dgr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles dgr.Click
        ' Suspend/resume currency manager binding.
        ' If we only do this when only one row is selected it works correctly.
        ' Copied from DesignDrift.vb.
        If dgr.DataSource Is Nothing Then Exit Sub

        ' The manager is looked up by the data source object itself, which matches the grid's own
        ' manager because its DataMember is empty.
        Dim cmSnowLoadCases As CurrencyManager = CType(dgr.BindingContext(dgr.DataSource), CurrencyManager)
        cmSnowLoadCases.SuspendBinding()
        ' Resuming straight after suspending means binding is always active again once the click
        ' has been handled.
        cmSnowLoadCases.ResumeBinding()
    End Sub
#End Region

End Class 'SnowLoadCasesGrid

''' <summary>
''' The two grids as the explorer shows them in its panel, given a bay's purlins or the snow cases.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' ImportSections reads the catalogue only once per process, so each test instance can run this
    ''' initialiser without adding the sections twice.
    ''' </summary>
    Private ReadOnly _sections As Boolean = ImportSections()
    ''' <summary>
    ''' NewBuilding replaces the shared project with a four-bay building that has one purlin run in
    ''' the first bay; FirstBays and _project both read that project.
    ''' </summary>
    Private ReadOnly _project As Project = NewBuilding()
    Private ReadOnly _host As New Form With {.Size = New Size(1000, 300)}

    Public Sub New()
        _host.Show()
    End Sub

    <Fact>
    Public Sub BayPurlinsGridShowsThePurlinsAndReportsAnEditedDistance()
        Dim bay As Bay = FirstBays()(0)
        Dim grid As New BayPurlinsGrid()
        grid.Show(_host)
        grid.SelectedBayPurlins = bay.BayPurlins
        Dim changes As New List(Of GridValueChangedEventArgs)
        AddHandler grid.GridValueChanged, Sub(sender, e) changes.Add(e)
        Application.DoEvents()

        Dim dgr As DataGrid = Find(Of DataGrid)(grid, "dgr")
        Dim purlin As BayPurlin = bay.BayPurlins(0)
        ' The binding manager's count for the grid's data source is the number of rows shown, one
        ' per purlin run.
        Assert.Equal(bay.BayPurlins.Count, dgr.BindingContext(dgr.DataSource).Count)
        Assert.Equal(purlin.PurlinRunNumber, dgr(0, 0))

        Dim distance As Evriria.Windows.Forms.DataGridNumericTextBoxColumn = CType(dgr.TableStyles(0).GridColumnStyles("DistanceFrom_mm"), Evriria.Windows.Forms.DataGridNumericTextBoxColumn)
        ' Making cell (0, 6) current begins an edit through the distance column's text box; moving
        ' back to (0, 0) commits the typed text, which should raise exactly one GridValueChanged.
        dgr.CurrentCell = New DataGridCell(0, 6)
        distance.NumericTextBox.Text = "2000"
        dgr.CurrentCell = New DataGridCell(0, 0)

        Assert.Equal(2000.0, purlin.DistanceFrom_mm)
        Assert.Equal(1, changes.Count)
        Assert.Equal("dgcDistance", changes(0).ColumnName)
        Assert.Same(purlin, changes(0).BayPurlin)
        _host.Close()
    End Sub

    <Fact>
    Public Sub SnowLoadCasesGridShowsTheCases()
        Dim cases As SnowLoadCases = _project.SnowLoadCases
        cases.Add(New SnowLoadCase(cases))
        ' The second case's scenario is the value that cell (1, 2) is expected to show.
        cases.Add(New SnowLoadCase(cases) With {.DriftScenario = SnowLoadCase.DriftScenarios.SnowOnDoorCanopy})
        Dim grid As New SnowLoadCasesGrid()
        grid.Show(_host)
        grid.SelectedSnowLoadCases = cases
        Application.DoEvents()

        Dim dgr As DataGrid = Find(Of DataGrid)(grid, "dgr")
        Assert.Equal(2, dgr.BindingContext(dgr.DataSource).Count)
        Assert.Equal(SnowLoadCase.DriftScenarios.SnowOnDoorCanopy, dgr(1, 2))
        _host.Close()
    End Sub

End Class

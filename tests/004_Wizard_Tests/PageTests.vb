''' <summary>
''' One topic edited in a PageContainer, as the explorer's Edit command shows it, and the snow
''' load case page as its Add and Edit commands show it.
''' </summary>
Public Class PageTests

    Private _explorer As ProjectExplorer
    Private _loadsPage As BuildingProjectWizardPage4
    Private _snowPage As SnowLoadCasePage
    Private _project As Project

    ''' <summary>
    ''' In the test's own process: the main window, the pages and a fresh project.
    ''' </summary>
    Private Function Started(<Runtime.CompilerServices.CallerMemberName> Optional ByVal testName As String = "") As Boolean
        If Not InOwnProcess(GetType(PageTests), testName) Then Return False
        _explorer = New ProjectExplorer()
        _loadsPage = New BuildingProjectWizardPage4()
        _snowPage = New SnowLoadCasePage()
        _project = NewProject()
        Return True
    End Function

    <Fact>
    Public Sub OkWritesThePageIntoTheProjectAndCancelLeavesIt()
        If Not Started() Then Return
        Dim ok As DialogResult = Drive(Function() New PageContainer().ShowDialog(_explorer, _loadsPage),
            Sub()
                Type(_loadsPage, "txtDeadLoad", "0.5")
                Click(_loadsPage.ParentForm, "btnOK")
            End Sub)
        Dim cancel As DialogResult = Drive(Function() New PageContainer().ShowDialog(_explorer, _loadsPage),
            Sub()
                Type(_loadsPage, "txtDeadLoad", "0.7")
                Click(_loadsPage.ParentForm, "btnCancel")
            End Sub)

        Assert.Equal(DialogResult.OK, ok)
        Assert.Equal(DialogResult.Cancel, cancel)
        Assert.Equal(0.5, _project.GeneralLoads.UnfactoredDeadLoad_kNm2)
        Assert.True(_project.IsDesignDirty)

        ' A project with no frames yet has no bays to edit, and OK closes its bay page.
        Dim baysPage As New BuildingProjectWizardPage3()
        Assert.Equal(DialogResult.OK, Drive(Function() New PageContainer().ShowDialog(_explorer, baysPage),
            Sub() Click(baysPage.ParentForm, "btnOK")))
    End Sub

    ''' <summary>
    ''' Opens the snow page on the case in a page container, runs the steps and presses OK.
    ''' </summary>
    Private Function EditCase(ByVal snowCase As SnowLoadCase, ByVal ParamArray steps() As Action) As DialogResult
        _snowPage.CaseNumber = snowCase.CaseNumber
        Dim container As New PageContainer()
        Return Drive(Function() container.ShowDialog(_explorer, _snowPage),
            steps.Concat({Sub() Click(container, "btnOK")}).ToArray())
    End Function

    <Fact>
    Public Sub SnowLoadCasePageAddsAndEditsACaseWithItsDriftTypeAndScenario()
        If Not Started() Then Return
        Dim cases As SnowLoadCases = _project.SnowLoadCases
        Dim snowCase As New SnowLoadCase(cases)
        cases.Add(snowCase)

        Dim added As DialogResult = EditCase(snowCase,
            Sub()
                Type(_snowPage, "cboLocation", "York")
                Type(_snowPage, "cboDriftType", "Drift Along Building")
                Type(_snowPage, "cboDriftScenario", "Snow drift behind parapet")
                Type(_snowPage, "txtB1", "5000")
                Type(_snowPage, "txtHo1", "1000")
            End Sub)
        Assert.Equal(DialogResult.OK, added)
        Assert.Equal("Snow Load Case 1", _snowPage.PageName)
        Assert.Equal("York", cases.Location)
        Assert.Equal(0.6, cases.BasicSnowLoad_Sb_kNm2)
        Assert.Equal(SnowLoadCase.DriftTypes.DriftAlongBuilding, snowCase.DriftType)
        Assert.Equal(SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof, snowCase.DriftScenario)
        Assert.Equal(5000, snowCase.HorizontalDimension_b1_mm)
        Assert.Equal(1000, snowCase.ObstructionVerticalHeights_ho1_mm)

        ' Behind a parapet along the building the obstruction height is held to 2500 mm: OK stays
        ' on the page with a message until it is put right.
        Dim edited As DialogResult = EditCase(snowCase,
            Sub()
                Type(_snowPage, "txtHo1", "3000")
                Click(_snowPage.ParentForm, "btnOK")
            End Sub,
            Sub()
                Assert.Equal(1, MessageBoxes)
                Type(_snowPage, "cboDriftType", "Drift Across Building")
                Type(_snowPage, "cboDriftScenario", "Snow behind parapet at eaves")
                Type(_snowPage, "txtB1", "4000")
                Type(_snowPage, "txtB2", "2000")
                Type(_snowPage, "txtHo1", "3000")
            End Sub)
        Assert.Equal(DialogResult.OK, edited)
        Assert.Equal(SnowLoadCase.DriftTypes.DriftAcrossBuilding, snowCase.DriftType)
        Assert.Equal(SnowLoadCase.DriftScenarios.SnowBehindParapetAtEaves, snowCase.DriftScenario)
        Assert.Equal(2000, snowCase.HorizontalDimension_b2_mm)
        Assert.Equal(3000, snowCase.ObstructionVerticalHeights_ho1_mm)
    End Sub

    ''' <summary>
    ''' Answers the wind component's site form (the stand-in's) with a site, its altitude and its
    ''' basic wind speed.
    ''' </summary>
    Private Sub WhenSiteAsked(ByVal altitude_m As Single, ByVal windSpeed_ms As Single)
        Dim answer As New Timer With {.Interval = 30}
        AddHandler answer.Tick,
            Sub()
                Dim siteForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Controls.OfType(Of PropertyGrid)().Any())
                If siteForm Is Nothing Then Return
                answer.Dispose()
                Dim site As Object = siteForm.Controls.OfType(Of PropertyGrid)().First().SelectedObject
                site.SiteID = "SU 123 456"
                site.SiteAltitude = altitude_m
                site.BSVb = windSpeed_ms
                siteForm.AcceptButton.PerformClick()
            End Sub
        answer.Start()
    End Sub

    <Fact>
    Public Sub EditSiteShowsTheEditedSiteAndOkKeepsIt()
        If Not Started() Then Return
        NewBuilding()
        Dim sitePage As New BuildingProjectWizardPage5()
        Dim shownAltitude, shownWindSpeed As Double
        Dim ok As DialogResult = Drive(Function() New PageContainer().ShowDialog(_explorer, sitePage),
            Sub()
                WhenSiteAsked(60, 22)
                Click(sitePage, "btnEnterSite")
                WhenSiteAsked(175, 26)
                Click(sitePage, "btnEditSite")
                shownAltitude = Find(Of Evriria.Windows.Forms.NumericTextBox)(sitePage, "txtSiteAlt").Value
                shownWindSpeed = Find(Of Evriria.Windows.Forms.NumericTextBox)(sitePage, "txtBasicWindSpeed").Value
                Click(sitePage.ParentForm, "btnOK")
            End Sub)

        Assert.Equal(DialogResult.OK, ok)
        Assert.Equal(175, shownAltitude)
        Assert.Equal(26, shownWindSpeed)
        Assert.Equal(175, Project.SharedInstance.Site.SiteAltitude_m)
        Assert.Equal(26, Project.SharedInstance.Site.BasicWindSpeed_Vb_ms)
    End Sub

End Class

''' <summary>
''' The new-project wizard as ProjectExplorer.NewProject shows it: the nine pages in a
''' WizardContainer owned by the main window, on a fresh shared project.
''' </summary>
Public Class WizardTests

    Private ReadOnly _wizard As New WizardContainer()
    Private _explorer As ProjectExplorer
    Private _page1 As BuildingProjectWizardPage1
    Private _page2 As BuildingProjectWizardPage2
    Private _pages() As WizardPageFormBase

    ''' <summary>
    ''' In the test's own process: the main window (which loads the catalogue), then the pages, then
    ''' a fresh project, in the order the main window makes them.
    ''' </summary>
    Private Function Started(<Runtime.CompilerServices.CallerMemberName> Optional ByVal testName As String = "") As Boolean
        If Not InOwnProcess(GetType(WizardTests), testName) Then Return False
        _explorer = New ProjectExplorer()
        _page1 = New BuildingProjectWizardPage1()
        _page2 = New BuildingProjectWizardPage2()
        _pages = {_page1, _page2, New BuildingProjectWizardPage3(), New BuildingProjectWizardPage4(),
            New BuildingProjectWizardPage5(), New BuildingProjectWizardPage6(), New BuildingProjectWizardPage7(),
            New BuildingProjectWizardPage8(), New BuildingProjectWizardPage9()}
        NewProject()
        Return True
    End Function

    Private Sub NextPage()
        Click(_wizard, "btnNext")
    End Sub

    ''' <summary>
    ''' Five bays along and two across on the bay page, then Next.
    ''' </summary>
    Private Sub EnterBays()
        Type(_pages(2), "txtBaysAlong", "5")
        Type(_pages(2), "txtBaysAcross", "2")
        NextPage()
    End Sub

    <Fact>
    Public Sub NextThroughTheNinePagesWritesEachPageIntoTheProject()
        If Not Started() Then Return
        Dim finishText As String = Nothing
        Dim result As DialogResult = Drive(Function() _wizard.ShowDialog(_explorer, _pages),
            Sub()
                Type(_page1, "txtJobNumber", "J42")
                Type(_page1, "txtProjectTitle", "Warehouse")
                NextPage()
            End Sub,
            Sub()
                EnterDuoBuilding(_page2)
                NextPage()
            End Sub,
            AddressOf EnterBays,
            Sub()
                Type(_pages(3), "txtDeadLoad", "0.25")
                NextPage()
            End Sub,
            Sub()
                ' Overriding the calculated loads turns Finish back into Next on the site page.
                Find(Of CheckBox)(_pages(4), "chkOverride").Checked = True
                NextPage()
            End Sub,
            AddressOf NextPage, AddressOf NextPage, AddressOf NextPage,
            Sub()
                finishText = Find(Of Button)(_wizard, "btnNext").Text
                NextPage()
            End Sub)

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(0, MessageBoxes)
        Assert.Equal("&Finish", finishText)
        Assert.Equal("J42", Project.SharedInstance.JobNumber)
        Assert.Equal("Warehouse", Project.SharedInstance.Title)
        With Project.SharedInstance.BuildingDimensions
            Assert.Equal(BuildingDimensions.RoofTypes.DuoPitched, .RoofType)
            Assert.Equal(12.0F, .Face3RoofPitch_degrees)
            Assert.Equal(8000.0F, .ApexHeight_mm)
            Assert.Equal(5, .BuildingDimensionsFrames(0).BuildingBays.NumberOfBaysAlongTheBuilding)
            Assert.Equal(2, .BuildingDimensionsFrames(0).BuildingBays.NumberOfBaysAcrossTheBuilding)
        End With
        Assert.Equal(0.25, Project.SharedInstance.GeneralLoads.UnfactoredDeadLoad_kNm2)
        Assert.True(Project.SharedInstance.IsDesignDirty)
    End Sub

    <Fact>
    Public Sub BackKeepsTheEntriesAndAnInvalidEntryKeepsThePage()
        If Not Started() Then Return
        Dim shownAfterBack As Double
        Dim stillOnPage2, stillOnPage3 As Boolean
        Dim result As DialogResult = Drive(Function() _wizard.ShowDialog(_explorer, _pages),
            AddressOf NextPage,
            Sub()
                EnterDuoBuilding(_page2)
                NextPage()
            End Sub,
            Sub() Click(_wizard, "btnBack"),
            Sub()
                shownAfterBack = Find(Of Evriria.Windows.Forms.NumericTextBox)(_page2, "txtFace3RoofPitch").Value
                ' An apex height of 0 is outside its 1 to 100000 range.
                Type(_page2, "txtApexHeight", "0")
                NextPage()
            End Sub,
            Sub()
                stillOnPage2 = _page2.Visible AndAlso _page2.PageParent IsNot Nothing
                Type(_page2, "txtApexHeight", "8000")
                NextPage()
            End Sub,
            AddressOf EnterBays,
            Sub() Click(_wizard, "btnBack"),
            Sub()
                ' An across bay of no size is as invalid as an along one.
                Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AcrossTheBuildingBays(0).BaySize_mm = 0
                NextPage()
            End Sub,
            Sub()
                stillOnPage3 = _pages(2).Visible AndAlso _pages(2).PageParent IsNot Nothing
                Click(_wizard, "btnCancel")
            End Sub)

        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(12.0, shownAfterBack)
        Assert.Equal(2, MessageBoxes)
        Assert.True(stillOnPage2)
        Assert.True(stillOnPage3)
        Assert.Equal(8000.0F, Project.SharedInstance.BuildingDimensions.ApexHeight_mm)
        ' The wizard gives its pages back when it closes.
        Assert.Null(_page2.PageParent)
    End Sub

End Class

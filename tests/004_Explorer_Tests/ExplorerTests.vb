Imports System.IO
Imports System.Linq
Imports System.Drawing.Printing
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Reports

''' <summary>
''' The main window's jobs, each test in a process of its own (see ExplorerProcess), behind the
''' licence check (see ExplorerWindow).
''' </summary>
Public Class ExplorerTests

    ''' <summary>
    ''' Ctrl+N installs a fresh project and shows the wizard with it; finished, the tree and the
    ''' three views show the new building. Ctrl+S asks for a name and saves it, and the recent
    ''' list opens it again.
    ''' </summary>
    <Fact>
    Public Sub NewSaveAndOpenRebuildTheTreeAndViewsAndKeepTheRecentList()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = ExplorerWindow.Open()
        Dim before As Project = Project.SharedInstance
        WhenShown(Of WizardContainer)(Sub(wizard)
                                          Assert.NotSame(before, Project.SharedInstance)
                                          FillProject(Project.SharedInstance)
                                          wizard.DialogResult = DialogResult.OK
                                      End Sub)
        Shortcut(explorer, Keys.Control Or Keys.N)
        Assert.Equal("New Project - Multibeam Design Software - Whole Roof Design", explorer.Text)
        Assert.Equal(3, Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 1").Nodes.Count - 1)
        Assert.True(View(explorer, "_planViewForm").SurfaceVisible)

        Dim projectPath As String = Path.Combine(Application.StartupPath, "Saved Barn.tkp")
        File.Delete(projectPath)
        WhenAskedForAFile(projectPath)
        Shortcut(explorer, Keys.Control Or Keys.S)
        Assert.True(File.Exists(projectPath))
        Assert.Contains(projectPath, File.ReadAllText(Path.Combine(Application.StartupPath, "Projects.xml")))

        Project.SharedInstance = New Project()
        Command(explorer, "InitializeOpenProjectToolBarButtonContextMenu")
        Dim recent As ContextMenu = CType(Field(explorer, "tbr"), ToolBar).Buttons(1).DropDownMenu
        recent.MenuItems.Cast(Of MenuItem)().First(Function(item) item.Text = projectPath).PerformClick()
        Assert.Equal("J-4711", Project.SharedInstance.JobNumber)
        Assert.Equal("Saved Barn.tkp - Multibeam Design Software - Whole Roof Design", explorer.Text)
        Assert.Equal(3, Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 1").Nodes.Count - 1)
    End Sub

    ''' <summary>
    ''' Import asks for the imported purlin settings, builds the project from the exchange file and
    ''' lists the file; Export writes the project back over the file it came from. An import whose
    ''' purlin settings are cancelled keeps the open project, and a missing file is reported and
    ''' imports nothing.
    ''' </summary>
    <Fact>
    Public Sub ImportAndExportThePortalFrameExchangeFile()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = ExplorerWindow.Open()
        Dim transferPath As String = Path.Combine(Application.StartupPath, "TestData", "PortalFrame.xml")
        Dim asked As Boolean
        WhenShown(Of ImportedPurlinSettings)(Sub(dialog)
                                                 asked = True
                                                 CType(dialog.Controls("cboPurlinDistanceFrom"), ComboBox).Text = "Eaves to Apex"
                                                 Press(dialog, "btnOK")
                                             End Sub)
        WhenAskedForAFile(transferPath)
        Shortcut(explorer, Keys.Control Or Keys.I)
        Assert.True(asked)
        Assert.Equal("J100", Project.SharedInstance.JobNumber)
        Assert.Equal(2, Node(explorer, "Purlins", "Frame 1", "Bays Along the Building").Nodes.Count)
        Assert.Contains(transferPath, File.ReadAllText(Path.Combine(Application.StartupPath, "PortalTransfers.xml")))

        Dim exportPath As String = Path.Combine(Application.StartupPath, "Exported Frame.xml")
        File.Delete(exportPath)
        Command(explorer, "ExportProject", exportPath)
        Assert.Contains("<JobNumber>J100</JobNumber>", File.ReadAllText(exportPath))
        Assert.Equal(exportPath, Project.SharedInstance.PortalTransferPath)

        WhenShown(Of ImportedPurlinSettings)(Sub(dialog) Press(dialog, "btnCancel"))
        Command(explorer, "ImportProject", transferPath)
        Assert.Equal(exportPath, Project.SharedInstance.PortalTransferPath)

        Dim message As String = Nothing
        WhenShown(Of Form)(Sub(box)
                               message = CStr(Field(box, "msgbox_text"))
                               box.Close()
                           End Sub, "MessageBoxForm")
        Command(explorer, "ImportProject", Path.Combine(Application.StartupPath, "TestData", "Missing.xml"))
        Assert.Equal("Cannot proceed - the selected import file is missing", message)
        Assert.Equal(exportPath, Project.SharedInstance.PortalTransferPath)
    End Sub

    ''' <summary>
    ''' Print preview (Ctrl+V), print (Ctrl+P) and printer setup (Ctrl+U) work on the report of the
    ''' selected node, here the snow report of case 1; Preview Drawing shows the plan view's
    ''' drawing and Export Drawing writes it as a DXF file.
    ''' </summary>
    <Fact>
    Public Sub PrintsTheSelectedNodesReportAndThePlanDrawing()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Tree(explorer).SelectedNode = Node(explorer, "Snow Loads", "Case 1")
        Dim previewed As Object = Nothing
        WhenShown(Of PrintPreviewDialog)(Sub(dialog)
                                             previewed = dialog.Document
                                             dialog.Close()
                                         End Sub)
        Shortcut(explorer, Keys.Control Or Keys.V)
        Assert.Equal(1, Assert.IsType(Of SnowReport)(previewed).CaseNumber)

        Dim pagesPrinted As Integer
        AddHandler CType(previewed, PrintDocument).PrintPage, Sub(sender, e) pagesPrinted += 1
        WhenShown(Of Form)(Sub(dialog) dialog.AcceptButton.PerformClick(), "DialogForm")
        Shortcut(explorer, Keys.Control Or Keys.P)
        Assert.True(pagesPrinted > 0)

        WhenShown(Of Form)(Sub(dialog) dialog.AcceptButton.PerformClick(), "DialogForm")
        Shortcut(explorer, Keys.Control Or Keys.U)
        Assert.Equal("Print (Ctrl+P) [" & CType(previewed, PrintDocument).PrinterSettings.PrinterName & "]", CType(Field(explorer, "tbr"), ToolBar).Buttons(7).ToolTipText)

        WhenShown(Of PrintPreviewDialog)(Sub(dialog)
                                             previewed = dialog.Document
                                             dialog.Close()
                                         End Sub)
        Command(explorer, "PreviewDrawing")
        Assert.IsType(Of PlanViewDrawingReport)(previewed)

        Dim drawingPath As String = Path.Combine(Application.StartupPath, "Plan.dxf")
        File.Delete(drawingPath)
        WhenAskedForAFile(drawingPath)
        Command(explorer, "ExportDrawing")
        Assert.Contains("ENTITIES", File.ReadAllText(drawingPath))
    End Sub

    ''' <summary>
    ''' Output to Word (Ctrl+W) and to a Word document (Ctrl+D) fill the report of the selected node
    ''' into its template in Word (here the stand-in); the document is saved under the name given.
    ''' The bay dimensions go to Word as their table.
    ''' </summary>
    <Fact>
    Public Sub OutputsTheSelectedNodesReportToWord()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Tree(explorer).SelectedNode = Node(explorer, "Building Dimensions")
        Shortcut(explorer, Keys.Control Or Keys.W)

        Dim documentPath As String = Path.Combine(Application.StartupPath, "Building.doc")
        File.Delete(documentPath)
        WhenAskedForAFile(documentPath)
        Shortcut(explorer, Keys.Control Or Keys.D)
        Assert.Contains("J-4711", File.ReadAllText(documentPath))

        Tree(explorer).SelectedNode = Node(explorer, "Bay Dimensions")
        Dim bays As Bays = Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AlongTheBuildingBays
        Dim bayDocumentPath As String = Path.Combine(Application.StartupPath, "Bays.doc")
        File.Delete(bayDocumentPath)
        WhenAskedForAFile(bayDocumentPath)
        Shortcut(explorer, Keys.Control Or Keys.D)
        Assert.Contains("2" & vbTab & bays(1).BaySize_mm & vbTab & bays(1).RunningDimensionFormattedText, File.ReadAllText(bayDocumentPath))
    End Sub

    ''' <summary>
    ''' Design Calculations (Ctrl+C, enabled while the design is dirty) and Design Optimisation
    ''' (Ctrl+M) design every purlin, redraw the purlins with their sections and report on the
    ''' status bar. Automatic Calculations toggles from the tree's menu and is kept in the user
    ''' settings when the window closes.
    ''' </summary>
    <Fact>
    Public Sub DesignsThePurlinsAndKeepsAutomaticCalculations()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Dim toolbar As ToolBar = CType(Field(explorer, "tbr"), ToolBar)
        Assert.True(toolbar.Buttons(20).Enabled)
        Shortcut(explorer, Keys.Control Or Keys.C)
        Assert.False(toolbar.Buttons(20).Enabled)
        Assert.Equal("Update complete", CType(Field(explorer, "stb"), StatusBar).Text)
        Dim purlin As BayPurlin = CType(ItemOf(Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 1", "Purlin Run 1")), BayPurlin)
        Assert.NotEqual("", purlin.SelectedSectionName)
        Assert.Equal(purlin.SelectedSectionName, CType(View(explorer, "_planViewForm").FindAnyObjectWithTag(purlin), MultibeamGraphic).SectionName)

        Shortcut(explorer, Keys.Control Or Keys.M)
        Assert.Equal(1000, CType(Field(explorer, "pbr"), ProgressBar).Value)

        MenuCommand(explorer, "Automatic Calculations", "Purlins")
        Assert.True(explorer.AutomaticDesignCalculations)
        explorer.Close()
        Assert.Contains("<setting name=""AutomaticDesignCalculations"" value=""True"" />", File.ReadAllText(SettingsPath))
    End Sub

    ''' <summary>
    ''' A purlin's node selects its graphic in the plan and along views; a graphic selected in a
    ''' view, or a row in the purlin grid, selects its node; a purlin moved in the plan view moves
    ''' its run in the project, in every bay.
    ''' </summary>
    <Fact>
    Public Sub KeepsTheSelectionInStepAndMovesAPurlinFromThePlan()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Dim bayNode As TreeNode = Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 1")
        Dim first As BayPurlin = CType(ItemOf(bayNode.Nodes(1)), BayPurlin)
        Dim second As BayPurlin = CType(ItemOf(bayNode.Nodes(2)), BayPurlin)
        Dim plan As ViewFormBase = View(explorer, "_planViewForm")
        Tree(explorer).SelectedNode = bayNode.Nodes(1)
        Assert.Same(first, plan.SelectedObject.Tag)
        Assert.Same(first, View(explorer, "_alongViewForm").SelectedObject.Tag)

        plan.SelectedObject = plan.FindAnyObjectWithTag(second)
        Assert.Same(second, ItemOf(Tree(explorer).SelectedNode))
        CType(Field(explorer, "_bayPurlinsGridForm"), BayPurlinsGrid).SelectedBayPurlin = first
        Assert.Same(first, ItemOf(Tree(explorer).SelectedNode))

        Dim distance_mm As Double = first.DistanceFrom_mm
        plan.SelectedObject = plan.FindAnyObjectWithTag(first)
        CType(Field(plan.DesignView, "dsu"), DesignSurface).MoveObjects(0, -500)
        Assert.NotEqual(distance_mm, first.DistanceFrom_mm)
        Dim sameRun As BayPurlin = CType(ItemOf(Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 2").Nodes(1)), BayPurlin)
        Assert.Equal(first.DistanceFrom_mm, sameRun.DistanceFrom_mm)
    End Sub

    ''' <summary>
    ''' The tree's menu: Edit opens a topic's page and, accepted, rebuilds the purlin tree; Add
    ''' Purlin Run adds a run through the purlin run dialog (which stays open for the next run until
    ''' closed) and Delete Purlin Run takes it out of every bay; Purlin Properties shows the run's
    ''' properties; Add and Delete Snow Load Case add a case through its page and remove it.
    ''' </summary>
    <Fact>
    Public Sub RunsTheTreesMenuCommands()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Dim frameNode As TreeNode = Node(explorer, "Purlins", "Frame 1")
        WhenShown(Of PageContainer)(Sub(container) Press(container, "btnOK"))
        MenuCommand(explorer, "Edit", "Bay Dimensions")
        Assert.NotSame(frameNode, Node(explorer, "Purlins", "Frame 1"))

        Dim bay() As String = {"Purlins", "Frame 1", "Bays Along the Building", "Bay 1"}
        WhenShown(Of AddPurlinRun)(Sub(dialog)
                                       CType(Field(dialog, "txtDistance_mm"), Control).Text = "7000"
                                       Press(dialog, "btnOK")
                                       Press(dialog, "btnCancel")
                                   End Sub)
        MenuCommand(explorer, "Add Purlin Run", bay.Concat({"Add a New Purlin Run"}).ToArray())
        Assert.Equal("Purlin Run 4", Node(explorer, bay).LastNode.Text)
        Assert.Equal(7000, CType(ItemOf(Node(explorer, bay).LastNode), BayPurlin).DistanceFrom_mm)
        MenuCommand(explorer, "Delete Purlin Run", bay.Concat({"Purlin Run 4"}).ToArray())
        Assert.Equal("Purlin Run 3", Node(explorer, bay).LastNode.Text)
        Assert.Equal("Bay 1", Tree(explorer).SelectedNode.Text)

        MenuCommand(explorer, "Purlin Properties", bay.Concat({"Purlin Run 1"}).ToArray())
        Assert.True(CType(Field(explorer, "_bayPurlinPropertiesForm"), BayPurlinPropertiesForm).Visible)

        WhenShown(Of PageContainer)(Sub(container)
                                        For Each dimension As String In {"txtB1", "txtB2", "txtB3"}
                                            CType(Field(Field(explorer, "_snowLoadCasePage"), dimension), Control).Text = "10000"
                                        Next
                                        Press(container, "btnOK")
                                    End Sub)
        MenuCommand(explorer, "Add Snow Load Case", "Snow Loads", "Add a New Snow Load Case")
        Assert.Equal("Case 2", Tree(explorer).SelectedNode.Text)
        MenuCommand(explorer, "Delete Snow Load Case", "Snow Loads", "Case 2")
        Assert.Equal(1, Project.SharedInstance.SnowLoadCases.Count)
        Assert.Equal("Snow Loads", Tree(explorer).SelectedNode.Text)
    End Sub

    ''' <summary>
    ''' View Snow Load Zones, from the tree's menu while the plan view shows, hides the snow drifts
    ''' in the plan and shows them again.
    ''' </summary>
    <Fact>
    Public Sub ViewSnowLoadZonesTogglesTheDriftsInThePlan()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Dim drift As GraphicObject = View(explorer, "_planViewForm").FindAnyObjectWithTag(Project.SharedInstance.SnowLoadCases(0))
        Assert.True(drift.Visible)
        MenuCommand(explorer, "View Snow Load Zones", "Snow Loads")
        Assert.False(drift.Visible)
        MenuCommand(explorer, "View Snow Load Zones", "Snow Loads")
        Assert.True(drift.Visible)
    End Sub

    ''' <summary>
    ''' The plan view's mouse: a click on empty plan area clears the other views' selection; with
    ''' Snow Loads selected, a drift dragged where it is drawn moves its case's drift with it.
    ''' </summary>
    <Fact>
    Public Sub ClicksOnEmptyPlanAndDragsASnowDrift()
        If Not InOwnProcess(GetType(ExplorerTests)) Then Return
        Dim explorer As ProjectExplorer = OpenWithProject()
        Dim plan As ViewFormBase = View(explorer, "_planViewForm")
        Dim surface As DesignSurface = CType(Field(plan.DesignView, "dsu"), DesignSurface)
        Tree(explorer).SelectedNode = Node(explorer, "Purlins", "Frame 1", "Bays Along the Building", "Bay 1").Nodes(1)
        Assert.NotNull(View(explorer, "_alongViewForm").SelectedObject)
        Mouse(surface, New PointF(1, 1))
        Assert.Null(View(explorer, "_alongViewForm").SelectedObject)

        Tree(explorer).SelectedNode = Node(explorer, "Snow Loads")
        Dim snowCase As SnowLoadCase = Project.SharedInstance.SnowLoadCases(0)
        Dim origin As Evriria.Drawing.Point3D = snowCase.Drift1_Origin_mm
        Dim drift As RectangleF = plan.FindAnyObjectWithTag(snowCase).ObjectBounds()
        Dim press As New PointF(drift.X + drift.Width / 2, drift.Y + drift.Height / 2)
        Mouse(surface, press, New PointF(press.X + 500, press.Y), New PointF(press.X + 1000, press.Y))
        Assert.Equal(origin.X + 1000, snowCase.Drift1_Origin_mm.X, 2 / surface.Zoom)
        Assert.Equal(origin.Y, snowCase.Drift1_Origin_mm.Y, 2 / surface.Zoom)
    End Sub

End Class

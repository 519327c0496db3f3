Imports System.IO
Imports System.Linq
Imports Evriria.Solrorel.Design.Projects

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

End Class

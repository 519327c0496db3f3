Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Builds the main window as the program does but without its first activation, which runs
''' Form_Loaded and with it the licence check; the tests begin behind that check. Open does what
''' Form_Loaded does ahead of the check (the views into their tab pages, the wizard pages); the
''' tests then give the window's commands as its tool bar, shortcuts and menus do. Modal dialogs
''' are answered by WhenShown, from a timer that runs inside the dialog's message loop.
''' </summary>
Friend Module ExplorerWindow

    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Friend Function Open() As ProjectExplorer
        File.Delete(SettingsPath)
        Dim explorer As New ProjectExplorer()
        ' The window, its controls and its grids get their handles as when shown, though the window
        ' stays hidden and so is never activated: the tree then raises its selection events, the
        ' grids take a current row and Close raises the window's closing events.
        For Each part As Control In {explorer, CType(Field(explorer, "_bayPurlinsGridForm"), Control), CType(Field(explorer, "_snowLoadCasesGridForm"), Control)}
            CreateHandles(part)
        Next
        Dim views() As String = {"_planViewForm", "_alongViewForm", "_acrossViewForm"}
        For index As Integer = 0 To 2
            CType(Field(explorer, views(index)), Evriria.Windows.Forms.ChildFormBase).Show(CType(Field(explorer, "_tabPage" & (index + 1)), Control))
        Next
        For Each page As FieldInfo In GetType(ProjectExplorer).GetFields(Hidden)
            If GetType(WizardPageFormBase).IsAssignableFrom(page.FieldType) Then page.SetValue(explorer, Activator.CreateInstance(page.FieldType))
        Next
        Return explorer
    End Function

    Private Sub CreateHandles(ByVal part As Control)
        Dim partHandle As IntPtr = part.Handle
        For Each child As Control In part.Controls
            CreateHandles(child)
        Next
    End Sub

    ''' <summary>
    ''' The user settings file beside the executable; each test begins without one.
    ''' </summary>
    Friend ReadOnly Property SettingsPath As String = Path.Combine(Application.StartupPath, Process.GetCurrentProcess().ProcessName & ".exe.config." & Environment.UserName)

    ''' <summary>
    ''' One of the window's own fields; a WithEvents field is read through its property.
    ''' </summary>
    Friend Function Field(ByVal owner As Object, ByVal name As String) As Object
        Dim withEventsField As PropertyInfo = owner.GetType().GetProperty(name, Hidden)
        If withEventsField IsNot Nothing Then Return withEventsField.GetValue(owner)
        Return owner.GetType().GetField(name, Hidden).GetValue(owner)
    End Function

    Friend Function Tree(ByVal explorer As ProjectExplorer) As TreeView
        Return CType(Field(explorer, "tvw"), TreeView)
    End Function

    Friend Function View(ByVal explorer As ProjectExplorer, ByVal name As String) As ViewFormBase
        Return CType(Field(explorer, name), ViewFormBase)
    End Function

    ''' <summary>
    ''' Calls one of the window's own (private) methods.
    ''' </summary>
    Friend Function Command(ByVal explorer As ProjectExplorer, ByVal name As String, ParamArray args() As Object) As Object
        Dim types() As Type = Array.ConvertAll(args, Function(a) a.GetType())
        Return GetType(ProjectExplorer).GetMethod(name, Hidden, Nothing, types, Nothing).Invoke(explorer, args)
    End Function

    ''' <summary>
    ''' A key pressed in the window, as ProcessCmdKey receives it.
    ''' </summary>
    Friend Sub Shortcut(ByVal explorer As ProjectExplorer, ByVal keys As Keys)
        GetType(ProjectExplorer).GetMethod("ProcessCmdKey", Hidden).Invoke(explorer, New Object() {New Message(), keys})
    End Sub

    ''' <summary>
    ''' A command of the tree's context menu on the node at the path of captions.
    ''' </summary>
    Friend Sub MenuCommand(ByVal explorer As ProjectExplorer, ByVal caption As String, ParamArray nodePath() As String)
        Tree(explorer).SelectedNode = Node(explorer, nodePath)
        GetType(ProjectExplorer).GetMethod("TreeViewContextMenu_Click", Hidden).Invoke(explorer, New Object() {New MenuItem(caption), EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The mouse on a view's surface at points in drawing units: over the first, pressed, moved
    ''' with the button down through the others and released at the last.
    ''' </summary>
    Friend Sub Mouse(ByVal surface As Evriria.Solrorel.Design.Controls.DesignSurface, ParamArray drawingPoints() As PointF)
        Dim client() As Point = Array.ConvertAll(drawingPoints, Function(p) Point.Round(New PointF(p.X * surface.Zoom + surface.AutoScrollPosition.X, p.Y * surface.Zoom + surface.AutoScrollPosition.Y)))
        Dim raise As Action(Of String, MouseButtons, Point) = Sub(name, button, at) GetType(Control).GetMethod(name, Hidden).Invoke(surface, New Object() {New MouseEventArgs(button, 1, at.X, at.Y, 0)})
        raise("OnMouseMove", MouseButtons.None, client(0))
        raise("OnMouseDown", MouseButtons.Left, client(0))
        For Each moved As Point In client.Skip(1)
            raise("OnMouseMove", MouseButtons.Left, moved)
        Next
        raise("OnMouseUp", MouseButtons.Left, client.Last())
    End Sub

    Friend Function Node(ByVal explorer As ProjectExplorer, ParamArray nodePath() As String) As TreeNode
        Dim nodes As TreeNodeCollection = Tree(explorer).Nodes
        Dim found As TreeNode = Nothing
        For Each caption As String In nodePath
            found = nodes.Cast(Of TreeNode)().First(Function(n) n.Text = caption)
            nodes = found.Nodes
        Next
        Return found
    End Function

    Friend Function ItemOf(ByVal node As TreeNode) As Object
        Return CType(node.Tag, ToolkitOption).ItemObject
    End Function

    ''' <summary>
    ''' Clicks a button of a dialog, found by its name.
    ''' </summary>
    Friend Sub Press(ByVal dialog As Form, ByVal buttonName As String)
        CType(dialog.GetType().GetProperty(buttonName, Hidden).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The next time a form of type T opens (a type name for the forms of Windows Forms' own
    ''' dialogs), answer does what the user would; it runs after the timer's tick, so a dialog it
    ''' opens in turn can be answered by another WhenShown.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T), Optional ByVal typeName As String = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       If TypeOf open Is T AndAlso open.Visible AndAlso (typeName Is Nothing OrElse open.GetType().Name = typeName) Then
                                           timer.Stop()
                                           open.BeginInvoke(New Action(Sub() Answered(answer, CType(open, T))))
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' An answer that fails is reported in the test's output, and the dialog stays open until the
    ''' test's process is ended.
    ''' </summary>
    Private Sub Answered(Of T As Form)(ByVal answer As Action(Of T), ByVal dialog As T)
        Try
            answer(dialog)
        Catch ex As Exception
            Console.WriteLine("The answer to " & dialog.GetType().Name & " failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Types a file name into the open or save dialog and accepts it.
    ''' </summary>
    Friend Sub WhenAskedForAFile(ByVal fileName As String)
        WhenShown(Of Form)(Sub(dialog)
                               dialog.Controls.Cast(Of Control)().Last(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*.")).Text = fileName
                               dialog.AcceptButton.PerformClick()
                           End Sub, "DialogForm")
    End Sub

    ''' <summary>
    ''' A project as the wizard leaves it: a duo pitched building of one frame with two bays
    ''' along it, default load factors and combinations, the site given to the wind component
    ''' and the wind calculated, three purlin runs from the first bay, and one snow drift case.
    ''' </summary>
    Friend Sub FillProject(ByVal prj As Project)
        prj.JobNumber = "J-4711"
        prj.LoadFactors.SetDefaults()
        prj.LoadCombinations.SetDefaults()
        With prj.GeneralLoads
            .UnfactoredDeadLoad_kNm2 = 0.3
            .UnfactoredServiceLoad_kNm2 = 0.1
            .UnfactoredSuperimposedLoad_kNm2 = 0.6
        End With
        With prj.BuildingDimensions
            .RoofType = BuildingDimensions.RoofTypes.DuoPitched
            .Face1RoofPitch_degrees = 10
            .Face3RoofPitch_degrees = 10
            .NumberOfFrames = 1
            .LengthOfFaces1And3_mm = 12000
            .LengthOfFaces2And4_mm = 20000
            .ApexHeight_mm = 8000
            .WallHeight_mm = 6000
            .RoofDiagonalDimension_a_mm = 24000
            .InternalVolumeOfBuilding_m3 = 1700
            .UpdateFrames()
            .BuildingBays.NumberOfBaysAlongTheBuilding = 2
            .BuildingBays.UpdateBaysAlongTheBuilding()
            .UpdateAndDuplicateGeneralBays()
            .UpdateBaySupports()
        End With
        Dim component As Object = BreApps.SharedInstance.BreVeControl
        component.SiteAltitude = 50
        component.BSVb = 22
        prj.DynamicPressures.Calculate()
        prj.ExternalPressureCoefficients.Calculate()
        prj.InternalPressureCoefficients.Calculate()
        prj.OverallAppliedWindLoads.Calculate()
        Dim bays As Bays = prj.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AlongTheBuildingBays
        For distance_mm As Integer = 2000 To 6000 Step 2000
            bays.AddPurlinRun(bays(0).BayPurlins, BayPurlin.SystemTypes.SingleSpanLengths, 2, BayPurlin.SpanTypes.SingleSpan, BayPurlin.BayPositions.LeftHand, _
                              BayPurlin.DistanceFromTypes.EavesToApexOnSlope, distance_mm, False, 0, 180, 150, False)
        Next
        prj.SnowLoadCases.BasicSnowLoad_Sb_kNm2 = 0.6
        Dim snowCase As New SnowLoadCase(prj.SnowLoadCases)
        prj.SnowLoadCases.Add(snowCase)
        snowCase.DriftScenario = SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
        snowCase.HorizontalDimension_b1_mm = 10000
        snowCase.ObstructionVerticalHeights_ho1_mm = 1200
    End Sub

    ''' <summary>
    ''' The window with the test project saved beside the executable and opened, as from the
    ''' recent list.
    ''' </summary>
    Friend Function OpenWithProject() As ProjectExplorer
        Dim explorer As ProjectExplorer = Open()
        Project.SharedInstance = New Project()
        FillProject(Project.SharedInstance)
        Dim projectPath As String = Path.Combine(Application.StartupPath, "Test Barn.tkp")
        Project.SharedInstance.Save(projectPath)
        Command(explorer, "OpenProject", projectPath)
        Return explorer
    End Function

End Module

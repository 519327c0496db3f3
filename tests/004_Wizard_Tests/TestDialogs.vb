Imports System.IO

''' <summary>
''' Drives the program's modal dialogs as a user would: a timer on the test's thread runs one step
''' per tick while the dialog is up, and a second one closes any message box a step raises,
''' counting them. Projects are built the way the explorer starts them.
''' </summary>
Friend Module TestDialogs

    Friend MessageBoxes As Integer

    Friend Function Drive(ByVal show As Func(Of DialogResult), ByVal ParamArray steps() As Action) As DialogResult
        ' A timer does not tick again while its own Tick runs, so the closer keeps closing the
        ' message boxes that a step has opened and waits on.
        Dim stepper As New Timer With {.Interval = 30}
        Dim closer As New Timer With {.Interval = 30}
        Dim index As Integer = 0
        MessageBoxes = 0
        ' An exception in a step or in the program's handlers closes the forms opened since, so
        ' the dialog returns, and the test fails with it.
        Dim before() As Form = Application.OpenForms.Cast(Of Form)().ToArray()
        Dim failure As Exception = Nothing
        Dim fail As Action(Of Exception) =
            Sub(ex)
                If failure Is Nothing Then failure = ex
                For Each opened As Form In Application.OpenForms.Cast(Of Form)().Except(before).Reverse().ToArray()
                    opened.Close()
                Next
            End Sub
        Dim onException As Threading.ThreadExceptionEventHandler = Sub(sender, e) fail(e.Exception)
        AddHandler closer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                    MessageBoxes += 1
                    box.Close()
                Next
            End Sub
        AddHandler stepper.Tick,
            Sub()
                If index >= steps.Length Then Return
                index += 1
                Try
                    steps(index - 1)()
                Catch ex As Exception
                    fail(ex)
                End Try
            End Sub
        AddHandler Application.ThreadException, onException
        closer.Start()
        stepper.Start()
        Try
            Dim result As DialogResult = show()
            If failure IsNot Nothing Then Throw New Exception("In the dialog: " & failure.ToString(), failure)
            Return result
        Finally
            RemoveHandler Application.ThreadException, onException
            stepper.Dispose()
            closer.Dispose()
        End Try
    End Function

    Friend Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Friend Sub Type(ByVal parent As Control, ByVal name As String, ByVal text As String)
        Find(Of Control)(parent, name).Text = text
    End Sub

    Friend Sub Click(ByVal parent As Control, ByVal name As String)
        Find(Of Button)(parent, name).PerformClick()
    End Sub

    Private _sectionsImported As Boolean

    ''' <summary>
    ''' The catalogue beside the tests, read once (a second import would add its sections again),
    ''' for the tests without the main window, which reads it itself.
    ''' </summary>
    Friend Function ImportSections() As Boolean
        If _sectionsImported Then Return True
        _sectionsImported = True
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Evriria.Solrorel.Sections.Sections.SharedInstance.Import(Path.Combine(folder, "Sections.xml"), "", Path.Combine(folder, "WindUpliftLookUp.xml"), "")
        Return True
    End Function

    ''' <summary>
    ''' A fresh shared project as ProjectExplorer.NewProject starts it, once the pages exist.
    ''' </summary>
    Friend Function NewProject() As Project
        Project.SharedInstance = New Project()
        Project.SharedInstance.LoadFactors.SetDefaults()
        Project.SharedInstance.LoadCombinations.SetDefaults()
        Return Project.SharedInstance
    End Function

    ''' <summary>
    ''' A fresh project with a 30 m by 20 m duo-pitched building of one frame and four bays along,
    ''' as the wizard leaves it, with one purlin run over the first two bays.
    ''' </summary>
    Friend Function NewBuilding() As Project
        Dim prj As Project = NewProject()
        With prj.BuildingDimensions
            .RoofType = BuildingDimensions.RoofTypes.DuoPitched
            .Face1RoofPitch_degrees = 10
            .Face3RoofPitch_degrees = 10
            .LengthOfFaces1And3_mm = 30000
            .LengthOfFaces2And4_mm = 20000
            .ApexHeight_mm = 8000
            .WallHeight_mm = 6000
            .UpdateFrames()
            .BuildingBays.NumberOfBaysAlongTheBuilding = 4
            .BuildingBays.UpdateBaysAlongTheBuilding()
            .UpdateAndDuplicateGeneralBays()
            .UpdateBaySupports()
        End With
        Dim bays As Bays = FirstBays()
        bays.AddPurlinRun(bays(0).BayPurlins, BayPurlin.SystemTypes.DoubleSpanSleeved, 2, BayPurlin.SpanTypes.DoubleSpan, BayPurlin.BayPositions.LeftHand,
                          BayPurlin.DistanceFromTypes.EavesToApexOnSlope, 1500, True, 235, 180, 150, False)
        Return prj
    End Function

    Friend Function FirstBays() As Bays
        Return Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AlongTheBuildingBays
    End Function

    ''' <summary>
    ''' Fills the building dimensions page with a 30 m by 20 m duo-pitched building.
    ''' </summary>
    Friend Sub EnterDuoBuilding(ByVal page As BuildingProjectWizardPage2)
        Type(page, "cmbRoofType", "Duo Pitched Roof")
        Type(page, "txtFace1RoofPitch", "10")
        Type(page, "txtFace3RoofPitch", "12")
        Type(page, "txtFace13Length", "30000")
        Type(page, "txtFace24Length", "20000")
        Type(page, "txtApexHeight", "8000")
        Type(page, "txtDiagonalDimension", "36000")
        Type(page, "txtWallHeight", "6000")
        Type(page, "txtGableHeight", "2000")
    End Sub

End Module

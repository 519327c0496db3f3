Imports System.IO
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects

' The reports read Project.SharedInstance and the wind component is shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The project the reports are given, built once as the part 008 tests build theirs: a new
''' Project in Project.SharedInstance with default load factors and combinations, a duo pitched
''' building of two frames with three bays along each, the site given to the wind component and
''' every wind calculation run, purlin runs designed in every bay, and one snow drift case.
''' </summary>
Friend Module TestProject
    Friend Const JobNumber As String = "J-4711"
    Friend Const Title As String = "Test Barn"

    Private _project As Project

    Friend Function ReportProject() As Project
        If _project Is Nothing Then _project = NewProject()
        Project.SharedInstance = _project
        Return _project
    End Function

    Private Function NewProject() As Project
        Dim folder As String = Path.GetDirectoryName(GetType(TestView).Assembly.Location)
        Evriria.Solrorel.Sections.Sections.SharedInstance.Import(Path.Combine(folder, "Sections.xml"), "", Path.Combine(folder, "WindUpliftLookUp.xml"), "")
        Project.SharedInstance = New Project()
        Dim prj As Project = Project.SharedInstance
        prj.JobNumber = JobNumber
        prj.Title = Title
        prj.ProjectPath = Path.Combine(folder, "TestBarn.prj")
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
            .NumberOfFrames = 2
            .LengthOfFaces1And3_mm = 30000
            .LengthOfFaces2And4_mm = 20000
            .ApexHeight_mm = 8000
            .WallHeight_mm = 6000
            .RoofDiagonalDimension_a_mm = 36000
            .InternalVolumeOfBuilding_m3 = 4000
            .UpdateFrames()
            .BuildingBays.NumberOfBaysAlongTheBuilding = 3
            .BuildingBays.UpdateBaysAlongTheBuilding()
            .UpdateAndDuplicateGeneralBays()
            .UpdateBaySupports()
        End With

        Dim component As Object = BreApps.SharedInstance.BreVeControl
        component.SiteAltitude = 50
        component.BSVb = 22
        For sector As Integer = 0 To 11
            component.setToSea(sector, 20)
        Next
        prj.Site.GridReference = "NT 2500 7300 50"
        prj.DynamicPressures.Calculate()
        prj.ExternalPressureCoefficients.Calculate()
        prj.InternalPressureCoefficients.Calculate()
        prj.OverallAppliedWindLoads.Calculate()

        For Each frame As BuildingDimensionsFrame In prj.BuildingDimensions.BuildingDimensionsFrames
            Dim bays As Bays = frame.BuildingBays.AlongTheBuildingBays
            For distance_mm As Integer = 3000 To 9000 Step 3000
                bays.AddPurlinRun(bays(0).BayPurlins, BayPurlin.SystemTypes.SingleSpanLengths, 3, BayPurlin.SpanTypes.SingleSpan, BayPurlin.BayPositions.LeftHand, _
                                  BayPurlin.DistanceFromTypes.EavesToApexOnSlope, distance_mm, False, 0, 180, 150, False)
            Next
        Next
        prj.UpdateBayPurlins(True)

        prj.SnowLoadCases.BasicSnowLoad_Sb_kNm2 = 0.6
        Dim snowCase As New SnowLoadCase(prj.SnowLoadCases)
        prj.SnowLoadCases.Add(snowCase)
        With snowCase
            .DriftScenario = SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
            .HorizontalDimension_b1_mm = 20000
            .HorizontalDimension_b2_mm = 20000
            .ObstructionVerticalHeights_ho1_mm = 1200
        End With
        Return prj
    End Function
End Module

''' <summary>
''' Stands for the program's plan, along and across views (part 004, which the tests cannot
''' reference) with the members the reports reach through CallByName. PopulateView fills the
''' design view it is given with one red block and records the frame or bay it drew.
''' </summary>
Public Class TestView
    Public Property IsPrinting As Boolean
    Public Property HighlightedFrame As Object
    Public Property HighlightedBay As Object
    Public Property SupportsColor As Boolean
    Public Property ViewOverallBuildingDimensionsOverlay As Boolean
    Public Property ViewFrameOverlay As Boolean
    Public Property ViewWindZonesForFace1 As Boolean
    Public Property ViewWindZonesForFace2 As Boolean
    Public Property ViewWindZonesForFace3 As Boolean
    Public Property ViewWindZonesForFace4 As Boolean
    Public Property ViewFrameDimensions As Boolean
    Public Property ViewBayDimensions As Boolean
    Public Property ViewSnowLoadZones As Boolean
    Public Property ViewPurlinConnections As Boolean
    Public Property ViewPurlinStays As Boolean
    Public Property ViewPurlinRestraints As Boolean
    Public Property ViewPurlinLabelsAndKey As Boolean
    Public ReadOnly Property DesignView As New DesignView With {.SurfaceBounds = New Rectangle(0, 0, 1000, 1000)}
    Public ReadOnly Drawn As New List(Of Object)

    Public Sub PopulateView(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame, Optional ByVal bay As Bay = Nothing)
        designView.SurfaceBounds = New Rectangle(0, 0, 1000, 1000)
        designView.Objects.Add(New Block)
        Drawn.Add(If(CObj(bay), frame))
    End Sub

    Private Class Block
        Inherits GraphicObject

        Public Sub New()
            MyBase.New(100, 100, 800, 800, 0)
        End Sub

        Public Overrides Function Path() As Drawing2D.GraphicsPath
            Dim outline As New Drawing2D.GraphicsPath
            outline.AddRectangle(New Rectangle(Position, Size))
            Return outline
        End Function

        Public Overrides Sub Draw(ByVal g As Graphics)
            g.FillRectangle(Brushes.Red, New Rectangle(Position, Size))
        End Sub
    End Class
End Class

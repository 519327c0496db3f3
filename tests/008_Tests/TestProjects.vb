Imports System.IO
Imports Evriria.Solrorel.Design.Projects

' The tests share Project.SharedInstance and the wind components, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds projects for the tests the way the project wizard does: a new Project in
''' Project.SharedInstance with default load factors and combinations, the building dimensions
''' pushed into the frames, bays laid out and bay supports built. The sections catalogue beside the
''' tests is imported once.
''' </summary>
Friend Module TestProjects
    Private _sectionsImported As Boolean

    Friend Sub ImportSections()
        If _sectionsImported Then Return
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Evriria.Solrorel.Sections.Sections.SharedInstance.Import(Path.Combine(folder, "Sections.xml"), "", Path.Combine(folder, "WindUpliftLookUp.xml"), "")
        _sectionsImported = True
    End Sub

    Friend Function NewProject(ByVal roofType As BuildingDimensions.RoofTypes, Optional ByVal numberOfFrames As Integer = 1, Optional ByVal baysAlong As Integer = 4, Optional ByVal baysAcross As Integer = 0) As Project
        ImportSections()
        Project.SharedInstance = New Project()
        Dim prj As Project = Project.SharedInstance
        prj.LoadFactors.SetDefaults()
        prj.LoadCombinations.SetDefaults()
        With prj.BuildingDimensions
            .RoofType = roofType
            .RoofPitch_degrees = 6
            .Face1RoofPitch_degrees = 10
            .Face3RoofPitch_degrees = 10
            .HippedRoofPitch_degrees = 15
            .NumberOfFrames = numberOfFrames
            .LengthOfFaces1And3_mm = 30000
            .LengthOfFaces2And4_mm = 20000
            .ApexHeight_mm = 8000
            .WallHeight_mm = 6000
            .RoofDiagonalDimension_a_mm = 36000
            .InternalVolumeOfBuilding_m3 = 4000
            .UpdateFrames()
            .BuildingBays.NumberOfBaysAlongTheBuilding = baysAlong
            .BuildingBays.UpdateBaysAlongTheBuilding()
            .BuildingBays.NumberOfBaysAcrossTheBuilding = baysAcross
            .BuildingBays.UpdateBaysAcrossTheBuilding()
            .UpdateAndDuplicateGeneralBays()
            .UpdateBaySupports()
        End With
        Return prj
    End Function
End Module

Imports System.IO
Imports Evriria.Solrorel.Design.Projects

Public Class SaveLoadTests
    <Fact>
    Public Sub SavedProjectOpensWithItsValues()
        ' This gives two frames with three bays along. Frame index 1 below is therefore the second
        ' frame, and bay index 2 is its third bay.
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 2, 3)
        prj.JobNumber = "J-42"
        prj.Site.SiteAltitude_m = 123
        Dim bays As Bays = prj.BuildingDimensions.BuildingDimensionsFrames(1).BuildingBays.AlongTheBuildingBays
        ' The run starts in bay 0. The checks after loading expect it to have put a purlin in bay
        ' index 2 at 1500 mm, measured eaves to apex on slope.
        bays.AddPurlinRun(bays(0).BayPurlins, BayPurlin.SystemTypes.SingleSpanLengths, 3, BayPurlin.SpanTypes.SingleSpan, BayPurlin.BayPositions.LeftHand, BayPurlin.DistanceFromTypes.EavesToApexOnSlope, 1500, False, 0, 180, 150, False)
        ' A fresh GUID keeps each run's file apart, and the Finally block deletes the file whether
        ' or not an assertion fails.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "test-project-" & Guid.NewGuid().ToString() & ".xml")
        Try
            prj.Save(path)
            Dim loaded As Project = Project.Load(path)
            Assert.NotSame(prj, loaded)
            ' Load is expected to replace Project.SharedInstance with the loaded project, not to
            ' return a detached copy.
            Assert.Same(loaded, Project.SharedInstance)
            Assert.Equal("J-42", loaded.JobNumber)
            Assert.Equal(123.0F, loaded.Site.SiteAltitude_m)
            Assert.Equal(13, loaded.LoadFactors.Count)
            Dim frame As BuildingDimensionsFrame = loaded.BuildingDimensions.BuildingDimensionsFrames(1)
            Assert.Equal(prj.BuildingDimensions.BuildingDimensionsFrames(1).Origin_mm.Y, frame.Origin_mm.Y)
            Dim purlin As BayPurlin = frame.BuildingBays.AlongTheBuildingBays(2).BayPurlins(0)
            Assert.Equal(1500.0, purlin.DistanceFrom_mm, 1)
            Assert.Equal(2, purlin.BayIndex)
            ' The reloaded purlin must point back to the reloaded frame, not to the frame it was
            ' saved from.
            Assert.Same(frame, purlin.Frame)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub RecentProjectsListSurvivesSaving()
        Dim projects As New Projects
        projects.Add(New ProjectHeader With {.ProjectPath = "a.xml"})
        projects.Add(New ProjectHeader With {.ProjectPath = "b.xml"})
        ' This path repeats. After saving and loading, only two headers are expected, with a.xml
        ' at index 0.
        projects.Add(New ProjectHeader With {.ProjectPath = "a.xml"})
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "test-projects-" & Guid.NewGuid().ToString() & ".xml")
        Try
            projects.Save(path)
            Dim reloaded As New Projects
            reloaded.Load(path)
            Assert.Equal(2, reloaded.Count)
            Assert.Equal("a.xml", reloaded(0).ProjectPath)
        Finally
            File.Delete(path)
        End Try
    End Sub
End Class

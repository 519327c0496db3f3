Imports Evriria.Solrorel.Design.Projects

Public Class SnowTests
    ''' <summary>
    ''' A case of the scenario added to a new duopitch project on a site with some snow.
    ''' </summary>
    Private Shared Function NewCase(ByVal scenario As SnowLoadCase.DriftScenarios) As SnowLoadCase
        ' The defaults give one frame with four bays along. The altitude and the 0.6 kN/m² basic
        ' snow load set here feed the drift figures in the tests.
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched)
        prj.Site.SiteAltitude_m = 100
        prj.SnowLoadCases.BasicSnowLoad_Sb_kNm2 = 0.6
        Dim snowCase As New SnowLoadCase(prj.SnowLoadCases)
        ' The case is built against its parent collection and then added, and the first test
        ' expects it to be numbered 1.
        prj.SnowLoadCases.Add(snowCase)
        snowCase.DriftScenario = scenario
        Return snowCase
    End Function

    <Fact>
    Public Sub DriftLoadFollowsHeightUpToTheShapeLimit()
        With NewCase(SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof)
            .HorizontalDimension_b1_mm = 20000
            .HorizontalDimension_b2_mm = 20000
            .ObstructionVerticalHeights_ho1_mm = 1200
            Assert.Equal(1, .CaseNumber)
            Assert.False(.Drift2Applicable)
            Assert.Equal(6.0, .DriftLength_Ls1_m, 6)
            Assert.Equal(4.0, .ShapeCoefficient_u1, 6)
            ' 2.4 kN/m² is the 4.0 shape coefficient times the 0.6 basic load, and the gradient of
            ' 0.4 is that 2.4 spread over the 6 m drift length.
            Assert.Equal(2.4, .DriftLoad_Sd1_kNm2, 6)
            Assert.Equal(0.4, .Drift1_UnfactoredSnowDriftLoadGradient, 6)
            .ObstructionVerticalHeights_ho1_mm = 2500
            ' Raising the obstruction to 2500 mm gives 3.2 (40 / 12.5), which is below the 4.0 of
            ' the lower height.
            Assert.Equal(40 / 12.5, .ShapeCoefficient_u1, 6)

            ' Changing the scenario on the same case keeps the dimensions already set, and the
            ' valley scenario brings in the second drift.
            .DriftScenario = SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof
            .HorizontalDimension_b3_mm = 5000
            .ObstructionVerticalHeights_ho2_mm = 600
            Assert.True(.Drift2Applicable)
            Assert.Equal(0.25, .ShapeCoefficient_u1, 6)
            Assert.Equal(0.25, .ShapeCoefficient_u2, 6)
            Assert.Equal(3.0, .DriftLength_Ls2_m, 6)
        End With
    End Sub
    ''' <summary>
    ''' A purlin that only the second drift of an obstruction reaches takes that drift's own load,
    ''' falling from its peak by its own gradient.
    ''' </summary>
    <Fact>
    Public Sub APurlinUnderTheSecondDriftTakesTheSecondDriftsLoad()
        Dim snowCase As SnowLoadCase = NewCase(SnowLoadCase.DriftScenarios.SignificantObstructionOnFlatRoof)
        Dim prj As Project = Project.SharedInstance
        With snowCase
            .DriftType = SnowLoadCase.DriftTypes.DriftAcrossBuilding
            .ObstructionVerticalHeights_ho1_mm = 600
            .ObstructionVerticalHeights_ho2_mm = 1200
            ' Drift 1 starts at Y 100000 mm, well beyond the 30 m by 20 m building, which leaves
            ' the purlin to the second drift.
            .Drift1_Origin_mm = New Evriria.Drawing.Point3D(0, 100000, 0)
        End With
        Dim purlin As BayPurlin = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays.AddPurlinRun(
            prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays(0).BayPurlins, BayPurlin.SystemTypes.SingleSpanLengths, 1, BayPurlin.SpanTypes.SingleSpan,
            BayPurlin.BayPositions.LeftHand, BayPurlin.DistanceFromTypes.EavesToApexOnSlope, 2000, False, 0, 180, 150, False)
        ' The cover strip is 1000 mm wide in Y, from 500 to 1500, and runs the full 30 m length.
        Dim cover As New Evriria.Drawing.Polygon2DF(New System.Drawing.PointF(0, 500), New System.Drawing.PointF(0, 1500), New System.Drawing.PointF(30000, 1500), New System.Drawing.PointF(30000, 500))

        Dim load As Double = prj.SnowLoadCases.WorstCase_UnfactoredSnowLoad_kNm2(purlin, cover, BayPurlin.BayPositions.LeftHand)
        ' The expected load is the second drift's peak less one metre of its fall. The 1.0 is in
        ' metres, as Ls2 is.
        Assert.Equal(snowCase.DriftLoad_Sd2_kNm2 * (1 - 1.0 / snowCase.DriftLength_Ls2_m), load, 6)
    End Sub
End Class

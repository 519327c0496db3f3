Imports Evriria.Solrorel.Design.Projects

Public Class SnowTests
    <Fact>
    Public Sub DriftLoadFollowsHeightUpToTheShapeLimit()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched)
        prj.Site.SiteAltitude_m = 100
        prj.SnowLoadCases.BasicSnowLoad_Sb_kNm2 = 0.6
        Dim snowCase As New SnowLoadCase(prj.SnowLoadCases)
        prj.SnowLoadCases.Add(snowCase)
        With snowCase
            .DriftScenario = SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
            .HorizontalDimension_b1_mm = 20000
            .HorizontalDimension_b2_mm = 20000
            .ObstructionVerticalHeights_ho1_mm = 1200
            Assert.Equal(1, .CaseNumber)
            Assert.False(.Drift2Applicable)
            Assert.Equal(6.0, .DriftLength_Ls1_m, 6)
            Assert.Equal(4.0, .ShapeCoefficient_u1, 6)
            Assert.Equal(2.4, .DriftLoad_Sd1_kNm2, 6)
            Assert.Equal(0.4, .Drift1_UnfactoredSnowDriftLoadGradient, 6)
            .ObstructionVerticalHeights_ho1_mm = 2500
            Assert.Equal(40 / 12.5, .ShapeCoefficient_u1, 6)

            .DriftScenario = SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof
            .HorizontalDimension_b3_mm = 5000
            .ObstructionVerticalHeights_ho2_mm = 600
            Assert.True(.Drift2Applicable)
            Assert.Equal(0.25, .ShapeCoefficient_u1, 6)
            Assert.Equal(0.25, .ShapeCoefficient_u2, 6)
            Assert.Equal(3.0, .DriftLength_Ls2_m, 6)
        End With
    End Sub
End Class

Imports Evriria.Solrorel.Design.Projects

Public Class NewProjectTests
    <Fact>
    Public Sub DefaultCombinationsFindTheirDefaultFactors()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched)
        Assert.Equal(13, prj.LoadFactors.Count)
        Assert.Equal(5, prj.LoadCombinations.Count)
        For Each combination As LoadCombination In prj.LoadCombinations
            For Each factor As LoadCombinationFactor In combination.LoadCombinationFactors
                Assert.NotNull(prj.LoadFactors(factor.LoadFactorReference))
            Next
        Next
        Assert.Equal(1.0, prj.LoadCombinations(3).LoadCombinationFactors(1).LoadFactorValue)
        Assert.Equal(LoadFactor.AssociatedLoads.SnowDrift, prj.LoadCombinations(4).LoadCombinationFactors(2).AssociatedLoad)
    End Sub
End Class

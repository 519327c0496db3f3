Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Checks the load data of a new project and how its binding lists add rows. The project must come
''' with 13 load factors and 5 combinations, and every combination factor must resolve by its
''' reference to one of those factors. IBindingList.AddNew, the route a data grid uses for a new
''' row, must append the new item to the end of the list.
''' </summary>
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

    <Fact>
    Public Sub ANewGridRowIsTheCombinationOrFactorAddedToTheList()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched)
        Dim combination As Object = CType(prj.LoadCombinations, System.ComponentModel.IBindingList).AddNew()
        ' Five combinations already exist, so the added one lands at index 5.
        Assert.Same(prj.LoadCombinations(5), combination)
        Dim factors As LoadCombinationFactors = prj.LoadCombinations(0).LoadCombinationFactors
        Dim factor As Object = CType(factors, System.ComponentModel.IBindingList).AddNew()
        Assert.Same(factors(factors.Count - 1), factor)
    End Sub
End Class

Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Builds purlin runs over the along-the-building bays through AddRun, then checks three things:
''' how a run spreads over its bays and is removed, the sections that UpdateBayPurlins picks, and
''' edge cases of those runs. Each run places one purlin in each bay it spans. Those purlins share a
''' StartPurlinID equal to the first purlin's MemberID. The design test shows the chosen section is
''' the lightest one that carries the worst factored downward load: every lighter section, when
''' tried, must fail.
''' </summary>
Public Class PurlinTests
    ''' <summary>
    ''' Only the start bay, system, span count, span type and distance vary between tests. The run
    ''' is always on the left hand, measured from eaves to apex on the slope, and the other
    ''' arguments stay fixed.
    ''' </summary>
    Private Shared Function AddRun(ByVal bays As Bays, ByVal startBay As Integer, ByVal systemType As BayPurlin.SystemTypes, ByVal spans As Integer, ByVal distance_mm As Double, Optional ByVal spanType As BayPurlin.SpanTypes = BayPurlin.SpanTypes.SingleSpan) As BayPurlin
        Return bays.AddPurlinRun(bays(startBay).BayPurlins, systemType, spans, spanType, BayPurlin.BayPositions.LeftHand, _
                                 BayPurlin.DistanceFromTypes.EavesToApexOnSlope, distance_mm, False, 0, 180, 150, False)
    End Function

    <Fact>
    Public Sub PurlinRunSpansItsBaysAndCanBeRemoved()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 1, 5)
        Dim bays As Bays = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays
        Dim first As BayPurlin = AddRun(bays, 1, BayPurlin.SystemTypes.SingleSpanLengths, 3, 2000)
        Assert.NotNull(first)
        ' A three-span run starting at bay 1 covers bays 1 to 3, so bays 0 and 4 stay empty.
        For bayIndex As Integer = 0 To 4
            Assert.Equal(If(bayIndex >= 1 AndAlso bayIndex <= 3, 1, 0), bays(bayIndex).BayPurlins.Count)
        Next
        Dim last As BayPurlin = bays(3).BayPurlins(0)
        Assert.Equal(first.MemberID, last.StartPurlinID)
        Assert.Equal(first.StartCoordinates_mm.Y, last.StartCoordinates_mm.Y, 1)
        Assert.Equal(bays(3).BaySize_mm, last.SpanA_mm, 1)

        ' Exit For leaves the inner loop right after Remove, so enumeration does not go on over a
        ' list it has just changed.
        For Each bay As Bay In bays
            For Each purlin As BayPurlin In bay.BayPurlins
                If purlin.StartPurlinID = first.StartPurlinID Then
                    bay.BayPurlins.Remove(purlin)
                    Exit For
                End If
            Next
        Next
        ' Bay 2 held the middle purlin of the run, so it is empty once every purlin with the run's
        ' StartPurlinID is gone.
        Assert.Equal(0, bays(2).BayPurlins.Count)
        ' A distance of 99000 mm from the eaves makes AddPurlinRun give Nothing rather than a
        ' purlin.
        Assert.Null(AddRun(bays, 0, BayPurlin.SystemTypes.SingleSpanLengths, 1, 99000))
    End Sub

    <Fact>
    Public Sub DesignChoosesTheLightestSectionThatCarriesTheWorstCombination()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 1, 4)
        With prj.GeneralLoads
            .UnfactoredDeadLoad_kNm2 = 0.3
            .UnfactoredServiceLoad_kNm2 = 0.1
            .UnfactoredSuperimposedLoad_kNm2 = 0.6
        End With
        Dim bays As Bays = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays
        ' This adds six four-span runs at 1500, 3000, 4500, 6000, 7500 and 9000 mm, so each bay
        ' holds six purlins.
        For distance_mm As Integer = 1500 To 9000 Step 1500
            AddRun(bays, 0, BayPurlin.SystemTypes.SingleSpanLengths, 4, distance_mm)
        Next
        prj.UpdateBayPurlins(True)

        Dim purlin As BayPurlin = bays(1).BayPurlins(1)
        ' The expected load assumes a 10° slope. Dead load is factored by 1.4, while superimposed
        ' and service loads are factored by 1.6 and scaled by cos 10°. This gives 0.42 + 0.9454 +
        ' 0.1576 ≈ 1.523 kN/m².
        Dim cos As Double = Math.Cos(10 * Math.PI / 180)
        Assert.Equal(1.4 * 0.3 + 1.6 * 0.6 * cos + 1.6 * 0.1 * cos, purlin.WorstCaseAppliedLoadCombination_Factored_Downward_kNm2, 3)
        Assert.Equal(1.4, purlin.CriticalDeadLoadFactor)
        Dim sections As Evriria.Solrorel.Sections.Sections = Evriria.Solrorel.Sections.Sections.SharedInstance
        Assert.NotNull(sections.MultibeamSections(purlin.SelectedSectionName))
        Assert.False(purlin.SectionFailed)
        Assert.True(purlin.UltimateCapacity_Downward_kNm2 >= purlin.WorstCaseAppliedLoadCombination_Factored_Downward_kNm2)
        Dim chosen As String = purlin.SelectedSectionName
        ' The sections are tried lightest first until the chosen one is reached, and each lighter
        ' one must fail. The purlin is left on the last section tried.
        For Each lighter As Evriria.Solrorel.Sections.MultibeamSection In sections.MultibeamSectionsSortedByWeight
            If lighter.SectionReference = chosen Then Exit For
            purlin.SetSectionName(lighter.SectionReference)
            purlin.UpdateSection()
            Assert.True(purlin.SectionFailed)
        Next
    End Sub

    <Fact>
    Public Sub DesignOfARunInABuildingOfOneBayGivesItASection()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 1, 1)
        Dim bays As Bays = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays
        Dim purlin As BayPurlin = AddRun(bays, 0, BayPurlin.SystemTypes.SingleSpanLengths, 1, 2000)
        prj.UpdateBayPurlins(True)
        Assert.NotNull(Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections(purlin.SelectedSectionName))
    End Sub

    <Fact>
    Public Sub DesignOfAHeavyEndBayRunStartingPastTheFirstBayGivesItsPurlinsSections()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 1, 5)
        Dim bays As Bays = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays
        ' Starting at bay 2 with three spans, the run ends in bay 4, the last of the five bays.
        AddRun(bays, 2, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths, 3, 2000)
        prj.UpdateBayPurlins(True)
        For bayIndex As Integer = 2 To 4
            Assert.NotNull(Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections(bays(bayIndex).BayPurlins(0).SelectedSectionName))
        Next
    End Sub

    <Fact>
    Public Sub DesignOfAHeavyEndBayDoubleSpanRunEndingInASingleSpanGivesItsPurlinsSections()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 1, 5)
        Dim bays As Bays = prj.BuildingDimensions.BuildingBays.AlongTheBuildingBays
        ' Five spans cannot be paired evenly into double spans, so the run must end with a single
        ' span in bay 4, as the final assertion checks.
        AddRun(bays, 0, BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths, 5, 2000, BayPurlin.SpanTypes.DoubleSpan)
        prj.UpdateBayPurlins(True)
        For Each bay As Bay In bays
            For Each purlin As BayPurlin In bay.BayPurlins
                Assert.NotNull(Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections(purlin.SelectedSectionName))
            Next
        Next
        Assert.Equal(BayPurlin.SpanTypes.SingleSpan, bays(4).BayPurlins(0).SpanType)
    End Sub
End Class

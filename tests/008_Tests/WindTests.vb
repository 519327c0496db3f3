Imports Evriria.Solrorel.Design.Projects

Public Class WindTests
    ''' <summary>
    ''' Gives the site to the wind component as its site dialog would and enters its grid
    ''' reference, so the site refreshes from the component.
    ''' </summary>
    Private Shared Function ProjectOnSite(ByVal altitude_m As Single) As Project
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 2, 3)
        ' Because it is typed as Object, the property and method calls on it below are bound late,
        ' at run time, and are not checked when compiling.
        Dim component As Object = BreApps.SharedInstance.BreVeControl
        component.SiteAltitude = altitude_m
        component.BSVb = 22
        ' All 12 sectors get the same value, matching the 12 wind directions the first test
        ' expects.
        For sector As Integer = 0 To 11
            component.setToSea(sector, 20)
        Next
        ' This is entered only after the component has its altitude, speed and sectors, because
        ' the site takes its values from the component when the grid reference is set.
        prj.Site.GridReference = "NT 2500 7300 " & altitude_m.ToString()
        Return prj
    End Function

    <Fact>
    Public Sub SiteWindSpeedGivesDynamicPressurePerDirection()
        Dim prj As Project = ProjectOnSite(100)
        Assert.Equal(100.0F, prj.Site.SiteAltitude_m)
        Assert.Equal(22.0F, prj.Site.BasicWindSpeed_Vb_ms)
        prj.DynamicPressures.Calculate()
        Dim directions As DynamicPressureWindDirections = prj.DynamicPressures.RoofDynamicPressureWindDirections
        Assert.Equal(12, directions.Count)
        ' Index 9 is the direction this test treats as west. Its pressure is compared with index 1
        ' at the end.
        Dim west As DynamicPressureWindDirection = directions(9)
        Assert.Equal(1.1, west.AltitudeFactor_Sa, 6)
        ' The effective speed is the 22 m/s basic speed times the 1.1 altitude factor and the
        ' direction and terrain factors.
        Dim ve As Double = 22 * 1.1 * west.DirectionFactor_Sd * west.TerrainAndBuildingFactor_Sb
        Assert.Equal(ve, west.EffectiveWindSpeed_Ve, 3)
        ' The expected pressure is 0.613 × Ve² divided by 1000, compared to two decimal places.
        Assert.Equal(0.613 * ve * ve / 1000, west.DynamicPressure_q, 2)
        Assert.True(west.DynamicPressure_q > directions(1).DynamicPressure_q)
    End Sub

    <Fact>
    Public Sub PressureCoefficientsGiveOverallWindLoads()
        Dim prj As Project = ProjectOnSite(50)
        ' These run in this order. The overall loads are then checked against both the external
        ' zone and the internal face results.
        prj.DynamicPressures.Calculate()
        prj.ExternalPressureCoefficients.Calculate()
        prj.InternalPressureCoefficients.Calculate()
        prj.OverallAppliedWindLoads.Calculate()

        Dim zones As ExternalPressureCoefficientZones = prj.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(0).ExternalPressureCoefficientFaces(Project.Faces.Face1).ExternalPressureCoefficientZones
        Assert.True(zones.Count > 0)
        Dim zone As ExternalPressureCoefficientZone = zones(0)
        Assert.True(zone.WorstCase_DynamicPressure_q > 0)
        ' The suction load is the worst-case pressure times the size effect factor and the suction
        ' coefficient.
        Assert.Equal(zone.WorstCase_DynamicPressure_q * zone.WorstCase_SizeEffectFactor_Ca * zone.ExternalCoefficientFactor_Cpe_Suction, zone.ExternalAppliedLoad_Suction, 6)
        Dim internalFace As InternalPressureCoefficientFace = prj.InternalPressureCoefficients.InternalPressureCoefficientFrames(0).InternalPressureCoefficientFaces(0)
        Assert.Equal(0.2, internalFace.InternalCoefficientFactor_Cpi_Pressure, 6)
        Dim overall As OverallAppliedWindLoadZone = prj.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(0).OverallAppliedWindLoadFaces(0).OverallAppliedWindLoadZones(0)
        Assert.Equal(zone.ZoneString, overall.ZoneString)
        ' The overall suction is the external suction negated, less the internal pressure load.
        Assert.Equal(-zone.ExternalAppliedLoad_Suction - internalFace.InternalAppliedLoad_Pressure, overall.OverallAppliedLoad_Suction, 6)
    End Sub
    Private Shared Function Face1ZoneStrings(ByVal prj As Project) As String()
        Dim zones As ExternalPressureCoefficientZones = prj.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(0).ExternalPressureCoefficientFaces(Project.Faces.Face1).ExternalPressureCoefficientZones
        ' Cast gives a typed sequence of the collection, so the zone strings come out as an array
        ' in collection order.
        Return zones.Cast(Of ExternalPressureCoefficientZone)().Select(Function(zone) zone.ZoneString).ToArray()
    End Function

    ''' <summary>
    ''' Recalculated after the building shrinks to 9 m square, face 1 loses the B and F zones that
    ''' the scaling length now takes the width of, rather than keeping them from the larger building.
    ''' </summary>
    <Fact>
    Public Sub RecalculatingAfterTheBuildingShrinksDropsTheZonesItNoLongerHas()
        Dim prj As Project = ProjectOnSite(50)
        prj.DynamicPressures.Calculate()
        prj.ExternalPressureCoefficients.Calculate()
        ' At 30 m by 20 m, face 1 has all six zones.
        Assert.Equal({"A+ve", "B+ve", "C+ve", "E+ve", "F+ve", "G+ve"}, Face1ZoneStrings(prj))
        With prj.BuildingDimensions
            .LengthOfFaces1And3_mm = 9000
            .LengthOfFaces2And4_mm = 9000
            ' UpdateFrames pushes the new lengths into the frames before the coefficients are
            ' recalculated, as NewProject does after setting them.
            .UpdateFrames()
        End With
        prj.ExternalPressureCoefficients.Calculate()
        Assert.Equal({"A+ve", "C+ve", "E+ve", "G+ve"}, Face1ZoneStrings(prj))
    End Sub
End Class

Imports System.IO

''' <summary>
''' The sections catalogue as the program loads it: the two data files beside the executable,
''' read once into the shared Sections instance.
''' </summary>
Public Class SectionsTests

    ''' <summary>
    ''' The field is shared, so the catalogue is read once for every test in the class. The
    ''' round-trip test replaces and reimports the collections on this same object, so any test that
    ''' runs after it sees the reimported data.
    ''' </summary>
    Private Shared ReadOnly _loaded As Sections = Load()

    ''' <summary>
    ''' Imports the sections file and the wind-uplift lookup file from the folder the test assembly
    ''' runs from, then returns the same shared instance, so _loaded and Sections.SharedInstance are
    ''' one object.
    ''' </summary>
    Private Shared Function Load() As Sections
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Sections.SharedInstance.Import(Path.Combine(folder, "Sections.xml"), "", Path.Combine(folder, "WindUpliftLookUp.xml"), "")
        Return Sections.SharedInstance
    End Function

    <Fact>
    Public Sub LoadsTheCatalogueAndLooksSectionsUpByName()
        Assert.Equal(398.0F, _loaded.UniversalSection("UB 406x140x39").SectionDepth_mm)
        Assert.Equal(203.6F, _loaded.UniversalSection("UC 203x203x46").FlangeWidth_mm)
        ' An unknown name gives Nothing rather than throwing.
        Assert.Null(_loaded.UniversalSection("UB 999x1x1"))
        Assert.Equal(265, _loaded.MultibeamSections("P265/220").SectionDepth_mm)
        Assert.NotNull(_loaded.EavesBeamSections("EB170"))
        ' The two reference lookups are not inverses here: P265/225 leads to M265065220, but
        ' M265065220 leads back to P265/220, so a round trip through both need not return the
        ' starting reference.
        Assert.Equal("P265/220", _loaded.MultibeamSections.Mark3Reference("M265065220"))
        Assert.Equal("M265065220", _loaded.MultibeamSections.Mark4Reference("P265/225"))
        ' The count check shows the weight-sorted view holds every multibeam section. Comparing
        ' the weights with their own OrderBy result checks that they never decrease, and equal
        ' weights are allowed.
        Dim weights As Single() = _loaded.MultibeamSectionsSortedByWeight.Cast(Of MultibeamSection)().Select(Function(s) s.SelfWeight_W_kgm).ToArray()
        Assert.Equal(_loaded.MultibeamSections.Count, weights.Length)
        Assert.Equal(weights.OrderBy(Function(w) w).ToArray(), weights)
    End Sub

    <Fact>
    Public Sub SavedCatalogueReadsBackToTheSameSections()
        ' GetTempFileName creates an empty file and returns its path, and Export then writes the
        ' catalogue into it.
        Dim saved As String = Path.GetTempFileName()
        _loaded.Export(saved)
        ' The old collections are kept, so the comparisons below are against the objects read from
        ' the original data files.
        Dim before As MultibeamSections = _loaded.MultibeamSections
        Dim beams As UniversalBeamSections = _loaded.UniversalBeamSections
        ' Every collection is swapped for an empty one, so whatever is found afterwards can only
        ' have come from reading the saved file.
        _loaded.MultibeamSections = New MultibeamSections
        _loaded.UniversalBeamSections = New UniversalBeamSections
        _loaded.UniversalColumnSections = New UniversalColumnSections
        _loaded.EavesBeamSections = New EavesBeamSections
        _loaded.MultichannelSections = New MultichannelSections
        _loaded.WindUpliftModificationFactors = New WindUpliftModificationFactors
        ' Only the sections file is the saved one; the wind-uplift lookup is still read from the
        ' original file beside the assembly.
        _loaded.Import(saved, "", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindUpliftLookUp.xml"), "")
        ' The temporary file is removed before the assertions run, so a failing assertion does not
        ' leave it behind.
        File.Delete(saved)
        Assert.Equal(before.Count, _loaded.MultibeamSections.Count)
        ' Sections are compared index by index, so the saved file must keep the original order as
        ' well as the values.
        For i As Integer = 0 To before.Count - 1
            Assert.Equal(before(i).SectionReference, _loaded.MultibeamSections(i).SectionReference)
            Assert.Equal(before(i).SectionInertia_Ixx_cm4, _loaded.MultibeamSections(i).SectionInertia_Ixx_cm4)
            Assert.Equal(before(i).Area_A_mm2, _loaded.MultibeamSections(i).Area_A_mm2)
        Next
        Assert.Equal(beams(1).WebThickness_mm, _loaded.UniversalBeamSections(1).WebThickness_mm)
        Assert.Equal(3, _loaded.UniversalColumnSections.Count)
        Assert.Equal(before.Count, _loaded.MultibeamSectionsSortedByWeight.Count)
    End Sub

    <Fact>
    Public Sub UpliftModificationFactorAppliesWithinItsSpanAndPitchRange()
        Dim section As MultibeamSection = _loaded.MultibeamSections("P205/170")
        ' Per the test's name, the arguments are a span and a pitch. 6 m at 10 lies inside the
        ' factor's range, 9.5 m falls outside on span, and 20 falls outside on pitch.
        Assert.True(section.WindUpliftModificationFactorApplicable(6.0, 10))
        Assert.False(section.WindUpliftModificationFactorApplicable(9.5, 10))
        Assert.False(section.WindUpliftModificationFactorApplicable(6.0, 20))
        ' The factor is found by the number 1, the section reference and the breakpoint span the
        ' section works out for 1 and a 6 m span. The entry found has an 8.2 m breakpoint span.
        Dim factor As WindUpliftModificationFactor = _loaded.WindUpliftModificationFactors(1, "P205/170", section.BreakPointSpan_LB_m(1, 6.0))
        Assert.Equal(8.2, factor.BreakpointSpan_m)
        Dim ratio As Double = section.UpliftCapacityRatio(1, 6.0, False)
        Assert.InRange(ratio, 0.0, 1.0)
    End Sub

    ''' <summary>
    ''' A snow drift along the bay that ends short of span Y still leaves span Y its uniform load
    ''' to check, much as a slightly longer drift does: for two equal 6 m spans, where the drift
    ''' reaches span Y only through the support moment; for single spans, a drift exactly as long
    ''' as span Y; for a continuous run, a 6 m span X and a 5 m span Y.
    ''' </summary>
    <Fact>
    Public Sub ASnowDriftEndingShortOfSpanYStillLeavesSpanYLoaded()
        Dim section As MultibeamSection = _loaded.MultibeamSections("P265/220")
        Dim spanX, spanYShort, spanYLonger As Double
        ' The two calls differ only in the second and third arguments, 5.99 and 5990 against 6 and
        ' 6000. spanX and the span Y result are ByRef outputs that each call overwrites, and only
        ' the span Y result is checked, to three decimal places.
        section.CalculateAppliedCapacity_SnowDriftAlong_DoubleSpan(1.5, 5.99, 5990, 6, 6000, 6, 6000, 6, 6000, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYShort)
        section.CalculateAppliedCapacity_SnowDriftAlong_DoubleSpan(1.5, 6, 6000, 6, 6000, 6, 6000, 6, 6000, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYLonger)
        Assert.True(spanYLonger > 0)
        Assert.Equal(spanYLonger, spanYShort, 3)

        ' Only the second argument differs here, 6 against 5.99, and the third stays 6000 in both
        ' calls.
        section.CalculateAppliedCapacity_SnowDriftAlong_SingleSpan(1.5, 6, 6000, 6, 6, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYShort)
        section.CalculateAppliedCapacity_SnowDriftAlong_SingleSpan(1.5, 5.99, 6000, 6, 6, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYLonger)
        Assert.True(spanYLonger > 0)
        Assert.Equal(spanYLonger, spanYShort, 3)

        ' The two continuous-run calls differ only in 4.9 against 5.5, and the result names are
        ' used as they stand.
        section.CalculateAppliedCapacity_SnowDriftAlong_Continuous(False, 3, section, section, 1.5, 4.9, 6, 6000, 6, 5, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYLonger)
        section.CalculateAppliedCapacity_SnowDriftAlong_Continuous(False, 3, section, section, 1.5, 5.5, 6, 6000, 6, 5, 1.8, 0.98, 0.2, 0.1, 1.4, 1.4, 1.05, spanX, spanYShort)
        Assert.True(spanYLonger > 0)
        Assert.Equal(spanYLonger, spanYShort, 3)
    End Sub
End Class

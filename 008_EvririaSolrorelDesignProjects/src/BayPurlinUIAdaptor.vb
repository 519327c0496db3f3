Imports System.ComponentModel
Imports Evriria.Solrorel.Sections
''' <summary>
''' Shows one BayPurlin in a property grid as read-only, display-ready values. Each getter reads the
''' wrapped purlin whenever the grid asks, so the fields follow the purlin's current state instead
''' of values copied at construction. The TypeConverter attribute passes property ordering to
''' BayPurlinUISort, which names these properties by their code names, not by their DisplayName
''' text.
''' </summary>
<TypeConverter(GetType(BayPurlinUISort))> Public Class BayPurlinUIAdaptor
    ''' <summary>
    ''' Every getter below reads from this field and none checks it, so a Nothing purlin makes each
    ''' property throw NullReferenceException when the grid reads it.
    ''' </summary>
    Private _bayPurlin As BayPurlin
    ''' <summary>
    ''' Browsable(False) keeps the raw object out of the grid so only the formatted wrappers show.
    ''' The setter lets a caller point the adaptor at another purlin without building a new one, and
    ''' every field then reads from the new purlin.
    ''' </summary>
    <Browsable(False)> Public Property BayPurlin As BayPurlin
        Get
            Return _bayPurlin
        End Get
        Set(ByVal value As BayPurlin)
            ' Nothing is accepted here without complaint and only fails later, on the first
            ' property read.
            _bayPurlin = value
        End Set
    End Property
    ''' <summary>
    ''' Every property in this class is read-only, so the grid can display the purlin but cannot
    ''' change it through this adaptor.
    ''' </summary>
    <Category("Purlin"), DisplayName("Member ID")> Public ReadOnly Property MemberID As String
        Get
            Return _bayPurlin.MemberID
        End Get
    End Property
    <Category("Purlin"), DisplayName("Run Number")> Public ReadOnly Property PurlinRunNumber As Integer
        Get
            Return _bayPurlin.PurlinRunNumber
        End Get
    End Property
    <Category("Purlin"), DisplayName("Frame Number")> Public ReadOnly Property FrameNumber As Integer
        Get
            ' Reads through the purlin's Frame, so a purlin with no Frame set throws here instead
            ' of showing a blank.
            Return _bayPurlin.Frame.FrameNumber
        End Get
    End Property
    <Category("Purlin"), DisplayName("Bay Number (Start)")> Public ReadOnly Property StartBayNumber As Integer
        Get
            ' The start bay number comes from SpanABay and the end bay number from SpanBBay; each
            ' link must be set or its read throws.
            Return _bayPurlin.SpanABay.BayNumber
        End Get
    End Property
    <Category("Purlin"), DisplayName("Bay Number (End)")> Public ReadOnly Property EndBayNumber As Integer
        Get
            Return _bayPurlin.SpanBBay.BayNumber
        End Get
    End Property
    ''' <summary>
    ''' Returns the enum itself rather than text. BayLocationsConverter further down maps its two
    ''' values to the "External Bay" and "Internal Bay" wording.
    ''' </summary>
    <Category("Purlin"), DisplayName("Bay Location")> Public ReadOnly Property BayLocation As BayPurlin.BayLocations
        Get
            Return _bayPurlin.BayLocation
        End Get
    End Property
    <Category("Purlin"), DisplayName("Bay Slope")> Public ReadOnly Property BaySlope_degrees() As String
        Get
            ' Format uses the current culture's decimal separator and a literal degree sign, so 5
            ' shows as "5.000°" and 12.34567 rounds to "12.346°".
            Return Format(_bayPurlin.BaySlope_degrees, "0.000°")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Sleeved To Previous Bay Purlin?")> Public ReadOnly Property SleevedToPreviousBay As String
        Get
            ' Booleans become "Yes"/"No" text so the grid shows words instead of True/False. The
            ' same mapping is repeated for every flag field, sometimes with If/Else and sometimes
            ' with IIf.
            If _bayPurlin.SleevedToPreviousBayPurlin = True Then
                Return "Yes"
            Else
                Return "No"
            End If
        End Get
    End Property
    <Category("Purlin"), DisplayName("Is Purlin In Start Bay?")> Public ReadOnly Property IsPurlinInStartBay As String
        Get
            If _bayPurlin.IsPurlinInStartBay = True Then
                Return "Yes"
            Else
                Return "No"
            End If
        End Get
    End Property
    <Category("Purlin"), DisplayName("Rafter Stay?")> Public ReadOnly Property RafterStay As String
        Get
            If _bayPurlin.RafterStay = True Then
                Return "Yes"
            Else
                Return "No"
            End If
        End Get
    End Property
    <Category("Purlin"), DisplayName("Purlin Closest to Eaves?")> Public ReadOnly Property IsPurlinClosestToEaves As String
        Get
            ' IIf returns Object, which is why ToString is needed. Both branches are plain
            ' literals, so IIf evaluating both arguments has no side effect here.
            Return IIf(_bayPurlin.IsPurlinClosestToEaves = True, "Yes", "No").ToString
        End Get
    End Property
    <Category("Purlin"), DisplayName("Purlin Closest to Apex?")> Public ReadOnly Property IsPurlinClosestToApex As String
        Get
            Return IIf(_bayPurlin.IsPurlinClosestToApex = True, "Yes", "No").ToString
        End Get
    End Property
    <Category("Purlin"), DisplayName("Distance From Apex (on-slope)")> Public ReadOnly Property DistanceFromApexOnSlope_mm As String
        Get
            ' Every length field uses this same pattern: three fixed decimals, no thousands
            ' separator and a literal unit suffix. For example, 2500 shows as "2500.000 mm" and
            ' 1234.5678 rounds to "1234.568 mm".
            Return Format(_bayPurlin.DistanceFromApexOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Distance From Apex (on-plan)")> Public ReadOnly Property DistanceFromApexOnPlan_mm As String
        Get
            Return Format(_bayPurlin.DistanceFromApexOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Distance From Eaves (on-slope)")> Public ReadOnly Property DistanceFromEavesOnSlope_mm As String
        Get
            Return Format(_bayPurlin.DistanceFromEavesOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Distance From Eaves (on-plan)")> Public ReadOnly Property DistanceFromEavesOnPlan_mm As String
        Get
            Return Format(_bayPurlin.DistanceFromEavesOnPlan_mm, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' The support-start distances follow the same on-slope then on-plan pairing as the apex and
    ''' eaves distances above.
    ''' </summary>
    <Category("Purlin"), DisplayName("Distance From Support Start (on-slope)")> Public ReadOnly Property DistanceFromSupportStartOnSlope_mm As String
        Get
            Return Format(_bayPurlin.DistanceFromSupportStartOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Distance From Support Start (on-plan)")> Public ReadOnly Property DistanceFromSupportStartOnPlan_mm As String
        Get
            Return Format(_bayPurlin.DistanceFromSupportStartOnPlan_mm, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' Passed through as the enum, like BayLocation, so the grid text is whatever the enum type
    ''' displays on its own.
    ''' </summary>
    <Category("Purlin"), DisplayName("System Type")> Public ReadOnly Property SystemType As BayPurlin.SystemTypes
        Get
            Return _bayPurlin.SystemType
        End Get
    End Property
    <Category("Purlin"), DisplayName("Span Type")> Public ReadOnly Property SpanType As BayPurlin.SpanTypes
        Get
            Return _bayPurlin.SpanType
        End Get
    End Property
    <Category("Purlin"), DisplayName("Equal Span?")> Public ReadOnly Property IsEqualSpan As String
        Get
            Return IIf(_bayPurlin.IsEqualSpan = True, "Yes", "No").ToString
        End Get
    End Property
    ''' <summary>
    ''' Span A and Span B are each read straight from BayPurlin, so both values show even when Equal
    ''' Span reads "Yes".
    ''' </summary>
    <Category("Purlin"), DisplayName("Span A")> Public ReadOnly Property SpanA_mm As String
        Get
            Return Format(_bayPurlin.SpanA_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Span B")> Public ReadOnly Property SpanB_mm As String
        Get
            Return Format(_bayPurlin.SpanB_mm, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' Centres and cover values come in on-slope and on-plan pairs. The adaptor only formats them
    ''' and does no slope conversion of its own, so any difference within a pair comes from
    ''' BayPurlin.
    ''' </summary>
    <Category("Purlin"), DisplayName("Centres Down Slope (on-slope)")> Public ReadOnly Property CentresDownSlopeOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CentresDownSlopeOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Centres Down Slope (on-plan)")> Public ReadOnly Property CentresDownSlopeOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CentresDownSlopeOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Centres Up Slope (on-slope)")> Public ReadOnly Property CentresUpSlopeOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CentresUpSlopeOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Centres Up Slope (on-plan)")> Public ReadOnly Property CentresUpSlopeOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CentresUpSlopeOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Down Slope (on-slope)")> Public ReadOnly Property CoverDownSlopeOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverDownSlopeOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Down Slope (on-plan)")> Public ReadOnly Property CoverDownSlopeOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverDownSlopeOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Up Slope (on-slope)")> Public ReadOnly Property CoverUpSlopeOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverUpSlopeOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Up Slope (on-plan)")> Public ReadOnly Property CoverUpSlopeOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverUpSlopeOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width (on-slope)")> Public ReadOnly Property CoverWidthOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width (on-plan)")> Public ReadOnly Property CoverWidthOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthOnPlan_mm, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' The eaves and apex cover-width groups each list down-slope then up-slope on-slope, then the
    ''' same two on-plan; BayPurlinUISort repeats this sequence.
    ''' </summary>
    <Category("Purlin"), DisplayName("Cover Width Down Slope from Eaves (on-slope)")> Public ReadOnly Property CoverWidthDownSlopeFromEavesOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthDownSlopeFromEavesOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Up Slope from Eaves (on-slope)")> Public ReadOnly Property CoverWidthUpSlopeFromEavesOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthUpSlopeFromEavesOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Down Slope from Eaves (on-plan)")> Public ReadOnly Property CoverWidthDownSlopeFromEavesOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthDownSlopeFromEavesOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Up Slope from Eaves (on-plan)")> Public ReadOnly Property CoverWidthUpSlopeFromEavesOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthUpSlopeFromEavesOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Down Slope from Apex (on-slope)")> Public ReadOnly Property CoverWidthDownSlopeFromApexOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthDownSlopeFromApexOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Up Slope from Apex (on-slope)")> Public ReadOnly Property CoverWidthUpSlopeFromApexOnSlope_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthUpSlopeFromApexOnSlope_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Down Slope from Apex (on-plan)")> Public ReadOnly Property CoverWidthDownSlopeFromApexOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthDownSlopeFromApexOnPlan_mm, "0.000 mm")
        End Get
    End Property
    <Category("Purlin"), DisplayName("Cover Width Up Slope from Apex (on-plan)")> Public ReadOnly Property CoverWidthUpSlopeFromApexOnPlan_mm As String
        Get
            Return Format(_bayPurlin.CoverWidthUpSlopeFromApexOnPlan_mm, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' Returns the loads object itself instead of a formatted string, so its appearance in the grid
    ''' depends on that type's own converter and ToString, not on any formatting here.
    ''' </summary>
    <Category("Purlin"), DisplayName("Applied Loads")> Public ReadOnly Property BayPurlinAppliedLoads As BayPurlinAppliedLoads
        Get
            Return _bayPurlin.BayPurlinAppliedLoads
        End Get
    End Property
    ''' <summary>
    ''' Left as a raw Double with no format, so the grid shows it at default precision and with no
    ''' unit, unlike the load intensities that follow.
    ''' </summary>
    <Category("Standard Loads"), DisplayName("Critical Dead Load Factor")> Public ReadOnly Property CriticalDeadLoadFactor As Double
        Get
            Return _bayPurlin.CriticalDeadLoadFactor
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Dead Load")> Public ReadOnly Property UnfactoredDeadLoad_kNm2 As String
        Get
            ' All load intensities share the "0.000 kN/m²" pattern, with the superscript two as a
            ' literal character, so 0.6 shows as "0.600 kN/m²".
            Return Format(_bayPurlin.UnfactoredDeadLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Service Load")> Public ReadOnly Property UnfactoredServiceLoad_kNm2 As String
        Get
            Return Format(_bayPurlin.UnfactoredServiceLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Superimposed Load")> Public ReadOnly Property UnfactoredSuperimposedLoad_kNm2 As String
        Get
            Return Format(_bayPurlin.UnfactoredSuperimposedLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Wind Pressure Load")> Public ReadOnly Property UnfactoredWindPressureLoad_kNm2 As String
        Get
            Return Format(_bayPurlin.UnfactoredWindPressureLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Wind Uplift Load")> Public ReadOnly Property UnfactoredWindUpliftLoad_kNm2 As String
        Get
            Return Format(_bayPurlin.UnfactoredWindUpliftLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Unfactored Snow Drift Along Load")> Public ReadOnly Property UnfactoredSnowDriftAlongLoad_kNm2 As String
        Get
            Return Format(_bayPurlin.UnfactoredSnowDriftAlongLoad_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Standard Loads"), DisplayName("Snow Drift Along Length")> Public ReadOnly Property SnowDriftAlongLength_m As String
        Get
            ' This is the only value given in metres; 3.2 shows as "3.200 m".
            Return Format(_bayPurlin.SnowDriftAlongLength_m, "0.000 m")
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Unfactored Worst Case Applied Downward Load Combination")> Public ReadOnly Property WorstCaseAppliedLoadCombination_Unfactored_Downward_kNm2 As String
        Get
            ' The downward group lists the unfactored and factored worst-case combinations, then
            ' the capacity, then the ratio; the upward group repeats this sequence.
            Return Format(_bayPurlin.WorstCaseAppliedLoadCombination_Unfactored_Downward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Factored Worst Case Applied Downward Load Combination")> Public ReadOnly Property WorstCaseAppliedLoadCombination_Factored_Downward_kNm2 As String
        Get
            Return Format(_bayPurlin.WorstCaseAppliedLoadCombination_Factored_Downward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Ultimate Downward Capacity")> Public ReadOnly Property UltimateCapacity_Downward_kNm2 As String
        Get
            Return Format(_bayPurlin.UltimateCapacity_Downward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Downward Applied/Capacity")> Public ReadOnly Property FormattedAppliedCapacity_Downward_Ratio As String
        Get
            ' This value is already a string on BayPurlin and is passed through untouched, so its
            ' number format is decided there, not here.
            Return _bayPurlin.FormattedAppliedCapacity_Downward_Ratio
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Span X Snow Drift Along Applied/Capacity")> Public ReadOnly Property SpanX_AppliedCapacity_SnowDriftAlong_Ratio As String
        Get
            ' Unlike the pre-formatted ratios, the snow drift ratios are formatted here with a
            ' literal "(Ratio)" suffix, so 0.8567 shows as "0.857 (Ratio)".
            Return Format(_bayPurlin.SpanX_AppliedCapacity_SnowDriftAlong_Ratio, "0.000 (Ratio)")
        End Get
    End Property
    <Category("Downward Load"), DisplayName("Span Y Snow Drift Along Applied/Capacity")> Public ReadOnly Property SpanY_AppliedCapacity_SnowDriftAlong_Ratio As String
        Get
            Return Format(_bayPurlin.SpanY_AppliedCapacity_SnowDriftAlong_Ratio, "0.000 (Ratio)")
        End Get
    End Property
    ''' <summary>
    ''' The upward values use the same kN/m² pattern as the downward group above.
    ''' </summary>
    <Category("Upward Load"), DisplayName("Unfactored Worst Case Applied Upward Load Combination")> Public ReadOnly Property WorstCaseAppliedLoadCombination_Unfactored_Upward_kNm2 As String
        Get
            Return Format(_bayPurlin.WorstCaseAppliedLoadCombination_Unfactored_Upward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Upward Load"), DisplayName("Factored Worst Case Applied Upward Load Combination")> Public ReadOnly Property WorstCaseAppliedLoadCombination_Factored_Upward_kNm2 As String
        Get
            Return Format(_bayPurlin.WorstCaseAppliedLoadCombination_Factored_Upward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    ''' <summary>
    ''' Upward capacity is shown for Span A, Span B and overall. Each of the three is read from
    ''' BayPurlin, and the adaptor does not derive the overall value from the two spans.
    ''' </summary>
    <Category("Upward Load"), DisplayName("Ultimate Upward Capacity (Span A)")> Public ReadOnly Property UltimateCapacity_UpwardA_kNm2 As String
        Get
            Return Format(_bayPurlin.UltimateCapacity_UpwardA_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Upward Load"), DisplayName("Ultimate Upward Capacity (Span B)")> Public ReadOnly Property UltimateCapacity_UpwardB_kNm2 As String
        Get
            Return Format(_bayPurlin.UltimateCapacity_UpwardB_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Upward Load"), DisplayName("Ultimate Upward Capacity")> Public ReadOnly Property UltimateCapacity_Upward_kNm2 As String
        Get
            Return Format(_bayPurlin.UltimateCapacity_Upward_kNm2, "0.000 kN/m²")
        End Get
    End Property
    <Category("Upward Load"), DisplayName("Upward Applied/Capacity")> Public ReadOnly Property FormattedAppliedCapacity_Upward_Ratio As String
        Get
            ' Pre-formatted on BayPurlin, like the downward ratio.
            Return _bayPurlin.FormattedAppliedCapacity_Upward_Ratio
        End Get
    End Property
    <Category("Deflection"), DisplayName("Downward Deflection Limit")> Public ReadOnly Property DeflectionLimit_Downward As Integer
        Get
            ' Deflection limits are plain Integers shown with no unit or format, while the
            ' deflections that follow arrive already formatted from BayPurlin.
            Return _bayPurlin.DeflectionLimit_Downward
        End Get
    End Property
    <Category("Deflection"), DisplayName("Downward Deflection")> Public ReadOnly Property FormattedDeflection_Downward_mm As String
        Get
            Return _bayPurlin.FormattedDeflection_Downward_mm
        End Get
    End Property
    <Category("Deflection"), DisplayName("Downward Deflection Ratio")> Public ReadOnly Property FormattedDeflection_Downward_Ratio As String
        Get
            Return _bayPurlin.FormattedDeflection_Downward_Ratio
        End Get
    End Property
    <Category("Deflection"), DisplayName("Upward Deflection Limit")> Public ReadOnly Property DeflectionLimit_Upward As Integer
        Get
            Return _bayPurlin.DeflectionLimit_Upward
        End Get
    End Property
    <Category("Deflection"), DisplayName("Upward Wind Pressure Deflection")> Public ReadOnly Property FormattedDeflection_UpwardWindPressure_mm As String
        Get
            ' The upward deflection is split into wind pressure and wind suction cases, each given
            ' as a millimetre value and a ratio, and all four strings are passed through
            ' unchanged.
            Return _bayPurlin.FormattedDeflection_UpwardWindPressure_mm
        End Get
    End Property
    <Category("Deflection"), DisplayName("Upward Wind Pressure Deflection Ratio")> Public ReadOnly Property FormattedDeflection_UpwardWindPressure_Ratio As String
        Get
            Return _bayPurlin.FormattedDeflection_UpwardWindPressure_Ratio
        End Get
    End Property
    <Category("Deflection"), DisplayName("Upward Wind Suction Deflection")> Public ReadOnly Property FormattedDeflection_UpwardWindSuction_mm As String
        Get
            Return _bayPurlin.FormattedDeflection_UpwardWindSuction_mm
        End Get
    End Property
    <Category("Deflection"), DisplayName("Upward Wind Suction Deflection Ratio")> Public ReadOnly Property FormattedDeflection_UpwardWindSuction_Ratio As String
        Get
            Return _bayPurlin.FormattedDeflection_UpwardWindSuction_Ratio
        End Get
    End Property
    <Category("Section"), DisplayName("Selected Section")> Public ReadOnly Property SelectedSectionName As String
        Get
            Return _bayPurlin.SelectedSectionName
        End Get
    End Property
    <Category("Section"), DisplayName("Section Weight")> Public ReadOnly Property FormattedSectionWeight_kgm As String
        Get
            ' Pre-formatted on BayPurlin, like the deflection strings.
            Return _bayPurlin.FormattedSectionWeight_kgm
        End Get
    End Property
    <Category("Section"), DisplayName("Minimum Recommended Span")> Public ReadOnly Property MinimumRecommendedSpan_m As String
        Get
            ' SelectedSection holds the span in metres and the multiplication by 1000 shows it in
            ' millimetres, despite the _m in the property name; for example, 4.5 becomes "4500.000
            ' mm". A purlin with no selected section throws here.
            Return Format(_bayPurlin.SelectedSection.MinimumRecommendedSpan_m * 1000, "0.000 mm")
        End Get
    End Property
    <Category("Section"), DisplayName("Maximum Recommended Span")> Public ReadOnly Property MaximumRecommendedSpan_m As String
        Get
            ' Uses the same metre-to-millimetre scaling and has the same dependence on
            ' SelectedSection as the minimum span.
            Return Format(_bayPurlin.SelectedSection.MaximumRecommendedSpan_m * 1000, "0.000 mm")
        End Get
    End Property
    ''' <summary>
    ''' Passed through as the enum, like SystemType and SpanType.
    ''' </summary>
    <Category("Section"), DisplayName("Section Condition")> Public ReadOnly Property SectionCondition As BayPurlin.SectionConditions
        Get
            Return _bayPurlin.SectionCondition
        End Get
    End Property
    ''' <summary>
    ''' The purlin passed in is stored as-is with no null check, so passing Nothing only fails at
    ''' the first property read.
    ''' </summary>
    Public Sub New(ByVal bayPurlin As BayPurlin)
        _bayPurlin = bayPurlin
    End Sub
End Class

''' <summary>
''' Supplies the display order for BayPurlinUIAdaptor by filling the SortOrder of its base class.
''' </summary>
Class BayPurlinUISort
    Inherits BaseSorter
    Public Sub New()
        ' Entries are matched to property code names as strings, so the compiler will not catch a
        ' property renamed without updating this list. The sequence follows the declaration order
        ' above: every browsable property appears once, and the hidden BayPurlin property is left
        ' out. Adding a property means adding its name here at the position it should take.
        MyBase.SortOrder = {"MemberID", "PurlinRunNumber", "FrameNumber", "StartBayNumber", "EndBayNumber", "BayLocation", "BaySlope_degrees", _
                            "SleevedToPreviousBay", "IsPurlinInStartBay", "RafterStay", "IsPurlinClosestToEaves", "IsPurlinClosestToApex", _
                            "DistanceFromApexOnSlope_mm", "DistanceFromApexOnPlan_mm", "DistanceFromEavesOnSlope_mm", "DistanceFromEavesOnPlan_mm", _
                            "DistanceFromSupportStartOnSlope_mm", "DistanceFromSupportStartOnPlan_mm", "SystemType", "SpanType", "IsEqualSpan", _
                            "SpanA_mm", "SpanB_mm", "CentresDownSlopeOnSlope_mm", "CentresDownSlopeOnPlan_mm", "CentresUpSlopeOnSlope_mm", "CentresUpSlopeOnPlan_mm", _
                            "CoverDownSlopeOnSlope_mm", "CoverDownSlopeOnPlan_mm", "CoverUpSlopeOnSlope_mm", "CoverUpSlopeOnPlan_mm", "CoverWidthOnSlope_mm", "CoverWidthOnPlan_mm", _
                            "CoverWidthDownSlopeFromEavesOnSlope_mm", "CoverWidthUpSlopeFromEavesOnSlope_mm", "CoverWidthDownSlopeFromEavesOnPlan_mm", "CoverWidthUpSlopeFromEavesOnPlan_mm", _
                            "CoverWidthDownSlopeFromApexOnSlope_mm", "CoverWidthUpSlopeFromApexOnSlope_mm", "CoverWidthDownSlopeFromApexOnPlan_mm", "CoverWidthUpSlopeFromApexOnPlan_mm", _
                            "BayPurlinAppliedLoads", _
                            "CriticalDeadLoadFactor", "UnfactoredDeadLoad_kNm2", "UnfactoredServiceLoad_kNm2", "UnfactoredSuperimposedLoad_kNm2", "UnfactoredWindPressureLoad_kNm2", _
                            "UnfactoredWindUpliftLoad_kNm2", "UnfactoredSnowDriftAlongLoad_kNm2", "SnowDriftAlongLength_m", "WorstCaseAppliedLoadCombination_Unfactored_Downward_kNm2", _
                            "WorstCaseAppliedLoadCombination_Factored_Downward_kNm2", "UltimateCapacity_Downward_kNm2", "FormattedAppliedCapacity_Downward_Ratio", _
                            "SpanX_AppliedCapacity_SnowDriftAlong_Ratio", "SpanY_AppliedCapacity_SnowDriftAlong_Ratio", "WorstCaseAppliedLoadCombination_Unfactored_Upward_kNm2", _
                            "WorstCaseAppliedLoadCombination_Factored_Upward_kNm2", "UltimateCapacity_UpwardA_kNm2", "UltimateCapacity_UpwardB_kNm2", "UltimateCapacity_Upward_kNm2", "FormattedAppliedCapacity_Upward_Ratio", _
                            "DeflectionLimit_Downward", "FormattedDeflection_Downward_mm", "FormattedDeflection_Downward_Ratio", "DeflectionLimit_Upward", "FormattedDeflection_UpwardWindPressure_mm", _
                            "FormattedDeflection_UpwardWindPressure_Ratio", "FormattedDeflection_UpwardWindSuction_mm", "FormattedDeflection_UpwardWindSuction_Ratio", _
                            "SelectedSectionName", "FormattedSectionWeight_kgm", "MinimumRecommendedSpan_m", "MaximumRecommendedSpan_m", _
                            "SectionCondition"}

    End Sub

End Class

''' <summary>
''' Maps the two BayLocations values to display text and back. The strings in ConvertTo and
''' ConvertFrom must stay identical, or a value written out as text will not read back.
''' </summary>
Public Class BayLocationsConverter
    Inherits TypeConverter

    ''' <summary>
    ''' Checks the source type only, so it reports every string as convertible, even text that
    ''' ConvertFrom cannot match.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    ''' <summary>
    ''' String is the only destination added here; for any other destination the base converter
    ''' decides.
    ''' </summary>
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    ''' <summary>
    ''' Only the two exact texts are recognised. Any other string, such as "Centre Bay", falls
    ''' through to the base ConvertFrom, which throws NotSupportedException.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' Values that are not strings skip this match and go straight to the base converter.
            Select Case CType(value, String)
                Case "External Bay"
                    Return BayPurlin.BayLocations.ExternalBay
                Case "Internal Bay"
                    Return BayPurlin.BayLocations.InternalBay
            End Select
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(String) Then
            ' Only the two known members get custom text. Any other BayLocations value drops
            ' through to the base ConvertTo, which gives ToString for a string destination,
            ' showing the member name or its number.
            Select Case CType(value, BayPurlin.BayLocations)
                Case BayPurlin.BayLocations.ExternalBay
                    Return "External Bay"
                Case BayPurlin.BayLocations.InternalBay
                    Return "Internal Bay"
            End Select
        End If
        ' Destinations other than string, and unmatched values, are handled by the base converter.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class

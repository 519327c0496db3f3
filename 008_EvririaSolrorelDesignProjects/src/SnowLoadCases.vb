Imports System.Xml.Serialization
#Region "SnowLoadCases"
Public Class SnowLoadCases
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Back-reference to the owning object. The Location, BasicSnowLoad_Sb_kNm2 and
    ''' SiteSnowLoad_So_kNm2 properties cast it to Project and read its Site, so it must be a
    ''' Project before any of them is used. A Nothing parent fails on the Site access.
    ''' </summary>
    Private _parent As Object = Nothing
    ''' <summary>
    ''' Raised by the BasicSnowLoad_Sb_kNm2 setter only when the stored value actually changes, so
    ''' listeners can recalculate dependent loads.
    ''' </summary>
    Public Event BasicSnowLoadChanged As EventHandler
    ''' <summary>
    ''' Kept out of XML serialization so the serializer does not walk back up into the owning
    ''' object.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

#Region "Properties"

    ''' <summary>
    ''' Passes straight through to the project's Site. This collection keeps no copy of its own, so
    ''' reads and writes always reflect the project.
    ''' </summary>
    Public Property Location() As String
        Get
            Dim project As Project = _parent
            Return project.Site.Location
        End Get
        Set(ByVal Value As String)
            Dim project As Project = _parent
            project.Site.Location = Value
        End Set
    End Property

    ''' <summary>
    ''' The basic snow load lives on the project's Site. This property only forwards to it, adding
    ''' change notification on set.
    ''' </summary>
    Public Property BasicSnowLoad_Sb_kNm2() As Double
        Get
            Dim project As Project = _parent
            Return project.Site.BasicSnowLoad_Sb_kNm2
        End Get
        Set(ByVal Value As Double)
            Dim project As Project = _parent
            With project.Site
                ' Writing the same value again exits early, so no BasicSnowLoadChanged event fires
                ' and listeners are not triggered needlessly.
                If Value = .BasicSnowLoad_Sb_kNm2 Then
                    Exit Property
                End If
                .BasicSnowLoad_Sb_kNm2 = Value
                RaiseEvent BasicSnowLoadChanged(Me, EventArgs.Empty)
            End With

        End Set
    End Property

    ''' <summary>
    ''' Adjusts the basic load linearly for altitude around a 100 m datum, with a slope of (0.1 × Sb
    ''' + 0.09) per 100 m. Example: Sb = 0.5 gives a slope of 0.14. At h = 200 the result is 0.5 +
    ''' 0.14 × 1 = 0.64. At h = 50 it is 0.5 − 0.14 × 0.5 = 0.43. At exactly 100 m the result equals
    ''' Sb. Nothing clamps the value, so a very low altitude can bring it below zero.
    ''' </summary>
    Public ReadOnly Property SiteSnowLoad_So_kNm2() As Double
        Get
            Dim project As Project = _parent
            Dim h As Double = project.Site.SiteAltitude_m
            Dim So_add_1_subtract As Double = (0.1 * BasicSnowLoad_Sb_kNm2) + 0.09
            ' Heights above 100 m add load in proportion to the excess. The fall-through line
            ' below subtracts in proportion to the shortfall, which is zero at h = 100.
            If (h > 100) Then
                Return BasicSnowLoad_Sb_kNm2 + (So_add_1_subtract) * ((h - 100) / 100)

            End If
            Return BasicSnowLoad_Sb_kNm2 - (So_add_1_subtract) * ((100 - h) / 100)
        End Get
    End Property
#End Region

    Public Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Use this overload when the collection belongs to a project. The parameterless constructor
    ''' leaves _parent as Nothing, and the Site-backed properties then cannot be read.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub
    ''' <summary>
    ''' Indexes the underlying CollectionBase list and casts the entry to SnowLoadCase. An
    ''' out-of-range index throws from the base list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As SnowLoadCase
        Get
            Return List(index)
        End Get
    End Property
    Public Function Add(ByVal value As SnowLoadCase) As Integer
        ' Each added case gets this collection as its Parent before insertion, so the case can
        ' reach back to the collection. Cases inserted any other way skip this step.
        value.Parent = Me
        Return (List.Add(value))
    End Function
    Public Sub Remove(ByVal value As SnowLoadCase)
        List.Remove(value)
    End Sub
    Public Function IndexOf(ByVal value As SnowLoadCase) As Integer
        Return (List.IndexOf(value))
    End Function

    ''' <summary>
    ''' Returns the largest averaged across-building drift load found on this purlin's cover width,
    ''' over every case's first and second drift plan polygon. The result starts at 0, so an empty
    ''' collection, or one with no qualifying drift, returns 0, and negative averages are never
    ''' returned. Along-building drifts add nothing to the result. Instead they write the averaged
    ''' drift load and length onto bayPurlin as a side effect.
    ''' </summary>
    Public Function WorstCase_UnfactoredSnowLoad_kNm2(ByVal bayPurlin As BayPurlin, _
      ByVal purlinCoverWidthPolygon As Drawing.Polygon2DF, ByVal purlinBayPosition As BayPurlin.BayPositions) As Double

        worstCase_UnfactoredSnowLoad_kNm2 = 0.0
        Dim driftType As SnowLoadCase.DriftTypes
        Dim driftPolygon As Drawing.Polygon2DF
        Dim loadCase As SnowLoadCase
        Dim driftLoadCase As SnowLoadCase
        Dim driftRoofSteamCentreOfGravity_Y_mm As Double
        Dim assumedMidBayPosition As BayPurlin.BayPositions
        Dim distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm As Double
        Dim distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm As Double
        Dim leftHandDriftRectangle As System.Drawing.RectangleF
        Dim driftPolygonLeftHandTopOrRightHandBottom As Double
        Dim rightHandDriftRectangle As System.Drawing.RectangleF
        Dim driftUnfactoredSnowLoadPurlinLeftEdge As Double
        Dim driftUnfactoredSnowLoadPurlinRightEdge As Double
        Dim driftUnfactoredSnowLoadPurlin As Double
        Dim iStartBay, iFinishBay, iFirstBayOfSpan, iLastBayOfSpan As Integer
        Dim iMiddleBay2_interiorBay, iMiddleBay1_interiorBay As Integer
        Dim driftingBuildingDimension As BuildingDimensions
        Dim obstruction_ho_mm, driftLoad_Sd_kNm2, driftLength_Ls_m As Double

        ' Each case is tested against the purlin's cover width polygon on its own. A case can add
        ' up to two across-building candidates, one from each drift polygon.
        For Each loadCase In Me
            driftType = loadCase.DriftType
            driftPolygon = loadCase.Drift1_PlanPolygon
            ' Only drifts whose plan polygon overlaps the purlin's cover width can load the
            ' purlin. Both drift types are gated by this test.
            If driftPolygon.IntersectsWith(purlinCoverWidthPolygon) = True Then
                If driftType = SnowLoadCase.DriftTypes.DriftAcrossBuilding = True Then
                    'if there is an intersection between the drift and purlin cover width polygons then do the following

                    driftRoofSteamCentreOfGravity_Y_mm = driftPolygon.CentreOfGravity.Y
                    ' A drift whose centre of gravity lies before the span's left-hand apex Y is
                    ' taken to sit on the left-hand slope, otherwise on the right-hand slope. Only
                    ' drifts on the same side as the purlin are counted.
                    If driftRoofSteamCentreOfGravity_Y_mm < bayPurlin.SpanABay.LeftHandApexY_mm Then
                        assumedMidBayPosition = BayPurlin.BayPositions.LeftHand
                    Else
                        assumedMidBayPosition = BayPurlin.BayPositions.RightHand
                    End If
                    If purlinBayPosition = assumedMidBayPosition = True Then

                        ' Compares the bounding rectangles of the drift polygon and of the purlin
                        ' cover polygon. Distances are measured in millimetres from the drift's
                        ' deep edge: its top on the left-hand slope, its bottom on the right-hand
                        ' slope.
                        leftHandDriftRectangle = driftPolygon.ToGraphicsPath.GetBounds
                        rightHandDriftRectangle = purlinCoverWidthPolygon.ToGraphicsPath.GetBounds
                        ' Example, left-hand slope: the drift top is at 0 and the purlin cover
                        ' spans 1000 to 2000. The two distances are 1000 mm and 2000 mm.
                        ' Right-hand slope: the drift bottom is at 5000 and the cover spans 3000
                        ' to 4000. The distances are 5000 − 4000 = 1000 mm and 5000 − 3000 = 2000
                        ' mm.
                        If purlinBayPosition = BayPurlin.BayPositions.LeftHand Then
                            driftPolygonLeftHandTopOrRightHandBottom = leftHandDriftRectangle.Top
                            distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm = rightHandDriftRectangle.Top - driftPolygonLeftHandTopOrRightHandBottom
                            distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm = rightHandDriftRectangle.Bottom - driftPolygonLeftHandTopOrRightHandBottom
                        Else
                            driftPolygonLeftHandTopOrRightHandBottom = leftHandDriftRectangle.Bottom
                            distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm = driftPolygonLeftHandTopOrRightHandBottom - rightHandDriftRectangle.Bottom
                            distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm = driftPolygonLeftHandTopOrRightHandBottom - rightHandDriftRectangle.Top
                        End If

                        ' The drift load falls linearly from its peak Sd1 by the gradient per
                        ' metre, so distances are divided by 1000. Example: Sd1 = 2.0 with a
                        ' gradient of 0.5 and distances of 1000 and 2000 mm gives edge loads of
                        ' 1.5 and 1.0. Their mean, 1.25, is the load taken as uniform across the
                        ' purlin.
                        driftUnfactoredSnowLoadPurlinLeftEdge = loadCase.DriftLoad_Sd1_kNm2 - (distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm / 1000) * loadCase.Drift1_UnfactoredSnowDriftLoadGradient
                        driftUnfactoredSnowLoadPurlinRightEdge = loadCase.DriftLoad_Sd1_kNm2 - (distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm / 1000) * loadCase.Drift1_UnfactoredSnowDriftLoadGradient
                        driftUnfactoredSnowLoadPurlin = (driftUnfactoredSnowLoadPurlinLeftEdge + driftUnfactoredSnowLoadPurlinRightEdge) / 2

                        If driftUnfactoredSnowLoadPurlin > worstCase_UnfactoredSnowLoad_kNm2 Then
                            worstCase_UnfactoredSnowLoad_kNm2 = driftUnfactoredSnowLoadPurlin
                        End If

                    End If
                Else
                    ' For a double-span purlin the two bays it covers are BayIndex and BayIndex +
                    ' 1. A single span covers only BayIndex, so both indexes are equal.
                    iMiddleBay1_interiorBay = bayPurlin.BayIndex
                    If bayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                        iMiddleBay2_interiorBay = iMiddleBay1_interiorBay + 1
                    Else
                        iMiddleBay2_interiorBay = iMiddleBay1_interiorBay
                    End If
                    iStartBay = bayPurlin.StartBayIndex
                    ' Example: StartBayIndex 0 with 5 spans gives a finish bay of 4, a first bay
                    ' of span of 1 and a last bay of span of 3. A single-span purlin at bay 2
                    ' fails both tests and is skipped. A double-span purlin at bay 2 reaches bay 3
                    ' and passes.
                    iFinishBay = iStartBay + bayPurlin.NumberOfBaySpans - 1
                    iFirstBayOfSpan = iStartBay + 1
                    iLastBayOfSpan = iFinishBay - 1
                    'just consider drift along span if a bay purlin is either end bay purlin of a span
                    If (iMiddleBay1_interiorBay <= iFirstBayOfSpan OrElse iMiddleBay2_interiorBay >= iLastBayOfSpan) = True Then
                        ' The drift length dimension comes from the shared project instance's
                        ' overall building length, not from this collection's parent.
                        driftingBuildingDimension = Project.SharedInstance.BuildingDimensions
                        ' The obstruction height is reduced by the roof rise over the purlin's
                        ' down-slope cover width from the eaves. A temporary case with the same
                        ' scenario then derives the drift load and length for that height. The
                        ' temporary case is not added to any collection.
                        obstruction_ho_mm = loadCase.ObstructionVerticalHeights_ho1_mm - (bayPurlin.BaySlope_tan * bayPurlin.CoverWidthDownSlopeFromEavesOnSlope_mm)
                        driftLoadCase = New SnowLoadCase
                        driftLoadCase.Parent = loadCase.Parent
                        driftLoadCase.DriftScenario = loadCase.DriftScenario
                        driftLoadCase.HorizontalDimension_b1_mm = CInt(driftingBuildingDimension.OverallLength_mm)
                        driftLoadCase.ObstructionVerticalHeights_ho1_mm = CInt(obstruction_ho_mm)
                        driftLoad_Sd_kNm2 = driftLoadCase.DriftLoad_Sd1_kNm2
                        driftLength_Ls_m = driftLoadCase.DriftLength_Ls1_m

                        ' The same derivation is repeated for the up-slope cover width, giving a
                        ' second height and a second drift load and length.
                        obstruction_ho_mm = loadCase.ObstructionVerticalHeights_ho1_mm - (bayPurlin.BaySlope_tan * bayPurlin.CoverWidthUpSlopeFromEavesOnSlope_mm)
                        driftLoadCase = New SnowLoadCase
                        driftLoadCase.Parent = loadCase.Parent
                        driftLoadCase.DriftScenario = loadCase.DriftScenario
                        driftLoadCase.HorizontalDimension_b1_mm = CInt(driftingBuildingDimension.OverallLength_mm)
                        driftLoadCase.ObstructionVerticalHeights_ho1_mm = CInt(obstruction_ho_mm)
                        Dim large_driftLoad_Sd_kNm2 As Double = driftLoadCase.DriftLoad_Sd1_kNm2
                        Dim large_driftLength_Ls_m As Double = driftLoadCase.DriftLength_Ls1_m

                        ' The loads and lengths from the down-slope and up-slope edges are
                        ' averaged and stored on the bay purlin. A later qualifying case
                        ' overwrites earlier values rather than keeping the larger one.
                        Dim avg_driftLoad_Sd_kNm2 As Double = (driftLoad_Sd_kNm2 + large_driftLoad_Sd_kNm2) / 2
                        Dim avg_driftLength_Ls_m As Double = (driftLength_Ls_m + large_driftLength_Ls_m) / 2
                        bayPurlin.UnfactoredSnowDriftAlongLoad_kNm2 = avg_driftLoad_Sd_kNm2
                        bayPurlin.SnowDriftAlongLength_m = avg_driftLength_Ls_m

                    End If
                End If
            End If

            ' The second drift polygon is checked only when the case marks it applicable. It uses
            ' the same slope-side and edge-distance method as the first drift. Within this block,
            ' driftType is the value read at the start of this case.
            If loadCase.Drift2Applicable = True Then
                driftPolygon = loadCase.Drift2_PlanPolygon
                ' A second drift that misses the purlin cover width skips straight to the next
                ' case.
                If driftPolygon.IntersectsWith(purlinCoverWidthPolygon) = False Then Continue For
                driftRoofSteamCentreOfGravity_Y_mm = driftPolygon.CentreOfGravity.Y
                If driftRoofSteamCentreOfGravity_Y_mm < bayPurlin.SpanABay.LeftHandApexY_mm Then
                    assumedMidBayPosition = BayPurlin.BayPositions.LeftHand
                Else
                    assumedMidBayPosition = BayPurlin.BayPositions.RightHand
                End If
                If purlinBayPosition = assumedMidBayPosition = True Then
                    ' Only across-building drifts produce a candidate from the second polygon. An
                    ' along-building case reaching here adds nothing.
                    If driftType = SnowLoadCase.DriftTypes.DriftAcrossBuilding = True Then

                        leftHandDriftRectangle = driftPolygon.ToGraphicsPath.GetBounds
                        rightHandDriftRectangle = purlinCoverWidthPolygon.ToGraphicsPath.GetBounds
                        If purlinBayPosition = BayPurlin.BayPositions.LeftHand Then
                            driftPolygonLeftHandTopOrRightHandBottom = leftHandDriftRectangle.Top
                            distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm = rightHandDriftRectangle.Top - driftPolygonLeftHandTopOrRightHandBottom
                            distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm = rightHandDriftRectangle.Bottom - driftPolygonLeftHandTopOrRightHandBottom
                        Else
                            driftPolygonLeftHandTopOrRightHandBottom = leftHandDriftRectangle.Bottom
                            distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm = driftPolygonLeftHandTopOrRightHandBottom - rightHandDriftRectangle.Bottom
                            distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm = driftPolygonLeftHandTopOrRightHandBottom - rightHandDriftRectangle.Top
                        End If

                        driftUnfactoredSnowLoadPurlinLeftEdge = loadCase.DriftLoad_Sd2_kNm2 - (distanceBetweenDriftPolygonEdgeAndBuildingCoverEdge_mm / 1000) * loadCase.Drift2_UnfactoredSnowDriftLoadGradient
                        driftUnfactoredSnowLoadPurlinRightEdge = loadCase.DriftLoad_Sd2_kNm2 - (distanceBetweenDriftPolygonEdgeAndPurlinCoverEdge_mm / 1000) * loadCase.Drift2_UnfactoredSnowDriftLoadGradient
                        driftUnfactoredSnowLoadPurlin = (driftUnfactoredSnowLoadPurlinLeftEdge + driftUnfactoredSnowLoadPurlinRightEdge) / 2

                        ' Keeps the larger of this candidate and the running maximum. Ties leave
                        ' the earlier value in place.
                        If driftUnfactoredSnowLoadPurlin > worstCase_UnfactoredSnowLoad_kNm2 Then
                            worstCase_UnfactoredSnowLoad_kNm2 = driftUnfactoredSnowLoadPurlin
                        End If

                    End If

                End If

            End If

        Next
        Return worstCase_UnfactoredSnowLoad_kNm2
    End Function


#Region "Logging"

    ''' <summary>
    ''' Appends a timestamped line to a per-user, per-day log file beside the entry assembly. The
    ''' file is opened in append mode and closed on every call, so nothing stays locked between
    ''' calls. A write failure propagates to the caller.
    ''' </summary>
    Private Sub Log(ByVal logText As String)
        Dim streamWriter As New System.IO.StreamWriter(ApplicationStartupPath() & "\" & System.Environment.UserName & " " & Now().ToString("yyyy-MM-dd") & ".log", True)
        streamWriter.WriteLine(Now().ToString & " : " & logText)
        streamWriter.Close()
    End Sub
    Private Function ApplicationStartupPath() As String
        ' Resolves the folder of the process's entry assembly rather than this library's own
        ' location.
        Return (System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location))
    End Function

#End Region

End Class
#End Region

#Region "Type Converters"
''' <summary>
''' Turns drift origin points into "x:…, y:…" text and back. Only X and Y are carried, so Z is
''' always 0 after a round trip.
''' </summary>
Public Class DriftOriginConverter
    Inherits System.ComponentModel.TypeConverter ' Inherits from System.ComponentModel.TypeConverter 


    ' Overrides the ConvertFrom method of TypeConverter. 
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        ' Parses the X value between "x:" and the following ", ", and the Y value from after "y:"
        ' to the end. Example: "x:12, y:34" gives ix1 = 2 and ix2 = 4, so X = "12"; iy1 = 8 with a
        ' length of 2, so Y = "34". The result is Point3D(12, 34, 0). Text without these markers
        ' produces bad substrings or CInt failures, which throw.
        If TypeOf value Is String Then
            Dim v As String = CType(value, String)
            Dim x As Integer
            Dim ix1 As Integer = v.IndexOf("x:") + 2
            Dim ix2 As Integer = v.IndexOf(", ", ix1)
            Dim lenX As Integer = ix2 - ix1
            x = CInt(v.Substring(ix1, lenX))
            Dim y As Integer
            Dim iy1 As Integer = v.IndexOf("y:") + 2
            Dim lenY As Integer = v.Length - iy1
            y = CInt(v.Substring(iy1, lenY))
            Return New Drawing.Point3D(x, y, 0)
        End If
        ' Non-string inputs are handed to the base TypeConverter.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function


    ' Overrides the ConvertTo method of TypeConverter. 
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(System.String) Then
            If TypeOf (value) Is Drawing.Point3D Then
                Dim p As Drawing.Point3D = CType(value, Drawing.Point3D)
                ' Produces exactly the layout that ConvertFrom parses, so values shown in an
                ' editor can be edited and read back.
                Return String.Format("x:{0}, y:{1}", p.X, p.Y)
            ElseIf TypeOf value Is String Then
                Return value
            End If
        Else
            ' Destinations other than String go to the base converter. A String destination with
            ' an unhandled value returns Nothing.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
        Return Nothing
    End Function
End Class

''' <summary>
''' Maps each drift scenario to a readable caption for property editors and back. Caption text must
''' stay identical between ConvertFrom and ConvertTo, or a saved caption will no longer convert
''' back.
''' </summary>
Public Class DriftScenarioConverter
    Inherits System.ComponentModel.EnumConverter

    ' Must implement a new constructor, passing the enumerator type to base, using typeof().
    Public Sub New(ByVal type As Type)
        ' EnumConverter needs the enum type. A converter attached by attribute receives it through
        ' this constructor.
        MyBase.New(type)
    End Sub


    ' Overrides CanConvertFrom. This allows conversion from a string.
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Accepting strings lets editors feed typed or picked captions to ConvertFrom.
        If sourceType Is GetType(System.String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function


    ' Overrides ConvertFrom. This performs a lookup on the string using a case statement. 
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim stringValue As String = value.ToString()

            ' Captions must match one of these strings exactly.
            Select Case stringValue
                Case "Drift in valleys multispan roof"
                    Return SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof
                Case "Significant obstruction on flat roof"
                    Return SnowLoadCase.DriftScenarios.SignificantObstructionOnFlatRoof
                Case "Significant obstruction on pitched roof"
                    Return SnowLoadCase.DriftScenarios.SignificantObstructionOnPitchedRoof
                Case "Snow behind parapet at eaves"
                    Return SnowLoadCase.DriftScenarios.SnowBehindParapetAtEaves
                Case "Snow drift behind parapet"
                    Return SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof
                Case "Snow in area of abrupt change of height"
                    Return SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
                Case "Snow in area of abrupt change of height, pitched roof"
                    Return SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightPitchedRoof
                Case "Snow on door canopy"
                    Return SnowLoadCase.DriftScenarios.SnowOnDoorCanopy

                Case Else
                    ' Text that is not a known caption goes to EnumConverter, which tries to match
                    ' it as an enum member name. Other text throws there.
                    Return MyBase.ConvertFrom(context, culture, value)
            End Select
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function


    ' Overrides ConvertTo. This performs a lookup on the enumerator value, to return a string. 
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(System.String) Then
            If TypeOf (value) Is SnowLoadCase.DriftScenarios Then
                ' An enum value with no case here falls through to the base converter below, which
                ' yields its member name.
                Select Case CType(value, SnowLoadCase.DriftScenarios)
                    Case SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof
                        Return "Drift in valleys multispan roof"
                    Case SnowLoadCase.DriftScenarios.SignificantObstructionOnFlatRoof
                        Return "Significant obstruction on flat roof"
                    Case SnowLoadCase.DriftScenarios.SignificantObstructionOnPitchedRoof
                        Return "Significant obstruction on pitched roof"
                    Case SnowLoadCase.DriftScenarios.SnowBehindParapetAtEaves
                        Return "Snow behind parapet at eaves"
                    Case SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof
                        Return "Snow drift behind parapet"
                    Case SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
                        Return "Snow in area of abrupt change of height"
                    Case SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightPitchedRoof
                        Return "Snow in area of abrupt change of height, pitched roof"
                    Case SnowLoadCase.DriftScenarios.SnowOnDoorCanopy
                        Return "Snow on door canopy"
                End Select
            ElseIf value Is GetType(System.String) Then
                Return value
            End If
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Maps the two drift types to readable captions and back for property editors, in the same way as
''' the scenario converter.
''' </summary>
Public Class DriftTypeConverter
    Inherits System.ComponentModel.EnumConverter


    ' Must implement a new constructor, passing the enumerator type to base, using typeof().
    Public Sub New(ByVal type As Type)
        ' Receives the enum type from the attribute machinery and passes it to EnumConverter.
        MyBase.New(type)
    End Sub


    ' Overrides CanConvertFrom. This allows conversion from a string.
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(System.String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function


    ' Overrides ConvertFrom. This performs a lookup on the string using a case statement. 
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim stringValue As String = value.ToString()

            ' Captions must match exactly. Other text goes to EnumConverter's member-name parsing.
            Select Case stringValue
                Case "Drift Along Building"
                    Return SnowLoadCase.DriftTypes.DriftAlongBuilding
                Case "Drift Across Building"
                    Return SnowLoadCase.DriftTypes.DriftAcrossBuilding
                Case Else
                    Return MyBase.ConvertFrom(context, culture, value)
            End Select
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function


    ' Overrides ConvertTo. This performs a lookup on the enumerator value, to return a string. 
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        ' Known drift types return their captions. For a String destination, any other value leads
        ' to Nothing, not to the base converter.
        If destinationType Is GetType(System.String) Then
            If TypeOf (value) Is SnowLoadCase.DriftTypes Then
                Select Case CType(value, SnowLoadCase.DriftTypes)
                    Case SnowLoadCase.DriftTypes.DriftAlongBuilding
                        Return "Drift Along Building"
                    Case SnowLoadCase.DriftTypes.DriftAcrossBuilding
                        Return "Drift Across Building"
                End Select
            ElseIf TypeOf value Is String Then
                Return value
            End If
        Else
            ' Only destinations other than String use the base EnumConverter conversion.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
        Return Nothing
    End Function
End Class
#End Region

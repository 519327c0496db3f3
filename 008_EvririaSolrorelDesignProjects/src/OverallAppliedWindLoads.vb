Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports Evriria.Drawing
''' <summary>
''' Works out roof wind loads for the project held as Parent and turns them into loads on a
''' single purlin. Calculate walks the tree of frames, faces and zones, and
''' CalculateUnfactoredAppliedWindLoads then reads the zone loads that it left behind, so
''' Calculate has to run first. For one frame and one purlin, each zone area is overlapped with
''' the purlin's span cover polygon, zone load × overlap area is added up, and the sum is
''' divided by cover width × span. The worst value for each face and over all faces is kept in
''' two result objects, one for pressure and one for uplift, and both are replaced on every
''' call.
''' </summary>
Public Class OverallAppliedWindLoads
    Private _parent As Object = Nothing
    Private _roofOverallAppliedWindLoadFrames As OverallAppliedWindLoadFrames = Nothing

    Private _unfactoredPressureLoads As UnfactoredAppliedWindLoads
    Private _unfactoredUpliftLoads As UnfactoredAppliedWindLoads

    ''' <summary>
    ''' The purlin calculation reads this flag from Project.SharedInstance, not from this
    ''' object, so the shared project's value is the one that counts.
    ''' </summary>
    Private _applyWindPressuresToPurlins As Boolean = False

#Region "Public Properties and Methods"
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property
    Public Property RoofOverallAppliedWindLoadFrames() As OverallAppliedWindLoadFrames
        Get
            RoofOverallAppliedWindLoadFrames = _roofOverallAppliedWindLoadFrames
        End Get
        Set(ByVal Value As OverallAppliedWindLoadFrames)
            _roofOverallAppliedWindLoadFrames = Value
        End Set
    End Property
    Public Property UnfactoredPressureLoads() As UnfactoredAppliedWindLoads
        Get
            UnfactoredPressureLoads = _unfactoredPressureLoads
        End Get
        Set(ByVal Value As UnfactoredAppliedWindLoads)
            _unfactoredPressureLoads = Value
        End Set
    End Property
    Public Property UnfactoredUpliftLoads() As UnfactoredAppliedWindLoads
        Get
            UnfactoredUpliftLoads = _unfactoredUpliftLoads
        End Get
        Set(ByVal Value As UnfactoredAppliedWindLoads)
            _unfactoredUpliftLoads = Value
        End Set
    End Property
    Public Property ApplyWindPressuresToPurlins() As Boolean
        Get
            ApplyWindPressuresToPurlins = _applyWindPressuresToPurlins
        End Get
        Set(ByVal Value As Boolean)
            _applyWindPressuresToPurlins = Value
        End Set
    End Property


    Public Sub New()
        MyBase.New()
        _roofOverallAppliedWindLoadFrames = New OverallAppliedWindLoadFrames(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Sub Calculate()
        ' Parent must hold the Project; any other object fails this cast.
        Dim parentProject As Project = CType(_parent, Project)

        _roofOverallAppliedWindLoadFrames.Calculate(parentProject)
    End Sub

    Public Sub CalculateUnfactoredAppliedWindLoads( _
      ByVal frameIndex As Integer, ByVal bayPurlin As BayPurlin, ByVal alongTheBuildingBays As Boolean)

        ' Software adds wind pressure to purlin
        Dim applyWindPressuresToPurlins_UK As Boolean = (Project.SharedInstance.OverallAppliedWindLoads.ApplyWindPressuresToPurlins)

        ' New result objects on each call, so nothing carries over from the previous purlin or
        ' frame.
        _unfactoredPressureLoads = New UnfactoredAppliedWindLoads
        _unfactoredUpliftLoads = New UnfactoredAppliedWindLoads

        ' Converted from mm to m: 1500 mm gives 1.5 m.
        Dim coverWidth_m As Double = (bayPurlin.CoverWidthOnSlope_mm / 1000)
        '           Span A
        ' load bearing length = coverWidth_m * spanA_m
        ' Bay A polygon
        Dim isDoubleSpan As Boolean = (bayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan)
        Dim bayAPolygonOnSlope As Polygon2DF = bayPurlin.spanACoverZoneOnSlopeToPolygon2DF
        Dim spanA_m As Double = (bayPurlin.SpanA_mm / 1000)

        '           Span B
        '           Bay B polygon
        Dim spanB_m As Double
        Dim bayBPolygonOnSlope As Polygon2DF
        ' For a single span the span B polygon stays Nothing and spanB_m stays 0; every later
        ' use of them is guarded by isDoubleSpan.
        If isDoubleSpan Then
            bayBPolygonOnSlope = bayPurlin.SpanBCoverZoneOnSlopeToPolygon2DF
            spanB_m = (bayPurlin.SpanB_mm / 1000)
        End If

        ' These running maxima start at 0, so the overall worst cases are never negative.
        ' Despite the _kN names, they collect the per-face values after division.
        Dim totalBayAWorstCasePressure_kN As Double = 0
        Dim totalBayAWorstCaseSuction_kN As Double = 0

        ' With no frames calculated, the face loop is skipped and both worst cases stay 0.
        If _roofOverallAppliedWindLoadFrames.Count > 0 Then
            ' frameIndex is a zero-based position in the frames collection, one less than the
            ' FrameNumber.
            Dim overallAppliedWindloadFrame As OverallAppliedWindLoadFrame = _roofOverallAppliedWindLoadFrames(frameIndex)

            ' Exactly four faces are read, which matches OverallAppliedWindLoadFaces.Calculate
            ' always building four.
            For faceIndex As Integer = 0 To 3
                Dim face As OverallAppliedWindLoadFace = overallAppliedWindloadFrame.OverallAppliedWindLoadFaces(faceIndex)

                ' Reset for each face, so each face's result covers only its own zones.
                Dim totalBayAPressure_kN As Double = 0
                Dim totalBayASuction_kN As Double = 0
                Dim totalBayBPressure_kN As Double = 0
                Dim totalBayBSuction_kN As Double = 0
                For Each zone As OverallAppliedWindLoadZone In face.OverallAppliedWindLoadZones
                    Dim zonePressure_kN As Double = zone.OverallAppliedLoad_Pressure
                    Dim zoneSuction_kN As Double = zone.OverallAppliedLoad_Suction

                    ' A zone can have several areas; each one adds its overlap with span A,
                    ' and with span B for a double span, into that span's totals.
                    For Each zoneArea As ZoneArea In zone.ZoneDimensions.ZoneAreas
                        CalculateSpanLoads( _
                            bayAPolygonOnSlope, zoneArea, zonePressure_kN, zoneSuction_kN, applyWindPressuresToPurlins_UK, _
                            totalBayAPressure_kN, totalBayASuction_kN)

                        If isDoubleSpan Then CalculateSpanLoads( _
                            bayBPolygonOnSlope, zoneArea, zonePressure_kN, zoneSuction_kN, applyWindPressuresToPurlins_UK, _
                            totalBayBPressure_kN, totalBayBSuction_kN)
                    Next zoneArea
                Next zone

                ' The divisor is cover width × span: a 1.5 m cover width on a 6 m span gives
                ' 9, so a 4.5 kN total becomes 0.5. A zero cover width or span gives Infinity
                ' or NaN rather than an exception.
                Dim coverLength_m As Double = (coverWidth_m * spanA_m)
                Dim worstCaseBayApressure_kNPerM As Double = (totalBayAPressure_kN / coverLength_m)
                ' Abs stores suction as a positive magnitude, so -2.7 / 9 becomes 0.3.
                ' Pressure is not made positive and can stay negative.
                Dim worstCaseBayAsuction_kNPerM As Double = System.Math.Abs(totalBayASuction_kN / coverLength_m)

                If isDoubleSpan Then
                    coverLength_m = (coverWidth_m * spanB_m)
                    Dim worstCaseBayBpressure_kNPerM As Double = (totalBayBPressure_kN / coverLength_m)
                    ' For a double span the larger span governs: span A at 0.5 and span B at
                    ' 0.6 keep 0.6.
                    If worstCaseBayBpressure_kNPerM > worstCaseBayApressure_kNPerM Then worstCaseBayApressure_kNPerM = worstCaseBayBpressure_kNPerM

                    Dim worstCaseBayBsuction_kNPerM As Double = System.Math.Abs(totalBayBSuction_kN / coverLength_m)
                    If worstCaseBayBsuction_kNPerM > worstCaseBayAsuction_kNPerM Then worstCaseBayAsuction_kNPerM = worstCaseBayBsuction_kNPerM
                End If


                ' Face positions 0 to 3 map to the Face1 to Face4 result fields.
                Select Case faceIndex
                    Case 0
                        _unfactoredPressureLoads.UnfactoredLoad_Face1_kNm2 = worstCaseBayApressure_kNPerM
                        _unfactoredUpliftLoads.UnfactoredLoad_Face1_kNm2 = worstCaseBayAsuction_kNPerM
                    Case 1
                        _unfactoredPressureLoads.UnfactoredLoad_Face2_kNm2 = worstCaseBayApressure_kNPerM
                        _unfactoredUpliftLoads.UnfactoredLoad_Face2_kNm2 = worstCaseBayAsuction_kNPerM
                    Case 2
                        _unfactoredPressureLoads.UnfactoredLoad_Face3_kNm2 = worstCaseBayApressure_kNPerM
                        _unfactoredUpliftLoads.UnfactoredLoad_Face3_kNm2 = worstCaseBayAsuction_kNPerM
                    Case 3
                        _unfactoredPressureLoads.UnfactoredLoad_Face4_kNm2 = worstCaseBayApressure_kNPerM
                        _unfactoredUpliftLoads.UnfactoredLoad_Face4_kNm2 = worstCaseBayAsuction_kNPerM
                End Select

                ' The largest value over the four faces becomes the worst case; because the
                ' starting value is 0, faces with only negative pressure leave 0.
                If worstCaseBayApressure_kNPerM > totalBayAWorstCasePressure_kN Then totalBayAWorstCasePressure_kN = worstCaseBayApressure_kNPerM
                If worstCaseBayAsuction_kNPerM > totalBayAWorstCaseSuction_kN Then totalBayAWorstCaseSuction_kN = worstCaseBayAsuction_kNPerM
            Next

        End If

        _unfactoredPressureLoads.UnfactoredLoad_WorstCase_kNm2 = totalBayAWorstCasePressure_kN
        _unfactoredUpliftLoads.UnfactoredLoad_WorstCase_kNm2 = totalBayAWorstCaseSuction_kN

    End Sub

    Private Sub CalculateSpanLoads( _
        ByVal spanZonePolygon As Polygon2DF, ByVal zoneArea As ZoneArea, _
        ByVal zonePressureLoad_kN As Double, ByVal zoneSuctionLoad_kN As Double, _
        ByVal applyWindPressuresToPurlins As Boolean, _
        ByRef totalSpanPressureLoad_kN As Double, ByRef totalSpanSuctionLoad_kN As Double _
        )

        ' Only the part of the zone area that lies inside this span's cover polygon loads the
        ' span.
        Dim spanZoneAreaPolygon As Polygon2DF = zoneArea.PlanPolygon.Intersect(spanZonePolygon)
        If Not spanZoneAreaPolygon.IsEmpty Then
            ' Area is in mm² and is divided by 1,000,000 for m², then negated: a polygon whose
            ' Area reads -2,000,000 gives 2 m².
            Dim spanZoneArea_m2 As Double = (-(spanZoneAreaPolygon.Area / 1000000))

            ' For example, a zone load of 0.6 on 2 m² gives 1.2 kN.
            Dim zoneSpanPressure_kN As Double = zonePressureLoad_kN * spanZoneArea_m2
            Dim zoneSpanSuction_kN As Double = zoneSuctionLoad_kN * spanZoneArea_m2
            ' Pressure is added only when the flag is set, so with the flag off every pressure
            ' result is 0, while suction is always added.
            If applyWindPressuresToPurlins Then totalSpanPressureLoad_kN = totalSpanPressureLoad_kN + zoneSpanPressure_kN
            totalSpanSuctionLoad_kN = totalSpanSuctionLoad_kN + zoneSpanSuction_kN
        End If

    End Sub

#End Region

#Region "Private Methods"
    Private Sub Log(ByVal logText As String)
        Dim sw As New IO.StreamWriter(ApplicationStartupPath() & "\" & Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
        sw.WriteLine(Now.ToString & " : " & logText)
        sw.Close()
    End Sub
    Private Function ApplicationStartupPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location)
    End Function
#End Region

End Class

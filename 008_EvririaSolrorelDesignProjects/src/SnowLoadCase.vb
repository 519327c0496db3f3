Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' One local snow drift load case to BS 6399-3. The user gives the drift type and scenario, the
''' horizontal dimensions b1 to b3 and the obstruction heights ho1 and ho2, all in millimetres,
''' and places each drift on plan by its origin. For drift n with height h, the drift length is
''' Ls = 5h, limited to 15 m and, except at obstructions, to b1 (in a valley to b3). The shape
''' coefficient is u = 2h / So, limited to 5 and, except at obstructions, to 2b / Ls (in a valley
''' to 2 b3 / (b1 + b2)), where b is the larger of b1 and b2. The peak drift load is Sd = u × So,
''' with So the site snow load of the parent collection, falling linearly to nothing over Ls.
''' </summary>
Public Class SnowLoadCase

    <TypeConverter(GetType(DriftTypeConverter))> Public Enum DriftTypes
        DriftAcrossBuilding
        DriftAlongBuilding
    End Enum

    <TypeConverter(GetType(DriftScenarioConverter))> Public Enum DriftScenarios
        DriftInValleysMultispanRoof
        SnowBehindParapetAtEaves
        SnowInAreaOfAbruptChangeOfHeightPitchedRoof
        SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
        SnowDriftBehindParapetFlatRoof
        SignificantObstructionOnFlatRoof
        SignificantObstructionOnPitchedRoof
        SnowOnDoorCanopy
    End Enum

#Region "Inputs"
    <XmlIgnore()> Public Property Parent As Object = Nothing
    Public Property DriftType As DriftTypes = DriftTypes.DriftAcrossBuilding
    Public Property DriftScenario As DriftScenarios = DriftScenarios.DriftInValleysMultispanRoof
    Public Property HorizontalDimension_b1_mm As Integer
    Public Property HorizontalDimension_b2_mm As Integer
    Public Property HorizontalDimension_b3_mm As Integer
    Public Property ObstructionVerticalHeights_ho1_mm As Integer
    Public Property ObstructionVerticalHeights_ho2_mm As Integer
    <TypeConverter(GetType(DriftOriginConverter))> Public Property Drift1_Origin_mm As Drawing.Point3D = New Drawing.Point3D(0, 0, 0)
    <TypeConverter(GetType(DriftOriginConverter))> Public Property Drift2_Origin_mm As Drawing.Point3D = New Drawing.Point3D(0, 0, 0)

    Public ReadOnly Property HorizontalDimension_b1_m() As Double
        Get
            Return HorizontalDimension_b1_mm / 1000
        End Get
    End Property
    Public ReadOnly Property HorizontalDimension_b2_m() As Double
        Get
            Return HorizontalDimension_b2_mm / 1000
        End Get
    End Property
    Public ReadOnly Property HorizontalDimension_b3_m() As Double
        Get
            Return HorizontalDimension_b3_mm / 1000
        End Get
    End Property
    Public ReadOnly Property ObstructionVerticalHeights_ho1_m() As Double
        Get
            Return ObstructionVerticalHeights_ho1_mm / 1000
        End Get
    End Property
    Public ReadOnly Property ObstructionVerticalHeights_ho2_m() As Double
        Get
            Return ObstructionVerticalHeights_ho2_mm / 1000
        End Get
    End Property
#End Region

#Region "Case"
    ''' <summary>
    ''' One-based position in the parent collection, 0 outside one.
    ''' </summary>
    Public ReadOnly Property CaseNumber() As Integer
        Get
            Dim cases As SnowLoadCases = TryCast(Parent, SnowLoadCases)
            If cases Is Nothing Then Return 0
            Return cases.IndexOf(Me) + 1
        End Get
    End Property
    Public ReadOnly Property FormattedCaseNumber() As String
        Get
            Return "Case " & CaseNumber.ToString
        End Get
    End Property
    Public ReadOnly Property FormattedDrift1_Position_mm() As String
        Get
            Return New DriftOriginConverter().ConvertToString(Drift1_Origin_mm)
        End Get
    End Property
    Public ReadOnly Property FormattedDrift2_Position_mm() As String
        Get
            If Not Drift2Applicable Then Return ""
            Return New DriftOriginConverter().ConvertToString(Drift2_Origin_mm)
        End Get
    End Property
    ''' <summary>
    ''' Valleys and significant obstructions drift on both sides, so they have a second drift.
    ''' </summary>
    Public ReadOnly Property Drift2Applicable() As Boolean
        Get
            Select Case DriftScenario
                Case DriftScenarios.DriftInValleysMultispanRoof, DriftScenarios.SignificantObstructionOnFlatRoof, DriftScenarios.SignificantObstructionOnPitchedRoof
                    Return True
            End Select
            Return False
        End Get
    End Property
#End Region

#Region "Drift calculation"
    Private ReadOnly Property SiteSnowLoad_So_kNm2() As Double
        Get
            Return DirectCast(Parent, SnowLoadCases).SiteSnowLoad_So_kNm2
        End Get
    End Property
    Private ReadOnly Property IsObstruction() As Boolean
        Get
            Return DriftScenario = DriftScenarios.SignificantObstructionOnFlatRoof OrElse DriftScenario = DriftScenarios.SignificantObstructionOnPitchedRoof
        End Get
    End Property
    Private Function DriftHeight_m(ByVal drift As Integer) As Double
        If drift = 2 Then
            If Not Drift2Applicable Then Return 0
            Return ObstructionVerticalHeights_ho2_m
        End If
        Return ObstructionVerticalHeights_ho1_m
    End Function
    Private Function DriftLength_m(ByVal drift As Integer) As Double
        Dim length_m As Double = Math.Min(5 * DriftHeight_m(drift), 15)
        If DriftScenario = DriftScenarios.DriftInValleysMultispanRoof Then
            length_m = Math.Min(length_m, HorizontalDimension_b3_m)
        ElseIf Not IsObstruction Then
            length_m = Math.Min(length_m, HorizontalDimension_b1_m)
        End If
        Return Math.Max(length_m, 0)
    End Function
    ''' <summary>
    ''' Example: So 0.6 kN/m², h 1.5 m and b1 = b2 = 20 m on an abrupt change of height give Ls 7.5
    ''' m and u = min(5, 5, 5.33) = 5, so Sd = 3 kN/m².
    ''' </summary>
    Private Function ShapeCoefficient(ByVal drift As Integer) As Double
        Dim so As Double = SiteSnowLoad_So_kNm2
        Dim length_m As Double = DriftLength_m(drift)
        If so <= 0 OrElse length_m <= 0 Then Return 0
        Dim u As Double = Math.Min(2 * DriftHeight_m(drift) / so, 5)
        If DriftScenario = DriftScenarios.DriftInValleysMultispanRoof Then
            Dim b12 As Double = HorizontalDimension_b1_m + HorizontalDimension_b2_m
            If b12 > 0 Then u = Math.Min(u, 2 * HorizontalDimension_b3_m / b12)
        ElseIf Not IsObstruction Then
            u = Math.Min(u, 2 * Math.Max(HorizontalDimension_b1_m, HorizontalDimension_b2_m) / length_m)
        End If
        Return u
    End Function

    Public ReadOnly Property ShapeCoefficient_u1() As Double
        Get
            Return ShapeCoefficient(1)
        End Get
    End Property
    Public ReadOnly Property ShapeCoefficient_u2() As Double
        Get
            Return ShapeCoefficient(2)
        End Get
    End Property
    Public ReadOnly Property DriftLoad_Sd1_kNm2() As Double
        Get
            Return ShapeCoefficient_u1 * SiteSnowLoad_So_kNm2
        End Get
    End Property
    Public ReadOnly Property DriftLoad_Sd2_kNm2() As Double
        Get
            Return ShapeCoefficient_u2 * SiteSnowLoad_So_kNm2
        End Get
    End Property
    Public ReadOnly Property DriftLength_Ls1_m() As Double
        Get
            Return DriftLength_m(1)
        End Get
    End Property
    Public ReadOnly Property DriftLength_Ls2_m() As Double
        Get
            Return DriftLength_m(2)
        End Get
    End Property
    Public ReadOnly Property DriftLength_Ls1_mm() As Double
        Get
            Return DriftLength_Ls1_m * 1000
        End Get
    End Property
    Public ReadOnly Property DriftLength_Ls2_mm() As Double
        Get
            Return DriftLength_Ls2_m * 1000
        End Get
    End Property
    ''' <summary>
    ''' Fall of the first drift's load per metre from its peak.
    ''' </summary>
    Public ReadOnly Property Drift1_UnfactoredSnowDriftLoadGradient() As Double
        Get
            If DriftLength_Ls1_m <= 0 Then Return 0
            Return DriftLoad_Sd1_kNm2 / DriftLength_Ls1_m
        End Get
    End Property
    ''' <summary>
    ''' Fall of the second drift's load per metre from its peak.
    ''' </summary>
    Public ReadOnly Property Drift2_UnfactoredSnowDriftLoadGradient() As Double
        Get
            If DriftLength_Ls2_m <= 0 Then Return 0
            Return DriftLoad_Sd2_kNm2 / DriftLength_Ls2_m
        End Get
    End Property
    ''' <summary>
    ''' A drift lies along the whole obstruction: the building length for a drift across the
    ''' building, the building width for one along it.
    ''' </summary>
    Public ReadOnly Property DriftWidth_Ws1_mm() As Double
        Get
            Dim cases As SnowLoadCases = TryCast(Parent, SnowLoadCases)
            Dim project As Project = Nothing
            If cases IsNot Nothing Then project = TryCast(cases.Parent, Project)
            If project Is Nothing Then Return 0
            If DriftType = DriftTypes.DriftAcrossBuilding Then Return project.BuildingDimensions.OverallLength_mm
            Return project.BuildingDimensions.OverallWidth_mm
        End Get
    End Property
    Public ReadOnly Property DriftWidth_Ws2_mm() As Double
        Get
            If Not Drift2Applicable Then Return 0
            Return DriftWidth_Ws1_mm
        End Get
    End Property
#End Region

#Region "Plan outlines"
    ''' <summary>
    ''' Rectangle from the drift origin: a drift across the building runs its length in Y and its
    ''' width in X, a drift along the building the other way round.
    ''' </summary>
    Private Function DriftPolygon(ByVal origin As Drawing.Point3D, ByVal length_mm As Double, ByVal width_mm As Double) As Drawing.Polygon2DF
        Dim dx As Single = CSng(width_mm)
        Dim dy As Single = CSng(length_mm)
        If DriftType = DriftTypes.DriftAlongBuilding Then
            dx = CSng(length_mm)
            dy = CSng(width_mm)
        End If
        Return New Drawing.Polygon2DF(New System.Drawing.PointF(origin.X, origin.Y), _
                                      New System.Drawing.PointF(origin.X, origin.Y + dy), _
                                      New System.Drawing.PointF(origin.X + dx, origin.Y + dy), _
                                      New System.Drawing.PointF(origin.X + dx, origin.Y))
    End Function
    Public ReadOnly Property Drift1_PlanToPolygon2DF() As Drawing.Polygon2DF
        Get
            Return DriftPolygon(Drift1_Origin_mm, DriftLength_Ls1_mm, DriftWidth_Ws1_mm)
        End Get
    End Property
    Public ReadOnly Property Drift2_PlanToPolygon2DF() As Drawing.Polygon2DF
        Get
            Return DriftPolygon(Drift2_Origin_mm, DriftLength_Ls2_mm, DriftWidth_Ws2_mm)
        End Get
    End Property
    Public ReadOnly Property Drift1_PlanPolygon() As Drawing.Polygon2DF
        Get
            Return Drift1_PlanToPolygon2DF
        End Get
    End Property
    Public ReadOnly Property Drift2_PlanPolygon() As Drawing.Polygon2DF
        Get
            Return Drift2_PlanToPolygon2DF
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

End Class

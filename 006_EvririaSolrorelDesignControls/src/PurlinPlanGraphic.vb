Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Evriria.Drawing

''' <summary>
''' Plan-view graphic for one purlin: a flat rectangle along the start-to-end line, rotated about
''' m_position when drawn, with optional overlays switched by the _viewPurlin flags. Draw and
''' HitTest both start from Path, so changing the rectangle there moves both together. ToDXF instead
''' works from the separate DXF coordinate pair.
''' </summary>
Public Class PurlinPlanGraphic
    Inherits MultibeamGraphic

#Region "Constructers"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Start is assigned before end, and each setter recomputes Rotation from both points. The
    ''' rotation is therefore only correct after the second assignment; with start alone it is
    ''' measured against whatever end was held before.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR)
        Me.New()
        Me.StartCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
    End Sub

    ''' <summary>
    ''' Rotation comes from the start-to-end angle through the coordinate setters. SectionDepth_mm
    ''' and FlangeWidth_mm go through properties, while the other section sizes are written straight
    ''' to fields. The two full constructors are the only places in this class that set the overlay
    ''' data (cover polygon, spans, restraint counts, run number), so graphics built with the
    ''' shorter constructors draw overlays from whatever those fields already hold.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
                   ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
                   ByVal middleWebHeight_mm As Single, ByVal thickness_mm As Single, _
                   ByVal lipWidth_mm As Single, ByVal lipHeight_mm As Single, _
                   ByVal webArcRadiusOuter_mm As Single, ByVal webArcRadiusInner_mm As Single, _
                   ByVal flangeArcRadiusOuter_mm As Single, ByVal flangeArcRadiusInner_mm As Single, _
                   ByVal webIndent_mm As Single, ByVal outerWebHeight_mm As Single, _
                   ByVal backOfWebOnLeft As Boolean, ByVal dimensionVisible As Boolean, ByVal dimensionFromEaves As Boolean, ByVal dimensionText As String, ByVal sectionFailed As Boolean, ByVal coverAreaPolygon As Polygon2DF, ByVal sleevedToPreviousBayPurlin As Boolean, _
                   ByVal isPurlinInStartBay As Boolean, ByVal rafterStay As Boolean, _
                   ByVal selectedNumberOfRestraintsA As Integer, ByVal selectedNumberOfRestraintsB As Integer, _
                   ByVal spanType As Projects.BayPurlin.SpanTypes, ByVal centresUpSlopeOnPlan_mm As Double, _
                   ByVal multibeamSectionKey As String, ByVal sectionColor As Color, _
                   ByVal spanA As Double, ByVal spanB As Double, ByVal restraintType As String, _
                   ByVal purlinRunNumber As Integer)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        Me.m_middleWebHeight_mm = middleWebHeight_mm
        Me.m_thickness_mm = thickness_mm
        Me.m_lipWidth_mm = lipWidth_mm
        Me.m_lipHeight_mm = lipHeight_mm
        Me.m_webArcRadiusOuter_mm = webArcRadiusOuter_mm
        Me.m_webArcRadiusInner_mm = webArcRadiusInner_mm
        Me.m_flangeArcRadiusOuter_mm = flangeArcRadiusOuter_mm
        Me.m_flangeArcRadiusInner_mm = flangeArcRadiusInner_mm
        Me.m_webIndent_mm = webIndent_mm
        Me.m_outerWebHeight_mm = outerWebHeight_mm
        Me._backOfWebOnLeft = backOfWebOnLeft
        Me._dimensionVisible = dimensionVisible
        Me._dimensionFromEaves = dimensionFromEaves
        Me._dimensionText = dimensionText
        Me._sectionFailed = sectionFailed
        Me._coverAreaPolygon = coverAreaPolygon
        Me._sleevedToPreviousBayPurlin = sleevedToPreviousBayPurlin
        Me._isPurlinInStartBay = isPurlinInStartBay
        Me._rafterStay = rafterStay
        Me._selectedNumberOfRestraintsA = selectedNumberOfRestraintsA
        Me._selectedNumberOfRestraintsB = selectedNumberOfRestraintsB
        Me._spantype = spanType
        Me._centresUpSlopeOnPlan_mm = centresUpSlopeOnPlan_mm
        Me._multibeamSectionKey = multibeamSectionKey
        Me._sectionColor = sectionColor
        Me._spanA = spanA
        Me._spanB = spanB
        Me._restraintType = restraintType
        Me._purlinRunNumber = purlinRunNumber
    End Sub

    ''' <summary>
    ''' Rotation is assigned after the coordinates, so the explicit value replaces the angle the
    ''' coordinate setters derived from the two points.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, ByVal rotation As Single)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        Me.Rotation = rotation
    End Sub

    ''' <summary>
    ''' Does the same assignments as the unrotated full constructor, but chains through the rotation
    ''' overload so the explicit rotation wins over the derived angle. Keep both full constructors
    ''' in step when adding a field.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
               ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
               ByVal middleWebHeight_mm As Single, ByVal thickness_mm As Single, _
               ByVal lipWidth_mm As Single, ByVal lipHeight_mm As Single, _
               ByVal webArcRadiusOuter_mm As Single, ByVal webArcRadiusInner_mm As Single, _
               ByVal flangeArcRadiusOuter_mm As Single, ByVal flangeArcRadiusInner_mm As Single, _
               ByVal webIndent_mm As Single, ByVal outerWebHeight_mm As Single, _
               ByVal backOfWebOnLeft As Boolean, ByVal dimensionVisible As Boolean, ByVal dimensionFromEaves As Boolean, ByVal dimensionText As String, ByVal sectionFailed As Boolean, ByVal rotation As Single, ByVal coverAreaPolygon As Polygon2DF, ByVal sleevedToPreviousBayPurlin As Boolean, _
               ByVal isPurlinInStartBay As Boolean, ByVal rafterStay As Boolean, _
               ByVal selectedNumberOfRestraintsA As Integer, ByVal selectedNumberOfRestraintsB As Integer, _
               ByVal spanType As Projects.BayPurlin.SpanTypes, ByVal centresUpSlopeOnPlan_mm As Double, _
               ByVal multibeamSectionKey As String, ByVal sectionColor As Color, _
               ByVal spanA As Double, ByVal spanB As Double, ByVal restraintType As String, _
               ByVal purlinRunNumber As Integer)
        Me.New(startCoordinates_mm, endCoordinates_mm, rotation)
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        Me.m_middleWebHeight_mm = middleWebHeight_mm
        Me.m_thickness_mm = thickness_mm
        Me.m_lipWidth_mm = lipWidth_mm
        Me.m_lipHeight_mm = lipHeight_mm
        Me.m_webArcRadiusOuter_mm = webArcRadiusOuter_mm
        Me.m_webArcRadiusInner_mm = webArcRadiusInner_mm
        Me.m_flangeArcRadiusOuter_mm = flangeArcRadiusOuter_mm
        Me.m_flangeArcRadiusInner_mm = flangeArcRadiusInner_mm
        Me.m_webIndent_mm = webIndent_mm
        Me.m_outerWebHeight_mm = outerWebHeight_mm
        Me._backOfWebOnLeft = backOfWebOnLeft
        Me._dimensionVisible = dimensionVisible
        Me._dimensionFromEaves = dimensionFromEaves
        Me._dimensionText = dimensionText
        Me._sectionFailed = sectionFailed
        Me._coverAreaPolygon = coverAreaPolygon
        Me._sleevedToPreviousBayPurlin = sleevedToPreviousBayPurlin
        Me._isPurlinInStartBay = isPurlinInStartBay
        Me._rafterStay = rafterStay
        Me._selectedNumberOfRestraintsA = selectedNumberOfRestraintsA
        Me._selectedNumberOfRestraintsB = selectedNumberOfRestraintsB
        Me._spantype = spanType
        Me._centresUpSlopeOnPlan_mm = centresUpSlopeOnPlan_mm
        Me._multibeamSectionKey = multibeamSectionKey
        Me._sectionColor = sectionColor
        Me._spanA = spanA
        Me._spanB = spanB
        Me._restraintType = restraintType
        Me._purlinRunNumber = purlinRunNumber
    End Sub
#End Region

#Region "Public Properties"
#Region "Geometry"
    Public Overrides Property StartCoordinates_mm() As Point3DR
        Get
            Return MyBase.StartCoordinates_mm
        End Get
        Set(ByVal value As Point3DR)
            MyBase.StartCoordinates_mm = value
            ' Moving either point re-aims the graphic, and any explicit Rotation set earlier is
            ' discarded.
            Me.Rotation = Line2DF.AngleF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
        End Set
    End Property

    Public Overrides Property EndCoordinates_mm() As Point3DR
        Get
            Return MyBase.EndCoordinates_mm
        End Get
        Set(ByVal value As Point3DR)
            MyBase.EndCoordinates_mm = value
            Me.Rotation = Line2DF.AngleF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
        End Set
    End Property
#End Region
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The hit area is the unrotated Path bounds grown by 1/zoom on every side and rounded to whole
    ''' units, then rotated about the rounded position exactly as Draw rotates. For example, zoom
    ''' 0.25 grows each side by 4, so a 6000 by 65 purlin tests as 6008 by 73. The point must be in
    ''' the same model coordinates as Path.
    ''' </summary>
    Public Overrides Function HitTest(ByVal zoom As Single, ByVal pt As Point) As Boolean
        Dim g As New GraphicsPath
        Dim m As New Matrix

        'Get the rectangle defining the shape to hit test
        Dim hitPath As GraphicsPath = Path()
        Dim r As RectangleF = hitPath.GetBounds
        hitPath.Dispose()
        'Inflate the rectangle proportionally with Zoom
        r.Inflate(1 / zoom, 1 / zoom)
        'Add the proportionally inflated rectangle to the graphics path g
        g.AddRectangle(System.Drawing.Rectangle.Round(r))
        If Not Me.m_rotation = 0 Then
            m.RotateAt(m_rotation, _
                       New PointF(CInt(Me.m_position.X), CInt(Me.m_position.Y)), _
                       Drawing2D.MatrixOrder.Append)
        End If
        'Rotate/translate the inflated rectangle path g
        g.Transform(m)
        'Test if the point is visible in the global context
        Dim hit As Boolean = g.IsVisible(pt.X, pt.Y)
        g.Dispose()
        m.Dispose()
        Return hit
    End Function

    ''' <summary>
    ''' Draws inside a graphics container, so the smoothing mode and rotation set here are undone at
    ''' EndContainer and never reach the next graphic. Layers are painted in a fixed order (section,
    ''' connections, stays, restraints, label, cover zone), so later layers sit on top. All overlay
    ''' offsets are model millimetres in the purlin's own unrotated frame.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        ' This is the straight plan distance between the two points; start (0,0) and end
        ' (3000,4000) give 5000.
        Dim sectionLength_mm As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)

        ' The half length is used only for the single restraint of a span type 1 purlin.
        Dim d_mid As Single = sectionLength_mm / 2
        Dim x As Single
        ' x is the start X rounded to a whole unit; stay and restraint marks are placed from it,
        ' while connection marks are placed from the rounded position.
        x = CInt(m_startCoordinates_mm.X)

        ' This brush is only used for the label text.
        Dim b As New SolidBrush(Me._sectionColor)
        Dim blackPen As New Pen(Color.Black, 20)
        Dim c As GraphicsContainer = g.BeginContainer

        ' Mod works on the Single rotation, so 0, 90, 180 and 270 draw without antialiasing and
        ' keep axis-aligned edges crisp, while any other angle, such as 45, is smoothed.
        If Me.m_rotation Mod 90 = 0 Then
            g.SmoothingMode = SmoothingMode.None
        Else
            g.SmoothingMode = SmoothingMode.HighQuality
        End If

        ' Store the current transformation state (position rotation)
        Dim currentState As Drawing2D.Matrix = g.Transform

        ' Rotate the transformation about this graphics' position
        If Not Me.m_rotation = 0 Then
            ' g.Transform hands back a copy, so the rotated matrix has to be assigned back to take
            ' effect. The rotation is prepended so it applies before any existing view transform,
            ' about the same rounded position Path uses as its corner.
            currentState.RotateAt(m_rotation, _
                                New PointF(CInt(Me.m_position.X), _
                                           CInt(Me.m_position.Y)), _
                                Drawing2D.MatrixOrder.Prepend)

            ' Play back the current graphics transfromation state 
            g.Transform = currentState
        End If
        currentState.Dispose()

        Dim sectionPath As New GraphicsPath

        ' Path is the unrotated rectangle; the graphics transform set above supplies the rotation.
        sectionPath = Me.Path

        '- Labels and key view? Draw dimmed sections.
        If _viewPurlinLabelsAndKey = True AndAlso _selected = False Then
            ' The labels-and-key view takes precedence over the failed colour. An unselected
            ' failed section is drawn in its section colour there and shows failure only through
            ' the label suffix. A selected section always falls through to the normal fill and
            ' outline.
            Dim graySolidBrush As New SolidBrush(Me._sectionColor)
            g.FillPath(graySolidBrush, sectionPath)
            graySolidBrush.Dispose()
            Dim graySolidPen As New Pen(Me._sectionColor, -1)
            g.DrawPath(graySolidPen, sectionPath)
            graySolidPen.Dispose()
            '- Draw purlin sections that failed in red.
        ElseIf _sectionFailed AndAlso _selected = False Then
            ' Failed sections are drawn in red at alpha 150 of 255, so geometry underneath stays
            ' partly visible.
            Dim redSolidBrush As New SolidBrush(Color.FromArgb(150, 255, 0, 0))
            g.FillPath(redSolidBrush, sectionPath)
            redSolidBrush.Dispose()
            Dim redSolidPen As New Pen(Color.FromArgb(150, 255, 0, 0), -1)
            g.DrawPath(redSolidPen, sectionPath)
            redSolidPen.Dispose()
        Else
            ' Selected sections, and unselected ones caught by neither branch above, use the base
            ' class's fill and outline.
            Me.FillAndDrawPath(g, sectionPath)
        End If

        '- Purlin connections?
        If _viewPurlinConnections = True Then
            ' Only purlins outside the start bay get connection marks.
            If Me._isPurlinInStartBay = False Then
                ' A rotated purlin gets its marks at position.X plus length, the far end of the
                ' unrotated path, which the transform then carries round; an unrotated one gets
                ' them at the position. The main mark is a 400 by 400 diagonal through that point;
                ' with position (1000, 2000), length 6000 and rotation, it runs from (7200, 2200)
                ' to (6800, 1800).
                If Me.m_rotation <> 0 Then
                    '- If rotated draw a connection line at the end of the purlin.
                    g.DrawLine(blackPen, CInt(Me.m_position.X) + sectionLength_mm + 200, CInt(Me.m_position.Y) + 200, CInt(Me.m_position.X) + sectionLength_mm - 200, CInt(Me.m_position.Y) - 200)
                    ' A sleeve adds a 600-long horizontal tick centred on the same point, offset
                    ' by +100 in Y.
                    If Me._sleevedToPreviousBayPurlin = True Then
                        '- If the previous purlin is sleeved to draw another connection line at the end of the purlin.
                        g.DrawLine(blackPen, CInt(Me.m_position.X) + sectionLength_mm - 300, CInt(Me.m_position.Y) + 100, CInt(Me.m_position.X) + sectionLength_mm + 300, CInt(Me.m_position.Y) + 100)
                    End If
                Else
                    '- If not rotated draw a connection line at the start of the purlin.
                    g.DrawLine(blackPen, CInt(Me.m_position.X) + 200, CInt(Me.m_position.Y) + 200, CInt(Me.m_position.X) - 200, CInt(Me.m_position.Y) - 200)
                    If Me._sleevedToPreviousBayPurlin = True Then
                        '- If the previous purlin is sleeved to draw another connection line at the start of the purlin.
                        g.DrawLine(blackPen, CInt(Me.m_position.X) - 300, CInt(Me.m_position.Y) + 100, CInt(Me.m_position.X) + 300, CInt(Me.m_position.Y) + 100)
                    End If
                End If
            End If
        End If


        '- Purlin Stays
        If _viewPurlinStays = True Then
            ' Stays are 300-long ticks placed 150 in -Y from the position, running from 200 to 500
            ' in from each end of the purlin.
            If _rafterStay Then
                ' Span type 1 gets only the end stays; any other span type also gets a pair either
                ' side of the span A/B junction.
                If _spantype = 1 Then
                    g.DrawLine(blackPen, x + 200, CInt(Me.m_position.Y) - 150, x + 500, CInt(Me.m_position.Y) - 150)
                    g.DrawLine(blackPen, x + sectionLength_mm - 500, CInt(Me.m_position.Y) - 150, x + sectionLength_mm - 200, CInt(Me.m_position.Y) - 150)
                Else
                    g.DrawLine(blackPen, x + 200, CInt(Me.m_position.Y) - 150, x + 500, CInt(Me.m_position.Y) - 150)
                    g.DrawLine(blackPen, x + sectionLength_mm - 500, CInt(Me.m_position.Y) - 150, x + sectionLength_mm - 200, CInt(Me.m_position.Y) - 150)
                    ' The junction lies spanA from x when unrotated, and spanA back from the far
                    ' end when rotated. With length 7000, spanA 4000 and rotation, the junction is
                    ' at x + 3000, and its ticks run from x + 3200 to x + 3500 and from x + 2500
                    ' to x + 2800.
                    If Me.m_rotation = 0 Then
                        g.DrawLine(blackPen, x + CSng(Me._spanA) + 200, CInt(Me.m_position.Y) - 150, x + CSng(Me._spanA) + 500, CInt(Me.m_position.Y) - 150)
                        g.DrawLine(blackPen, x + CSng(Me._spanA) - 500, CInt(Me.m_position.Y) - 150, x + CSng(Me._spanA) - 200, CInt(Me.m_position.Y) - 150)
                    Else
                        g.DrawLine(blackPen, x + sectionLength_mm - CSng(Me._spanA) + 200, CInt(Me.m_position.Y) - 150, x + sectionLength_mm - CSng(Me._spanA) + 500, CInt(Me.m_position.Y) - 150)
                        g.DrawLine(blackPen, x + sectionLength_mm - CSng(Me._spanA) - 500, CInt(Me.m_position.Y) - 150, x + sectionLength_mm - CSng(Me._spanA) - 200, CInt(Me.m_position.Y) - 150)
                    End If
                End If
            End If
        End If


        '- Purlin restraints?
        If _viewPurlinRestraints = True Then
            Dim restrainLineX1, restrainLineX2, restrainOffset As Single
            ' The offset stays 0 unless the restraint type equals the literal below.
            restrainOffset = 0
            Dim restraintLinePen As New Pen(Color.Black, 10)
            If _restraintType = "Multilok ties" Then
                ' Even run numbers shift lines +100 in X and odd ones -100, so run 4 gives +100
                ' and run 3 gives -100. A negative odd number gives Mod -1, not 0, so it also
                ' takes -100.
                If _purlinRunNumber Mod 2 = 0 Then
                    restrainOffset = 100
                Else
                    restrainOffset = -100
                End If
            End If

            ' Each restraint line runs from the position Y by centresUpSlopeOnPlan in -Y. Span
            ' type 1 spreads restraint count A over the whole length. Only counts 1 and 2 draw
            ' anything; any other count draws no lines.
            If _spantype = 1 Then
                Select Case Me._selectedNumberOfRestraintsA
                    Case 1
                        g.DrawLine(restraintLinePen, x + d_mid + restrainOffset, CInt(Me.m_position.Y), x + d_mid + restrainOffset, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                    Case 2
                        ' Two restraints sit at the thirds; length 6000 with offset 100 gives x +
                        ' 2100 and x + 4100.
                        restrainLineX1 = x + sectionLength_mm / 3 + restrainOffset
                        restrainLineX2 = x + sectionLength_mm / 3 * 2 + restrainOffset
                        g.DrawLine(restraintLinePen, restrainLineX1, CInt(Me.m_position.Y), restrainLineX1, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                        g.DrawLine(restraintLinePen, restrainLineX2, CInt(Me.m_position.Y), restrainLineX2, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                End Select
            Else
                ' Other span types split the purlin into span A and span B, each with its own
                ' restraint count. Unrotated, span A runs from x and span B follows it; rotated,
                ' span B comes first from x and span A follows.
                Select Case Me._selectedNumberOfRestraintsA
                    Case 1
                        If Me.m_rotation = 0 Then
                            restrainLineX1 = x + CSng(Me._spanA) / 2 + restrainOffset
                        Else
                            ' With length 7000, spanA 4000 and rotation, this gives x + 7000 -
                            ' 2000 = x + 5000, the middle of span A.
                            restrainLineX1 = x + sectionLength_mm - CSng(Me._spanA) / 2 + restrainOffset
                        End If
                        g.DrawLine(restraintLinePen, restrainLineX1, CInt(Me.m_position.Y), restrainLineX1, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                    Case 2
                        If Me.m_rotation = 0 Then
                            restrainLineX1 = x + CSng(Me._spanA) / 3 + restrainOffset
                            restrainLineX2 = x + CSng(Me._spanA) / 3 * 2 + restrainOffset
                        Else
                            ' When rotated, span A starts at x + spanB; with spanB 3000 and spanA
                            ' 4000, the lines fall at x + 4333.3 and x + 5666.7.
                            restrainLineX1 = x + CSng(Me._spanB) + CSng(Me._spanA) / 3 + restrainOffset
                            restrainLineX2 = x + CSng(Me._spanB) + CSng(Me._spanA) / 3 * 2 + restrainOffset
                        End If
                        g.DrawLine(restraintLinePen, restrainLineX1, CInt(Me.m_position.Y), restrainLineX1, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                        g.DrawLine(restraintLinePen, restrainLineX2, CInt(Me.m_position.Y), restrainLineX2, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                End Select
                Select Case Me._selectedNumberOfRestraintsB
                    Case 1
                        If Me.m_rotation = 0 Then
                            ' Unrotated, the span B centre is spanA + spanB/2 from x; spanA 4000
                            ' and spanB 3000 give x + 5500.
                            restrainLineX2 = x + CSng(Me._spanA) + CSng(Me._spanB) / 2 + restrainOffset
                        Else
                            restrainLineX2 = x + CSng(Me._spanB) / 2 + restrainOffset
                        End If
                        g.DrawLine(restraintLinePen, restrainLineX2, CInt(Me.m_position.Y), restrainLineX2, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                    Case 2
                        If Me.m_rotation = 0 Then
                            ' These are the thirds of span B; for the spans above they fall at x +
                            ' 5000 and x + 6000 unrotated, and at x + 1000 and x + 2000 rotated.
                            restrainLineX1 = x + CSng(Me._spanA) + CSng(Me._spanB) / 3 + restrainOffset
                            restrainLineX2 = x + CSng(Me._spanA) + CSng(Me._spanB) / 3 * 2 + restrainOffset
                        Else
                            restrainLineX1 = x + CSng(Me._spanB) / 3 + restrainOffset
                            restrainLineX2 = x + CSng(Me._spanB) / 3 * 2 + restrainOffset
                        End If
                        g.DrawLine(restraintLinePen, restrainLineX1, CInt(Me.m_position.Y), restrainLineX1, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                        g.DrawLine(restraintLinePen, restrainLineX2, CInt(Me.m_position.Y), restrainLineX2, CInt(Me.m_position.Y) - CSng(Me._centresUpSlopeOnPlan_mm))
                End Select
            End If
            restraintLinePen.Dispose()
        End If

        '- Label and key
        If _viewPurlinLabelsAndKey = True Then
            ' The text is placed at x + 125 and 50 in +Y from the position, in the section colour.
            Dim associated_EnglishUnitsFont As New Font("Arial", 30 * 10, FontStyle.Regular)
            ' IIf returns Object, hence ToString before concatenation; failed sections get "
            ' (failed)" appended to the key.
            g.DrawString(Me._multibeamSectionKey & IIf(Me._sectionFailed = True, " (failed)", "").ToString, associated_EnglishUnitsFont, b, x + 125, CInt(Me.m_position.Y) + 50)
            associated_EnglishUnitsFont.Dispose()
        End If


        '- If purlin is selected and coverzone view? Hatch coverage area.
        If _selected AndAlso Me._viewPurlinCoverZone Then
            ' The cover zone is filled only for the selected purlin, in red at alpha 25 of 255.
            Dim brush1 As New SolidBrush(Color.FromArgb(25, 255, 0, 0))
            ' The cover polygon is filled without an outline, with its points drawn under the
            ' rotated transform set at the start of Draw.
            sectionPath = Me.CoverAreaPath
            g.FillPath(brush1, sectionPath)
            brush1.Dispose()
        End If

        ' Ending the container restores the transform and smoothing mode the caller had before
        ' Draw.
        g.EndContainer(c)
        b.Dispose()
        blackPen.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the unrotated footprint: a rectangle of the plan length by the flange width, cornered
    ''' at the rounded position and shifted in -Y by its own height, so it spans position.Y minus
    ''' flange width up to position.Y. For example, position (1000, 2000), length 6000 and flange 65
    ''' give X 1000 to 7000 and Y 1935 to 2000. Draw and HitTest rotate it about the same rounded
    ''' position.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim purlinPath As New GraphicsPath
        Dim purlin As RectangleF
        Dim translateMatrix As Matrix
        Dim sectionLength_mm As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
        purlin = New RectangleF(CInt(Me.m_position.X), CInt(Me.m_position.Y), sectionLength_mm, Me.m_flangeWidth_mm)
        With purlinPath
            .StartFigure()
            .AddRectangle(purlin)
            .CloseFigure()
            translateMatrix = New Matrix
            translateMatrix.Translate(0, -purlin.Height)
            .Transform(translateMatrix)
        End With
        Return purlinPath
    End Function

    ''' <summary>
    ''' Builds a closed figure from _coverAreaPolygon; only the two full constructors in this class
    ''' assign that field.
    ''' </summary>
    Private Function CoverAreaPath() As GraphicsPath
        Dim coverPath As New GraphicsPath
        With coverPath
            .StartFigure()
            .AddPolygon(Me._coverAreaPolygon.ToPointsF)
            .CloseFigure()
        End With
        Return coverPath
    End Function

    ''' <summary>
    ''' Builds the DXF text from the separate DXF coordinate pair, so export length and placement
    ''' can differ from the screen drawing. Entity strings from DXFExport are appended in this
    ''' order: rectangle, stays, connections, label.
    ''' </summary>
    Public Overrides Function ToDXF() As String
        Dim s As String = ""
        '- Plan view DXF: Multibeam purlin lengths on plan measured correctly
        '  across the roof pitch using Pythagoras Theorm.
        Dim sectionLength_mm As Single = Line2DF.LengthF(_startCoordinatesForDXF_mm.ToPointF, _endCoordinatesForDXF_mm.ToPointF)

        ' The half length places the exported stay pair at mid-length.
        Dim d_mid As Single = sectionLength_mm / 2
        Dim x As Single
        x = CInt(_startCoordinatesForDXF_mm.X)

        ' For rotation 180 the rectangle gets the end point first; any other rotation, including
        ' 90 or 270, passes the start first.
        If m_rotation = 180 Then
            s = DXFExport.CreateRectangle(Me._sectionColor, _endCoordinatesForDXF_mm.ToPointF, _startCoordinatesForDXF_mm.ToPointF, Me.m_flangeWidth_mm)
        Else
            s = DXFExport.CreateRectangle(Me._sectionColor, _startCoordinatesForDXF_mm.ToPointF, _endCoordinatesForDXF_mm.ToPointF, Me.m_flangeWidth_mm)
        End If

        '- Purlin Stays
        If _viewPurlinStays = True Then
            If _rafterStay Then
                ' Stays are exported only for rotation 180, as two 200-long ticks 200 to 400
                ' either side of mid-length, 150 in -Y from the position. With x 0 and length 6000
                ' they run 2600 to 2800 and 3200 to 3400.
                If m_rotation = 180 Then
                    s &= DXFExport.CreateLine(Color.Black, _
                                   x + d_mid - 400, _
                                   CInt(Me.m_position.Y) - 150, _
                                   x + d_mid - 200, _
                                   CInt(Me.m_position.Y) - 150)

                    s &= DXFExport.CreateLine(Color.Black, _
                                   x + d_mid + 200, _
                                   CInt(Me.m_position.Y) - 150, _
                                   x + d_mid + 400, _
                                   CInt(Me.m_position.Y) - 150)
                End If
            End If
        End If

        '- Purlin connections?
        If _viewPurlinConnections = True Then
            If Me._isPurlinInStartBay = False Then
                ' Connections are exported only for rotation 180, with the position Y negated; the
                ' shapes match Draw's far-end marks.
                If Me.m_rotation = 180 Then
                    s &= DXFExport.CreateLine(Color.Black, _
                                   CInt(Me.m_position.X) + sectionLength_mm + 200, _
                                   0 - CInt(Me.m_position.Y) + 200, _
                                   CInt(Me.m_position.X) + sectionLength_mm - 200, _
                                   0 - CInt(Me.m_position.Y) - 200)
                    '- If the previous purlin is sleeved to draw another connection line at the end of the purlin.
                    If Me._sleevedToPreviousBayPurlin = True Then
                        s &= DXFExport.CreateLine(Color.Black, _
                                       CInt(Me.m_position.X) + sectionLength_mm - 300, _
                                       0 - CInt(Me.m_position.Y) + 100, _
                                       CInt(Me.m_position.X) + sectionLength_mm + 300, _
                                       0 - CInt(Me.m_position.Y) + 100)
                    End If
                End If
            End If
        End If

        '- Label and key
        If _viewPurlinLabelsAndKey = True Then
            ' The text is 150 high and rotated by m_rotation. For rotation 180 it sits 50 left of
            ' x and 200 in +Y from the end point's Y; otherwise it sits 50 right of x and 200 in
            ' -Y.
            If m_rotation = 180 Then
                s &= DXFExport.CreateText(Me._sectionColor, x - 50, _endCoordinatesForDXF_mm.ToPointF.Y + 150 + 50, 150, Me._multibeamSectionKey, m_rotation)
            Else
                s &= DXFExport.CreateText(Me._sectionColor, x + 50, _endCoordinatesForDXF_mm.ToPointF.Y - 150 - 50, 150, Me._multibeamSectionKey, m_rotation)
            End If
        End If

        Return s
    End Function
#End Region

End Class

Imports System.Drawing.Drawing2D

''' <summary>
''' Builds the purlin outline as one closed GraphicsPath in millimetre units, anchored at
''' m_position with the web's back edge at m_position.X and the top flange at m_position.Y
''' before any mirroring. Draw and HitTest rebuild that path on every call. A changed dimension
''' field therefore shows on the next paint, with no cached geometry to clear.
''' </summary>
Public Class PurlinElevationGraphic
    Inherits MultibeamGraphic

#Region "Constructors"

    ''' <summary>
    ''' Every other constructor chains down to this one, so anything added here runs for all of
    ''' them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Only the end points are set here; the profile dimension fields keep their defaults until
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Evriria.Drawing.Point3DR, ByVal endCoordinates_mm As Evriria.Drawing.Point3DR)
        Me.New()
        Me.StartCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
    End Sub

    ''' <summary>
    ''' backOfWebOnLeft changes the geometry that Path returns, while dimensionVisible,
    ''' dimensionFromEaves, dimensionText and sectionFailed only change what Draw paints.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Evriria.Drawing.Point3DR, _
                   ByVal endCoordinates_mm As Evriria.Drawing.Point3DR, _
                   ByVal sectionDepth_mm As Single, _
                   ByVal flangeWidth_mm As Single, _
                   ByVal middleWebHeight_mm As Single, _
                   ByVal thickness_mm As Single, _
                   ByVal lipWidth_mm As Single, _
                   ByVal lipHeight_mm As Single, _
                   ByVal webArcRadiusOuter_mm As Single, _
                   ByVal webArcRadiusInner_mm As Single, _
                   ByVal flangeArcRadiusOuter_mm As Single, _
                   ByVal flangeArcRadiusInner_mm As Single, _
                   ByVal webIndent_mm As Single, _
                   ByVal outerWebHeight_mm As Single, _
                   ByVal backOfWebOnLeft As Boolean, _
                   ByVal dimensionVisible As Boolean, _
                   ByVal dimensionFromEaves As Boolean, _
                   ByVal dimensionText As String, _
                   ByVal sectionFailed As Boolean)
        ' Depth and flange width go through their properties while the remaining dimensions
        ' are written straight to their fields, so any logic those two properties carry
        ' applies to them alone.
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
    End Sub

    ''' <summary>
    ''' Sets only the end points and Rotation; the profile dimensions stay at their defaults.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Evriria.Drawing.Point3DR, _
                   ByVal endCoordinates_mm As Evriria.Drawing.Point3DR, _
                   ByVal rotation As Single)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        Me.Rotation = rotation
    End Sub

    ''' <summary>
    ''' Same assignments as the long constructor above, but chained through the rotation
    ''' overload so Rotation is set first; keep the two assignment lists in step when adding a
    ''' dimension.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Evriria.Drawing.Point3DR, _
                    ByVal endCoordinates_mm As Evriria.Drawing.Point3DR, _
                    ByVal sectionDepth_mm As Single, _
                    ByVal flangeWidth_mm As Single, _
                    ByVal middleWebHeight_mm As Single, _
                    ByVal thickness_mm As Single, _
                    ByVal lipWidth_mm As Single, _
                    ByVal lipHeight_mm As Single, _
                    ByVal webArcRadiusOuter_mm As Single, _
                    ByVal webArcRadiusInner_mm As Single, _
                    ByVal flangeArcRadiusOuter_mm As Single, _
                    ByVal flangeArcRadiusInner_mm As Single, _
                    ByVal webIndent_mm As Single, _
                    ByVal outerWebHeight_mm As Single, _
                    ByVal backOfWebOnLeft As Boolean, _
                    ByVal dimensionVisible As Boolean, _
                    ByVal dimensionFromEaves As Boolean, _
                    ByVal dimensionText As String, _
                    ByVal sectionFailed As Boolean, _
                    ByVal rotation As Single)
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
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Tests against the bounding rectangle of the outline rather than the outline itself, so a
    ''' click in the open gap between the lips and the web still counts as a hit.
    ''' </summary>
    Public Overrides Function HitTest(ByVal zoom As Single, ByVal pt As System.Drawing.Point) As Boolean
        Dim hitPath As New GraphicsPath
        Dim m As New Matrix
        Dim outline As GraphicsPath = Me.Path
        hitPath.AddRectangle(outline.GetBounds())
        outline.Dispose()
        ' Applies the same rotation about m_position that Draw applies, so the hit box lines
        ' up with the painted section; a zero m_rotation leaves the identity matrix in place.
        If Not (m_rotation = 0) Then m.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Append)
        hitPath.Transform(m)
        m.Dispose()
        ' IsVisible tests pt against the interior of the rotated rectangle, in the same
        ' coordinates the path is built in.
        Dim hit As Boolean = hitPath.IsVisible(pt)
        hitPath.Dispose()
        Return hit
    End Function

    ''' <summary>
    ''' Paints the outline and then the optional dimension arrow, both under the same rotation,
    ''' inside a graphics container so the caller's Graphics settings are restored afterwards.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' BeginContainer and EndContainer scope the smoothing mode, transform and text
        ' rendering hint changed here and in DrawDimension; leaving before EndContainer would
        ' carry them into later drawing.
        Dim c As GraphicsContainer = g.BeginContainer()
        g.SmoothingMode = SmoothingMode.HighQuality

        ' Graphics.Transform returns a copy, so the rotation only takes effect because the
        ' changed matrix is assigned back to g.Transform.
        Dim m As Matrix = g.Transform
        If Not (m_rotation = 0) Then
            ' MatrixOrder.Prepend applies the rotation before the transform already set on the
            ' Graphics.
            m.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = m
        End If

        Dim p As GraphicsPath
        p = Me.Path

        ' A failed section is painted red only while unselected; once selected it goes to the
        ' normal fill and outline, so the selection look wins over the failure colour.
        If Me._sectionFailed AndAlso Not Me._selected Then

            ' Alpha 150 of 255 makes the red fill partly transparent, so anything drawn
            ' beneath the purlin stays visible.
            Dim fillBrush As Brush = New SolidBrush(Color.FromArgb(150, 255, 0, 0))
            If Not (fillBrush Is Nothing) Then
                Call g.FillPath(fillBrush, p)
            End If
            fillBrush.Dispose()

            Dim penDot As Pen = New Pen(Color.FromArgb(150, 255, 0, 0), -1)
            If Not (penDot Is Nothing) Then
                Call g.DrawPath(penDot, p)
            End If
            penDot.Dispose()

        Else

            ' The shared fill-and-outline routine is used for sections that have not failed
            ' and for any selected section.
            Call Me.FillAndDrawPath(g, p)

        End If
        p.Dispose()

        ' The arrow is drawn after the outline and still inside the rotated transform, so it
        ' turns with the section.
        If Me._dimensionVisible Then
            Me.DrawDimension(g)
        End If

        g.EndContainer(c)
    End Sub

    ''' <summary>
    ''' Traces the profile as one continuous outline. It starts at the web's outer top corner,
    ''' runs along the top flange, then down the top lip and back along its inner face. It
    ''' continues down the inner web with its indent, out along the bottom flange and lip, and
    ''' finally up the outer web. Every point is offset from zeroPoint, so moving m_position
    ''' moves the whole section.
    ''' </summary>
    Public Overrides Function Path() As GraphicsPath

        Dim p As New GraphicsPath()

        'Positions
        Dim zeroPoint As New Point(m_position.X, m_position.Y)

        'Calculations
        Dim webLength As Single = (Me.m_flangeWidth_mm - (Me.m_webArcRadiusOuter_mm + Me.m_flangeArcRadiusOuter_mm))
        ' Each straight run is its member length minus the corner radii at its ends, and minus
        ' twice the thickness on the inner face. For example, flangeWidth 70, web outer radius
        ' 5 and flange outer radius 4 give an outer top run of 61, from x 5 to x 66. A
        ' negative result, such as a lip shorter than two flange radii, makes that line run
        ' backwards.
        Dim innerWebLength As Single = (Me.m_flangeWidth_mm - (Me.m_webArcRadiusInner_mm + Me.m_flangeArcRadiusInner_mm) - (Me.m_thickness_mm * 2.0F))
        Dim lipVertical As Single = (Me.m_lipHeight_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F))
        Dim innerLipVertical As Single = (Me.m_lipHeight_mm - (Me.m_flangeArcRadiusInner_mm * 2.0F) - (Me.m_thickness_mm * 2.0F))
        Dim lipHorizontal As Single = (Me.m_lipWidth_mm - (Me.m_flangeArcRadiusOuter_mm))
        Dim innerLipHorizontal As Single = Me.m_lipWidth_mm - (Me.m_flangeArcRadiusInner_mm) - Me.m_thickness_mm
        Dim webVerticalOuter As Single = (Me.m_outerWebHeight_mm - Me.m_webArcRadiusOuter_mm)
        Dim webVerticalInner As Single = (Me.m_outerWebHeight_mm - Me.m_webArcRadiusInner_mm) - Me.m_thickness_mm
        ' Vertical drop of each sloping leg of the web indent: the depth left after the two
        ' straight outer web parts and the middle web, split between the two legs. Depth 200,
        ' outer web 40 and middle web 60 give (200 - 80 - 60) / 2 = 30.
        Dim innerMiddleWebLength As Single = (((Me.m_sectionDepth_mm - (Me.m_outerWebHeight_mm * 2.0F)) - Me.m_middleWebHeight_mm) / 2.0F)
        ' The inner web face already sits one thickness in from zeroPoint, so stepping by
        ' webIndent - thickness puts the indented inner face at x = webIndent.
        Dim webIndentInner As Single = (Me.m_webIndent_mm - Me.m_thickness_mm)

        'Arc Rectangles
        Dim ArcRectWebTopRightOuter As New RectangleF(zeroPoint.X + 0, zeroPoint.Y + 0, (Me.m_webArcRadiusOuter_mm * 2.0F), (Me.m_webArcRadiusOuter_mm * 2.0F))
        ' Each arc rectangle is the bounding square of a corner circle, twice the radius wide,
        ' placed so the arc meets the straight runs on both sides; the inner squares are
        ' shifted in by the thickness.
        Dim ArcRectWebTopRightInner As New RectangleF(zeroPoint.X + Me.m_thickness_mm, zeroPoint.Y + Me.m_thickness_mm, (Me.m_webArcRadiusInner_mm * 2.0F), (Me.m_webArcRadiusInner_mm * 2.0F))
        Dim ArcRectWebBottomLeftOuter As New RectangleF(zeroPoint.X + 0, zeroPoint.Y + Me.m_sectionDepth_mm - (Me.m_webArcRadiusOuter_mm * 2.0F), (Me.m_webArcRadiusOuter_mm * 2.0F), (Me.m_webArcRadiusOuter_mm * 2.0F))
        Dim ArcRectWebBottomLeftInner As New RectangleF(zeroPoint.X + Me.m_thickness_mm, zeroPoint.Y + ((Me.m_sectionDepth_mm - (Me.m_webArcRadiusInner_mm * 2.0F)) - Me.m_thickness_mm), (Me.m_webArcRadiusInner_mm * 2.0F), (Me.m_webArcRadiusInner_mm * 2.0F))
        Dim ArcRectFlangeTopRightOuter As New RectangleF(zeroPoint.X + Me.m_flangeWidth_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), zeroPoint.Y + 0, (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F))
        Dim ArcRectFlangeTopRightInner As New RectangleF(zeroPoint.X + Me.m_flangeWidth_mm - (Me.m_flangeArcRadiusInner_mm * 2.0F) - Me.m_thickness_mm, zeroPoint.Y + Me.m_thickness_mm, (Me.m_flangeArcRadiusInner_mm * 2.0F), (Me.m_flangeArcRadiusInner_mm * 2.0F))
        Dim ArcRectFlangeBottomRightOuter As New RectangleF(zeroPoint.X + Me.m_flangeWidth_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), zeroPoint.Y + Me.m_sectionDepth_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F))
        Dim ArcRectFlangeBottomRightInner As New RectangleF(zeroPoint.X + (Me.m_flangeWidth_mm - Me.m_thickness_mm) - (Me.m_flangeArcRadiusInner_mm * 2.0F), zeroPoint.Y + ((Me.m_sectionDepth_mm - (Me.m_flangeArcRadiusInner_mm * 2.0F)) - Me.m_thickness_mm), (Me.m_flangeArcRadiusInner_mm * 2.0F), (Me.m_flangeArcRadiusInner_mm * 2.0F))
        ' The top lip's outer corner square ends at y = lipHeight and the bottom lip's starts
        ' at sectionDepth - lipHeight, so each lip reaches lipHeight from its own flange.
        Dim ArcRectFlangeTopRightOuterLip As New RectangleF(zeroPoint.X + Me.m_flangeWidth_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), zeroPoint.Y + Me.m_lipHeight_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F))
        Dim ArcRectFlangeTopRightInnerLip As New RectangleF(zeroPoint.X + (Me.m_flangeWidth_mm - Me.m_thickness_mm) - (Me.m_flangeArcRadiusInner_mm * 2.0F), zeroPoint.Y + Me.m_lipHeight_mm - (Me.m_flangeArcRadiusInner_mm * 2.0F) - Me.m_thickness_mm, (Me.m_flangeArcRadiusInner_mm * 2.0F), (Me.m_flangeArcRadiusInner_mm * 2.0F))
        Dim ArcRectFlangeBottomRightOuterLip As New RectangleF(zeroPoint.X + Me.m_flangeWidth_mm - (Me.m_flangeArcRadiusOuter_mm * 2.0F), zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_lipHeight_mm, (Me.m_flangeArcRadiusOuter_mm * 2.0F), (Me.m_flangeArcRadiusOuter_mm * 2.0F))
        Dim ArcRectFlangeBottomRightInnerLip As New RectangleF(zeroPoint.X + (Me.m_flangeWidth_mm - Me.m_thickness_mm) - (Me.m_flangeArcRadiusInner_mm * 2.0F), zeroPoint.Y + Me.m_sectionDepth_mm - (Me.m_lipHeight_mm - Me.m_thickness_mm), (Me.m_flangeArcRadiusInner_mm * 2.0F), (Me.m_flangeArcRadiusInner_mm * 2.0F))

        'Arc points
        Dim TopRightStartOuterFirst As New PointF(zeroPoint.X + Me.m_webArcRadiusOuter_mm, zeroPoint.Y + 0)
        ' Each straight run starts where the previous arc ends, so GDI+ inserts no extra
        ' connecting segments when the pieces are appended.
        Dim TopRightEndOuterFlangePart1 As New PointF(TopRightStartOuterFirst.X + webLength, TopRightStartOuterFirst.Y)

        Dim TopRightStartOuterSecond As New PointF(zeroPoint.X + Me.m_flangeWidth_mm, zeroPoint.Y + Me.m_flangeArcRadiusOuter_mm)
        ' With lipHeight 20 and flange outer radius 4, the outer lip face runs from y 4 down
        ' to y 16, and the lip corner arc then carries it to y 20.
        Dim TopRightEndOuterFlangePart2 As New PointF(zeroPoint.X + Me.m_flangeWidth_mm, TopRightStartOuterSecond.Y + lipVertical)

        Dim TopRightStartOuterThird As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_flangeArcRadiusOuter_mm, zeroPoint.Y + Me.m_lipHeight_mm)
        ' The outer lip bottom ends at x = flangeWidth - lipWidth, because lipHorizontal has
        ' already had the corner radius taken off.
        Dim TopRightEndOuterFlangePart3 As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_flangeArcRadiusOuter_mm - lipHorizontal, zeroPoint.Y + Me.m_lipHeight_mm)

        Dim TopRightStartInnerFirst As New PointF(TopRightEndOuterFlangePart3.X, TopRightEndOuterFlangePart3.Y)

        ' Steps up by the thickness across the cut end of the lip to reach its inner face at
        ' lipHeight - thickness.
        Dim TopRightEndInner1 As New PointF(TopRightEndOuterFlangePart3.X, TopRightEndOuterFlangePart3.Y - Me.m_thickness_mm)

        Dim TopRightEndInner2 As New PointF(TopRightEndInner1.X, TopRightEndInner1.Y)

        ' The inner lip face ends at flangeWidth - thickness - flange inner radius, which is
        ' where the inner lip arc begins.
        Dim TopRightStartInnerSecond As New PointF(TopRightEndInner1.X + innerLipHorizontal, TopRightEndInner1.Y)

        ' Works out to lipHeight - flange inner radius - thickness, the end of the inner lip
        ' arc, and climbs innerLipVertical to thickness + flange inner radius.
        Dim TopRightInnerStartPart3 As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_thickness_mm, zeroPoint.Y + innerLipVertical + Me.m_flangeArcRadiusInner_mm + Me.m_thickness_mm)
        Dim TopRightInnerEndPart3 As New PointF(TopRightInnerStartPart3.X, (TopRightInnerStartPart3.Y - innerLipVertical))

        Dim TopRightEndInnerFlangePart2 As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_thickness_mm - Me.m_flangeArcRadiusInner_mm, zeroPoint.Y + Me.m_thickness_mm)

        Dim TopRightEndInnerMiddleWeb As New PointF(zeroPoint.X + Me.m_webArcRadiusInner_mm + Me.m_thickness_mm, zeroPoint.Y + Me.m_thickness_mm)

        ' The inner web face runs at x = thickness, and its upper straight part ends at y =
        ' outerWebHeight, where the first indent leg begins.
        Dim innerStartFirst As New PointF(zeroPoint.X + Me.m_thickness_mm, zeroPoint.Y + Me.m_thickness_mm + Me.m_webArcRadiusInner_mm)
        Dim innerEndFirst As New PointF(zeroPoint.X + Me.m_thickness_mm, innerStartFirst.Y + webVerticalInner)

        Dim innerStartSecond As New PointF(innerEndFirst.X, innerEndFirst.Y)
        ' The two indent legs mirror each other about the middle web: one moves in by
        ' webIndentInner over innerMiddleWebLength, and the other moves back out by the same
        ' amounts.
        Dim innerEndSecond As New PointF(innerStartSecond.X + webIndentInner, innerEndFirst.Y + innerMiddleWebLength)

        Dim innerStartThird As New PointF(innerEndSecond.X, innerEndSecond.Y)
        Dim innerEndThird As New PointF(innerStartThird.X, innerStartThird.Y + Me.m_middleWebHeight_mm)

        Dim innerStartFourth As New PointF(innerEndThird.X, innerEndThird.Y)
        Dim innerEndFourth As New PointF(innerEndThird.X - webIndentInner, innerEndThird.Y + innerMiddleWebLength)

        Dim innerStartFifth As New PointF(innerEndFourth.X, innerEndFourth.Y)
        ' Ends at sectionDepth - thickness - web inner radius, where the bottom inner web arc
        ' starts, because the web parts add up to the full depth.
        Dim innerEndFifth As New PointF(innerEndFourth.X, innerEndFourth.Y + webVerticalInner)

        ' The bottom flange's inner face runs at y = sectionDepth - thickness for
        ' innerWebLength, up to the bottom flange's inner corner.
        Dim bottomRightStartInnerFirst As New PointF(zeroPoint.X + Me.m_thickness_mm + Me.m_webArcRadiusInner_mm, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm)
        Dim bottomRightEndInnerFirst As New PointF(bottomRightStartInnerFirst.X + innerWebLength, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm)

        Dim bottomRightStartInnerSecond As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_thickness_mm, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm - Me.m_flangeArcRadiusInner_mm)
        Dim bottomRightEndInnerSecond As New PointF(bottomRightStartInnerSecond.X, bottomRightStartInnerSecond.Y - innerLipVertical)

        ' Simplifies to y = sectionDepth - lipHeight + thickness, mirroring the top lip's
        ' inner face about the section's mid height.
        Dim bottomRightStartInnerThird As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_thickness_mm - Me.m_flangeArcRadiusInner_mm, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm - innerLipVertical - (Me.m_flangeArcRadiusInner_mm * 2.0F))
        Dim bottomRightEndInnerThird As New PointF(bottomRightStartInnerThird.X - innerLipHorizontal, bottomRightStartInnerThird.Y)

        Dim bottomRightStartInnerFourth As New PointF(bottomRightEndInnerThird.X, bottomRightEndInnerThird.Y)
        ' Crosses the bottom lip's cut end by the thickness, up to its outer face at
        ' sectionDepth - lipHeight.
        Dim bottomRightEndInnerFourth As New PointF(bottomRightStartInnerFourth.X, bottomRightStartInnerFourth.Y - Me.m_thickness_mm)

        Dim bottomRightStartInnerFifth As New PointF(bottomRightEndInnerFourth.X, bottomRightEndInnerFourth.Y)
        Dim bottomRightEndInnerFifth As New PointF(bottomRightStartInnerFifth.X + lipHorizontal, bottomRightEndInnerFourth.Y)

        ' The outer bottom lip face runs down lipVertical, from the lip corner arc to the
        ' flange corner arc.
        Dim bottomRightStartFirst As New PointF(zeroPoint.X + Me.m_flangeWidth_mm, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_lipHeight_mm + Me.m_flangeArcRadiusOuter_mm)
        Dim bottomRightEndFirst As New PointF(bottomRightStartFirst.X, bottomRightStartFirst.Y + lipVertical)

        Dim bottomRightStartSecond As New PointF(zeroPoint.X + Me.m_flangeWidth_mm - Me.m_flangeArcRadiusOuter_mm, zeroPoint.Y + Me.m_sectionDepth_mm)
        Dim bottomRightEndSecond As New PointF(zeroPoint.X + Me.m_webArcRadiusOuter_mm, zeroPoint.Y + Me.m_sectionDepth_mm)

        ' The outer web is traced upward from its bottom corner. Its indent reaches x =
        ' webIndent - thickness, keeping one wall thickness left of the inner face at
        ' webIndent.
        Dim bottomLeftStartFirst As New PointF(zeroPoint.X + 0, zeroPoint.Y + Me.m_sectionDepth_mm - Me.m_webArcRadiusOuter_mm)
        Dim bottomLeftEndFirst As New PointF(bottomLeftStartFirst.X, bottomLeftStartFirst.Y - webVerticalOuter)

        Dim bottomLeftStartSecond As New PointF(bottomLeftEndFirst.X, bottomLeftEndFirst.Y)
        Dim bottomLeftEndSecond As New PointF(bottomLeftStartSecond.X + Me.m_webIndent_mm - Me.m_thickness_mm, bottomLeftEndFirst.Y - innerMiddleWebLength)

        Dim bottomLeftStartThird As New PointF(bottomLeftEndSecond.X, bottomLeftEndSecond.Y)
        Dim bottomLeftEndThird As New PointF(bottomLeftStartThird.X, bottomLeftStartThird.Y - Me.m_middleWebHeight_mm)

        Dim bottomLeftStartFourth As New PointF(bottomLeftEndThird.X, bottomLeftEndThird.Y)
        Dim bottomLeftEndFourth As New PointF(bottomLeftStartFourth.X - Me.m_webIndent_mm + Me.m_thickness_mm, bottomLeftStartFourth.Y - innerMiddleWebLength)

        Dim bottomLeftStartFifth As New PointF(bottomLeftEndFourth.X, bottomLeftEndFourth.Y)
        Dim bottomLeftEndFifth As New PointF(bottomLeftEndFourth.X, bottomLeftEndFourth.Y - webVerticalOuter)

        'Path
        p.StartFigure()

        ' GDI+ measures angles clockwise on a y-down canvas. The outer edge is traced with
        ' positive sweeps and the inner edge with negative ones, because the inner face is
        ' walked in the opposite direction.
        p.AddArc(ArcRectWebTopRightOuter, -180, 90)
        p.AddLine(TopRightStartOuterFirst, TopRightEndOuterFlangePart1)
        p.AddArc(ArcRectFlangeTopRightOuter, -90, 90)
        p.AddLine(TopRightStartOuterSecond, TopRightEndOuterFlangePart2)
        p.AddArc(ArcRectFlangeTopRightOuterLip, 0, 90)
        p.AddLine(TopRightStartOuterThird, TopRightEndOuterFlangePart3)
        ' These two lines cross the cut end of the top lip; the second starts where the first
        ' ends, so no gap is left.
        p.AddLine(TopRightStartInnerFirst, TopRightEndInner1)
        p.AddLine(TopRightEndInner2, TopRightStartInnerSecond)
        ' Start angle 90 with sweep -90 walks the inner lip corner from its bottom point up to
        ' its right-hand point, the reverse of the outer lip corner.
        p.AddArc(ArcRectFlangeTopRightInnerLip, 90, -90)
        p.AddLine(TopRightInnerStartPart3, TopRightInnerEndPart3)
        p.AddArc(ArcRectFlangeTopRightInner, 0, -90)
        p.AddLine(TopRightEndInnerFlangePart2, TopRightEndInnerMiddleWeb)
        ' Sweeps from the top of the inner web corner round to its left side, handing over to
        ' the inner web face at x = thickness.
        p.AddArc(ArcRectWebTopRightInner, -90, -90)
        p.AddLine(innerStartFirst, innerEndFirst)
        p.AddLine(innerStartSecond, innerEndSecond)
        p.AddLine(innerStartThird, innerEndThird)
        p.AddLine(innerStartFourth, innerEndFourth)
        p.AddLine(innerStartFifth, innerEndFifth)
        ' From here the bottom half repeats the top half in mirror image: the inner face
        ' first, then the outer face back toward the start.
        p.AddArc(ArcRectWebBottomLeftInner, -180, -90)
        p.AddLine(bottomRightStartInnerFirst, bottomRightEndInnerFirst)
        p.AddArc(ArcRectFlangeBottomRightInner, 90, -90)
        p.AddLine(bottomRightStartInnerSecond, bottomRightEndInnerSecond)
        p.AddArc(ArcRectFlangeBottomRightInnerLip, 0, -90)
        p.AddLine(bottomRightStartInnerThird, bottomRightEndInnerThird)
        p.AddLine(bottomRightStartInnerFourth, bottomRightEndInnerFourth)
        p.AddLine(bottomRightStartInnerFifth, bottomRightEndInnerFifth)
        p.AddArc(ArcRectFlangeBottomRightOuterLip, -90, 90)
        p.AddLine(bottomRightStartFirst, bottomRightEndFirst)
        p.AddArc(ArcRectFlangeBottomRightOuter, 0, 90)
        p.AddLine(bottomRightStartSecond, bottomRightEndSecond)
        p.AddArc(ArcRectWebBottomLeftOuter, 90, 90)
        p.AddLine(bottomLeftStartFirst, bottomLeftEndFirst)
        p.AddLine(bottomLeftStartSecond, bottomLeftEndSecond)
        p.AddLine(bottomLeftStartThird, bottomLeftEndThird)
        p.AddLine(bottomLeftStartFourth, bottomLeftEndFourth)
        p.AddLine(bottomLeftStartFifth, bottomLeftEndFifth)
        ' CloseFigure joins the last outer web point back to the start of the first arc.
        p.CloseFigure()

        'Web on right
        If Me._backOfWebOnLeft = False Then
            ' Puts the web on the right by translating and then rotating 180 degrees about
            ' m_position, which keeps the vertical span and turns the section end for end.
            ' With m_position at (1000, 500), depth 200 and flange 70, the left-web outline
            ' spans x 1000 to 1070 and the turned one x 930 to 1000, both over y 500 to 700.
            Dim m As New Matrix
            ' The translation runs first and lifts the outline by its bounding height, so the
            ' half turn brings it back over the original y range rather than above m_position.
            m.Translate(0, -p.GetBounds.Height())
            m.RotateAt(180, New PointF(m_position.X, m_position.Y), MatrixOrder.Append)
            p.Transform(m)
        End If

        ' A new path is built on each call, so the caller gets its own instance.
        Return p
    End Function

    ''' <summary>
    ''' Draws a vertical tick at m_position, a horizontal leader to one side with a filled
    ''' arrowhead pointing back at the tick, and the text above the leader. All sizes are fixed
    ''' in drawing units and do not follow the section's dimensions.
    ''' </summary>
    Public Sub DrawDimension(ByVal g As Graphics)

        ' When called from Draw this setting is undone by EndContainer; when called directly
        ' it stays on g.
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        Dim dimensionBottomRightOfEaves As New PointF()
        Dim dimensionBottomLeftOfEaves As New PointF()
        Dim dimensionBottomRightOfMidWeb As New PointF()
        Dim dimensionBottomRightOfEavesTextPosition As New PointF()

        Dim dimensionPen As New Pen(Color.Black, -1)
        Dim dimensionLineLength As Integer = 100
        Dim dimensionHeightAboveLine As Integer = 20
        ' The measured size of the text in this font sets the tick height and the leader
        ' length.
        Dim dimensionFont As New Font("Tahoma", 90.0F, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim dimensionTextSize As SizeF = g.MeasureString(Me._dimensionText, dimensionFont)

        Dim position As New PointF(m_position.X, m_position.Y)
        ' The tick rises from m_position by twice the text height, and the leader sits half a
        ' text height above m_position.
        Dim dimensionTopPosition As New PointF(position.X, position.Y - (dimensionTextSize.Height * 2))
        Dim dimensionBottomMidPosition As New PointF(position.X, position.Y - dimensionTextSize.Height / 2)
        Dim dimensionBottomRightOfEavesLinePointA As New PointF(dimensionBottomMidPosition.X, dimensionBottomMidPosition.Y)
        Dim dimensionBottomRightOfEavesLinePointB As New PointF(dimensionBottomMidPosition.X, dimensionBottomMidPosition.Y)
        ' The side depends on whether the two flags agree: both true or both false puts the
        ' text and arrow left of the tick, otherwise they go right. The ElseIf is the exact
        ' complement, so one branch always runs.
        If (Me._backOfWebOnLeft AndAlso Me._dimensionFromEaves) OrElse (Not Me._backOfWebOnLeft AndAlso Not Me._dimensionFromEaves) Then
            'Bottom Left of Eaves
            dimensionBottomLeftOfEaves = New PointF(dimensionBottomMidPosition.X - dimensionTextSize.Width, dimensionBottomMidPosition.Y)
            ' Suppose MeasureString gives 300 by 108 and m_position is (1000, 500). The leader
            ' is then at y 446 and runs to x 700. The arrow base is at x 900 from y 426 to
            ' 466, and the text's top left is (700, 318), so the text ends at the tick.
            dimensionBottomRightOfEavesTextPosition = New PointF(dimensionBottomLeftOfEaves.X, dimensionBottomLeftOfEaves.Y - (dimensionTextSize.Height + dimensionHeightAboveLine))
            dimensionBottomRightOfEaves = New PointF(dimensionBottomMidPosition.X - dimensionLineLength, dimensionBottomMidPosition.Y - dimensionHeightAboveLine)
            dimensionBottomRightOfMidWeb = New PointF(dimensionBottomMidPosition.X - dimensionLineLength, dimensionBottomMidPosition.Y + dimensionHeightAboveLine)

        ElseIf (Me._backOfWebOnLeft AndAlso Not Me._dimensionFromEaves) OrElse (Not Me._backOfWebOnLeft AndAlso Me._dimensionFromEaves) Then

            'Bottom Right of Eaves
            dimensionBottomLeftOfEaves = New PointF(dimensionBottomMidPosition.X + dimensionTextSize.Width, dimensionBottomMidPosition.Y)
            ' On the right side the text starts at the tick, and the arrow base sits 100 to
            ' the right of it.
            dimensionBottomRightOfEavesTextPosition = New PointF(dimensionBottomMidPosition.X, dimensionBottomMidPosition.Y - (dimensionTextSize.Height + dimensionHeightAboveLine))
            dimensionBottomRightOfEaves = New PointF(dimensionBottomMidPosition.X + dimensionLineLength, dimensionBottomMidPosition.Y - dimensionHeightAboveLine)
            dimensionBottomRightOfMidWeb = New PointF(dimensionBottomMidPosition.X + dimensionLineLength, dimensionBottomMidPosition.Y + dimensionHeightAboveLine)

        End If

        g.DrawLine(dimensionPen, position, dimensionTopPosition)
        g.DrawLine(dimensionPen, dimensionBottomMidPosition, dimensionBottomLeftOfEaves)
        ' PointA and PointB are the same point where the leader meets the tick, so the five
        ' points close into a triangle. Its tip is on the tick, and its base lies 100 along
        ' the leader and spans 40 vertically.
        g.FillPolygon(Brushes.Black, New PointF() {dimensionBottomRightOfEavesLinePointA, dimensionBottomRightOfEaves, dimensionBottomRightOfEavesLinePointB, dimensionBottomRightOfMidWeb, dimensionBottomRightOfEaves})
        ' The point is the text's top left, so the text box's bottom edge sits
        ' dimensionHeightAboveLine above the leader.
        g.DrawString(Me._dimensionText, dimensionFont, Brushes.Black, dimensionBottomRightOfEavesTextPosition)
        dimensionFont.Dispose()
        dimensionPen.Dispose()

    End Sub

    Public Overrides Function ToDXF() As String
        Return Nothing
    End Function

#End Region

End Class

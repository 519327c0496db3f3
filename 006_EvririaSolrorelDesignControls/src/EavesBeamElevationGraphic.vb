Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design

''' <summary>
''' Draws an eaves beam section as one closed outline: the top flange and its lip are built as a
''' separate path and tilted, then joined to the webs, the indents and the bottom flange.
''' </summary>
Public Class EavesBeamElevationGraphic
    Inherits EavesBeamGraphic

    Public Sub New()
    End Sub

    Public Sub New(ByVal graphicPosition As Point)
        Me.New()
        Me.m_position = graphicPosition
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal sectionDepth_mm As Single, ByVal thickness_mm As Single, ByVal topFlangeWidth_mm As Single, ByVal topFlangeLipHeight_mm As Single, ByVal bottomFlangeWidth_mm As Single, ByVal bottomFlangeLipHeight_mm As Single, ByVal webHeight_mm As Single, ByVal webCentre_mm As Single, ByVal bottomOuterWebHeight_mm As Single, ByVal arcRadiusOuter_mm As Single, ByVal arcRadiusInner_mm As Single, ByVal flangeAngle_degrees As Single, ByVal webIndent_mm As Single, ByVal topOuterWebHeight_mm As Single, ByVal webIndentHeight_mm As Single)
        Me.New(graphicPosition)
        ' Depth and bottom flange width go through their properties so that m_size follows them;
        ' the other measurements are written straight to the fields.
        Me.SectionDepth_mm = sectionDepth_mm
        Me.m_thickness_mm = thickness_mm
        Me.m_topFlangeWidth_mm = topFlangeWidth_mm
        Me.m_topFlangeLipHeight_mm = topFlangeLipHeight_mm
        Me.BottomFlangeWidth_mm = bottomFlangeWidth_mm
        Me.m_bottomFlangeLipHeight_mm = bottomFlangeLipHeight_mm
        Me.m_webHeight_mm = webHeight_mm
        Me.m_webCentre_mm = webCentre_mm
        Me.m_bottomOuterWebHeight_mm = bottomOuterWebHeight_mm
        Me.m_arcRadiusOuter_mm = arcRadiusOuter_mm
        Me.m_arcRadiusInner_mm = arcRadiusInner_mm
        Me.m_flangeAngle_degrees = flangeAngle_degrees
        Me.m_webIndent_mm = webIndent_mm
        Me.m_topOuterWebHeight_mm = topOuterWebHeight_mm
        Me.m_webIndentHeight_mm = webIndentHeight_mm
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal rotation As Single)
        Me.New()
        Me.m_position = graphicPosition
        Me.Rotation = rotation
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal sectionDepth_mm As Single, ByVal thickness_mm As Single, ByVal topFlangeWidth_mm As Single, ByVal topFlangeLipHeight_mm As Single, ByVal bottomFlangeWidth_mm As Single, ByVal bottomFlangeLipHeight_mm As Single, ByVal webHeight_mm As Single, ByVal webCentre_mm As Single, ByVal bottomOuterWebHeight_mm As Single, ByVal arcRadiusOuter_mm As Single, ByVal arcRadiusInner_mm As Single, ByVal flangeAngle_degrees As Single, ByVal webIndent_mm As Single, ByVal topOuterWebHeight_mm As Single, ByVal webIndentHeight_mm As Single, ByVal rotation As Single)
        ' Works like the longer constructor above, except that the chained constructor first
        ' applies the rotation through the Rotation property.
        Me.New(graphicPosition, rotation)
        Me.SectionDepth_mm = sectionDepth_mm
        Me.m_thickness_mm = thickness_mm
        Me.m_topFlangeWidth_mm = topFlangeWidth_mm
        Me.m_topFlangeLipHeight_mm = topFlangeLipHeight_mm
        Me.BottomFlangeWidth_mm = bottomFlangeWidth_mm
        Me.m_bottomFlangeLipHeight_mm = bottomFlangeLipHeight_mm
        Me.m_webHeight_mm = webHeight_mm
        Me.m_webCentre_mm = webCentre_mm
        Me.m_bottomOuterWebHeight_mm = bottomOuterWebHeight_mm
        Me.m_arcRadiusOuter_mm = arcRadiusOuter_mm
        Me.m_arcRadiusInner_mm = arcRadiusInner_mm
        Me.m_flangeAngle_degrees = flangeAngle_degrees
        Me.m_webIndent_mm = webIndent_mm
        Me.m_topOuterWebHeight_mm = topOuterWebHeight_mm
        Me.m_webIndentHeight_mm = webIndentHeight_mm
    End Sub


    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim EavesBeamPath As GraphicsPath

        Dim origin As GraphicsContainer
        ' The container saves the Graphics state, and EndContainer undoes the smoothing mode and
        ' rotation set here so that later drawing is unaffected.
        origin = g.BeginContainer

        g.SmoothingMode = SmoothingMode.HighQuality ' anti-alias the drawing

        'set the rotation
        Dim t As Matrix
        t = g.Transform
        If Me.m_rotation <> 0 Then
            ' The rotation turns about the graphic's position and is prepended to any transform
            ' already on the Graphics, and the changed matrix is assigned back so that it takes
            ' effect; a rotation of zero skips this step.
            t.RotateAt(Me.m_rotation, New PointF(CSng(Me.m_position.X), CSng(Me.m_position.Y)), MatrixOrder.Prepend)
            g.Transform = t
        End If

        EavesBeamPath = Me.Path

        Dim bfill As Brush = Me.CurrentFillBrush
        If Not bfill Is Nothing Then
            ' The shape is filled first so the outline drawn next lies on top; a brush or pen of
            ' Nothing skips that pass.
            g.FillPath(bfill, EavesBeamPath)
        End If

        Dim bdraw As Pen = Me.CurrentDrawPen

        If Not bdraw Is Nothing Then
            g.DrawPath(bdraw, EavesBeamPath)
        End If

        g.EndContainer(origin)
        EavesBeamPath.Dispose()
        t.Dispose()
    End Sub

    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim EavesBeamPath As GraphicsPath
        ' create a path to contain the elements
        EavesBeamPath = New GraphicsPath

        Dim f As GraphicsPath
        ' create a path to contain the base section
        f = New GraphicsPath

        Dim m As Matrix

        ' This works out to minus the flange angle: 10 degrees gives 10 - 20 = -10.
        Dim a As Single = Me.FlangeAngle_degrees - (Me.FlangeAngle_degrees + Me.FlangeAngle_degrees)

        Dim ap, bp, cp, dp, ep, fp, gp, hp, ip, jp, kp, lp, mp, np, op, qp, rp, sp, tp, up, vp, wp, xp, yp, zp, app, bpp, cpp As PointF
        Dim tfl, tfll, bfl, bfll, owh As Single
        ' Straight lengths between bends: each flange loses one outer radius at each end, while
        ' the lips and the lower outer web lose one; for example, TopFlangeWidth 100 with outer
        ' radius 5 gives tfl = 90.
        tfl = Me.m_topFlangeWidth_mm - (Me.m_arcRadiusOuter_mm * 2)
        tfll = Me.m_topFlangeLipHeight_mm - Me.m_arcRadiusOuter_mm
        bfl = Me.m_bottomFlangeWidth_mm - (Me.m_arcRadiusOuter_mm * 2)
        bfll = Me.m_bottomFlangeLipHeight_mm - Me.m_arcRadiusOuter_mm
        owh = Me.m_bottomOuterWebHeight_mm - Me.m_arcRadiusOuter_mm

        'construct a rectangle for the top right arc
        Dim tra As RectangleF
        ' Each arc rectangle is a square twice the radius on a side, placed so the arc touches the
        ' section's outer box (outer arcs) or that box inset by Thickness (inner arcs); tra sits
        ' at the origin X, Y.
        tra = New RectangleF(Me.X, Me.Y, Me.m_arcRadiusOuter_mm * 2, Me.m_arcRadiusOuter_mm * 2)
        ' create a rectangle for the top left outer arcs
        Dim trbo As RectangleF
        trbo = New RectangleF(Me.X + Me.m_topFlangeWidth_mm - (Me.m_arcRadiusOuter_mm * 2), Me.Y, Me.m_arcRadiusOuter_mm * 2, Me.m_arcRadiusOuter_mm * 2)
        ' create a rectangle for the top right inner arc
        Dim trai As RectangleF
        trai = New RectangleF(Me.X + Me.m_topFlangeWidth_mm - Me.m_thickness_mm - (Me.m_arcRadiusInner_mm * 2), Me.Y + Me.m_thickness_mm, Me.m_arcRadiusInner_mm * 2, Me.m_arcRadiusInner_mm * 2)
        ' create a rectangle for the top left inner arc
        Dim tlai As RectangleF
        tlai = New RectangleF(Me.X + Me.m_thickness_mm, Me.Y + Me.m_thickness_mm, Me.m_arcRadiusInner_mm * 2, Me.m_arcRadiusInner_mm * 2)
        ' create a rectangle for the bottom left inner arc
        Dim blai As RectangleF
        blai = New RectangleF(Me.X + Me.m_thickness_mm, Me.Y + Me.m_sectionDepth_mm - (Me.m_arcRadiusInner_mm * 2) - Me.m_thickness_mm, Me.m_arcRadiusInner_mm * 2, Me.m_arcRadiusInner_mm * 2)
        ' create a rectangle for the bottom right inner arc
        Dim brai As RectangleF
        brai = New RectangleF(Me.X + Me.m_bottomFlangeWidth_mm - Me.m_thickness_mm - (Me.m_arcRadiusInner_mm * 2), Me.Y + Me.m_sectionDepth_mm - (Me.m_arcRadiusInner_mm * 2) - Me.m_thickness_mm, Me.m_arcRadiusInner_mm * 2, Me.m_arcRadiusInner_mm * 2)
        ' create a rectangle for the bottom right outer arc
        Dim brao As RectangleF
        brao = New RectangleF(Me.X + Me.m_bottomFlangeWidth_mm - (Me.m_arcRadiusOuter_mm * 2), Me.Y + Me.m_sectionDepth_mm - (Me.m_arcRadiusOuter_mm * 2), Me.m_arcRadiusOuter_mm * 2, Me.m_arcRadiusOuter_mm * 2)
        ' create a rectangle for the bottom left outer arc
        Dim blao As RectangleF
        blao = New RectangleF(Me.X, Me.Y + Me.m_sectionDepth_mm - (Me.m_arcRadiusOuter_mm * 2), Me.m_arcRadiusOuter_mm * 2, Me.m_arcRadiusOuter_mm * 2)

        'top rhs outer points
        kp = New PointF(Me.X + Me.m_arcRadiusOuter_mm, Me.Y)
        lp = New PointF(kp.X + tfl, kp.Y)

        jp = New PointF(Me.X + Me.m_topFlangeWidth_mm, Me.Y + Me.m_arcRadiusOuter_mm)
        ' The lip end sits TopFlangeLipHeight below the outer top face: jp is at Y + r, and adding
        ' tfll gives Y + TopFlangeLipHeight.
        ip = New PointF(jp.X, jp.Y + tfll)

        hp = New PointF(ip.X - Me.m_thickness_mm, ip.Y)
        ap = New PointF(hp.X, hp.Y - tfll)

        'top rhs inner points
        dp = New PointF(Me.X + Me.m_topFlangeWidth_mm - Me.m_arcRadiusInner_mm - Me.m_thickness_mm, Me.Y + Me.m_thickness_mm)
        cp = New PointF(dp.X - tfl, dp.Y)

        'top lhs inner points
        fp = New PointF(Me.X + Me.m_thickness_mm, Me.Y + Me.m_thickness_mm + Me.m_arcRadiusInner_mm)
        ' The inner web starts where the inner bend ends and runs down by TopOuterWebHeight less
        ' the outer radius.
        ep = New PointF(Me.X + Me.m_thickness_mm, Me.Y + Me.m_thickness_mm + Me.m_arcRadiusInner_mm + (Me.m_topOuterWebHeight_mm - Me.m_arcRadiusOuter_mm))

        ' top webs indents, and brake
        gp = New PointF(ep.X + Me.m_webIndent_mm, ep.Y + Me.m_webIndentHeight_mm)
        mp = New PointF(gp.X, gp.Y + Me.m_webHeight_mm)

        np = New PointF(mp.X - Me.m_webIndent_mm, mp.Y + Me.m_webIndentHeight_mm)
        ' op meets the bottom inner arc exactly when SectionDepth equals TopOuterWebHeight +
        ' BottomOuterWebHeight + 2 x WebIndentHeight + WebHeight, given the radius rule above; for
        ' example, 60 + 60 + 2 x 10 + 200 = 340.
        op = New PointF(np.X, np.Y + owh)

        'bottom lhs inner points
        qp = New PointF(Me.X + Me.m_thickness_mm + Me.m_arcRadiusInner_mm, Me.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm)
        rp = New PointF(qp.X + bfl, qp.Y)

        'bottom rhs inner points
        sp = New PointF(Me.X + Me.m_bottomFlangeWidth_mm - Me.m_thickness_mm, Me.Y + Me.m_sectionDepth_mm - Me.m_thickness_mm - Me.m_arcRadiusInner_mm)
        ' sp to vp trace the bottom lip: up by BottomFlangeLipHeight less the outer radius, across
        ' by Thickness, then back down.
        tp = New PointF(sp.X, sp.Y - bfll)

        up = New PointF(tp.X + Me.m_thickness_mm, tp.Y)
        vp = New PointF(up.X, up.Y + bfll)

        'bottom rhs outer points
        wp = New PointF(Me.X + Me.m_bottomFlangeWidth_mm - Me.m_arcRadiusOuter_mm, Me.Y + Me.m_sectionDepth_mm)
        xp = New PointF(wp.X - bfl, wp.Y)

        'bottom lhs outer points
        yp = New PointF(Me.X, Me.Y + Me.m_sectionDepth_mm - Me.m_arcRadiusOuter_mm)
        ' The outer web points climb from the bottom, following the inner web in reverse with the
        ' same indent, so the two faces stay Thickness apart.
        zp = New PointF(yp.X, yp.Y - owh)

        'bottom web indents
        app = New PointF(zp.X + Me.m_webIndent_mm, zp.Y - Me.m_webIndentHeight_mm)
        bpp = New PointF(app.X, app.Y - Me.m_webHeight_mm)

        'top web indents
        bp = New PointF(bpp.X - Me.m_webIndent_mm, bpp.Y - Me.m_webIndentHeight_mm)
        ' Under the depth rule, cpp lands at X, Y + ArcRadiusOuter, the rotation pivot, so
        ' CloseFigure meets the tilted flange there whatever the angle.
        cpp = New PointF(bp.X, bp.Y - (Me.m_topOuterWebHeight_mm - Me.m_arcRadiusOuter_mm))


        ' create the top flange
        With f
            ' GDI+ measures angles clockwise from the positive x axis with y pointing down, so
            ' starting at -180 and sweeping 90 runs from the left point of tra to its top point,
            ' which is kp.
            .AddArc(tra, -180, 90)   'top right arc
            .AddLine(kp, lp)
            .AddArc(trbo, -90, 90)  'top left arc
            .AddLine(jp, ip)
            .AddLine(ip, hp)
            .AddLine(hp, ap)
            ' The negative sweeps trace the inner arcs backwards, keeping the figure moving round
            ' the section in one direction.
            .AddArc(trai, 0, -90)
            .AddLine(dp, cp)
            .AddArc(tlai, -90, -90)
        End With


        'rotate the upper side of the beam by the flange angle
        m = New Matrix
        With m
            ' The pivot is the start of the first arc, so that point stays fixed while the rest of
            ' the flange, the lip and the inner face turn about it.
            .RotateAt(a, New PointF(Me.X, Me.Y + Me.m_arcRadiusOuter_mm))
        End With
        f.Transform(m)
        m.Dispose()


        ' open a new section
        With EavesBeamPath
            .StartFigure()

            ' Passing True joins the flange into the current figure; the web points are not
            ' rotated, so the line from the flange's last point to fp bridges whatever gap the
            ' tilt opens at the inner bend.
            .AddPath(f, True)
            'and the web
            .AddLine(fp, ep)

            .AddLine(ep, gp)
            .AddLine(gp, mp)
            .AddLine(mp, np)
            .AddLine(np, op)
            ' Sweeping -90 from the left point ends at the bottom point of blai, which is qp.
            .AddArc(blai, -180, -90)

            'bottom of the web
            .AddLine(qp, rp)
            .AddArc(brai, 90, -90)

            .AddLine(sp, tp)
            .AddLine(tp, up)
            .AddLine(up, vp)
            ' This arc runs from its right point, the foot of the lip, to its bottom point, wp.
            .AddArc(brao, 0, 90)

            'bottom of the flange
            .AddLine(wp, xp)
            .AddArc(blao, 90, 90)
            'add the left web
            .AddLine(yp, zp)
            .AddLine(zp, app)
            .AddLine(app, bpp)
            .AddLine(bpp, bp)
            .AddLine(bp, cpp)

            ' This closes the outline back to the first point of the flange figure.
            .CloseFigure()
        End With

        f.Dispose()
        Return EavesBeamPath
    End Function

    Public Overrides Function ToDXF() As String
        Dim sTemp As String
        Return sTemp
    End Function

End Class

Imports System.Drawing.Drawing2D
Imports Evriria.Drawing

''' <summary>
''' An eaves beam seen from above: a rectangle as long as the start-to-end distance and as wide as
''' the wider flange, centred on the beam axis through the start point and turned along the beam.
''' </summary>
Public Class EavesBeamPlanGraphic
    Inherits EavesBeamGraphic

    ''' <summary>
    ''' The start is stored before the end property is set, because the end setter derives the
    ''' rotation and position from both points. The section values are taken in the order of
    ''' EavesBeamElevationGraphic's constructor; depth and bottom flange width go through their
    ''' properties so that m_size follows them.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, ByVal sectionDepth_mm As Single, ByVal thickness_mm As Single, ByVal topFlangeWidth_mm As Single, ByVal topFlangeLipHeight_mm As Single, ByVal bottomFlangeWidth_mm As Single, ByVal bottomFlangeLipHeight_mm As Single, ByVal webHeight_mm As Single, ByVal webCentre_mm As Single, ByVal bottomOuterWebHeight_mm As Single, ByVal arcRadiusOuter_mm As Single, ByVal arcRadiusInner_mm As Single, ByVal flangeAngle_degrees As Single, ByVal webIndent_mm As Single, ByVal topOuterWebHeight_mm As Single, ByVal webIndentHeight_mm As Single)
        Me.m_startCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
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
        Dim origin As GraphicsContainer = g.BeginContainer
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim t As Matrix = g.Transform
        If Me.m_rotation <> 0 Then
            t.RotateAt(Me.m_rotation, New PointF(CSng(Me.m_position.X), CSng(Me.m_position.Y)), MatrixOrder.Prepend)
            g.Transform = t
        End If
        Me.FillAndDrawPath(g, Me.Path)
        g.EndContainer(origin)
    End Sub

    ''' <summary>
    ''' Example: start (0,0), end (5000,0), flanges 120 and 100 give x 0 to 5000, y -60 to 60.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim width As Single = Math.Max(m_topFlangeWidth_mm, m_bottomFlangeWidth_mm)
        Dim length As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
        Dim EavesBeamPath As New GraphicsPath
        EavesBeamPath.AddRectangle(New RectangleF(m_position.X, m_position.Y - width / 2, length, width))
        Return EavesBeamPath
    End Function

End Class

Imports Evriria.Drawing
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Side view of a beam: a four-sided outline whose ends lean with the rotation angle, plus two
''' lines for the inner flange faces. Path builds all of this around m_position, and Draw and
''' ObjectBounds then apply the rotation.
''' </summary>
Public Class UniversalBeamAcrossGraphic
    Inherits UniversalBeamGraphic

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Path uses only the distance between these two points, as the beam length.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR)
        Me.New()
        m_startCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
    End Sub

    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
                    ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
                    ByVal flangeThickness_mm As Single, ByVal webThickness_mm As Single, _
                    ByVal rootRadius_mm As Single, ByVal startConnectionCutback_mm As Double, _
                    ByVal endConnectionCutback_mm As Double, ByVal startConnectionAngle_degrees As Double, _
                    ByVal endConnectionAngle_degrees As Double)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        ' Depth and width go through their properties; the other values are written straight to
        ' the fields.
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_flangeThickness_mm = flangeThickness_mm
        m_webThickness_mm = webThickness_mm
        m_rootRadius_mm = rootRadius_mm
        _startConnectionCutback_mm = startConnectionCutback_mm
        _endConnectionCutback_mm = endConnectionCutback_mm
        _startConnectionAngle_degrees = startConnectionAngle_degrees
        _endConnectionAngle_degrees = endConnectionAngle_degrees
    End Sub

    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
                   ByVal rotation As Single)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        ' Rotate the graphic.
        Me.Rotation = rotation
    End Sub

    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
                   ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
                   ByVal flangeThickness_mm As Single, ByVal webThickness_mm As Single, _
                   ByVal rootRadius_mm As Single, ByVal startConnectionCutback_mm As Double, _
                   ByVal endConnectionCutback_mm As Double, ByVal startConnectionAngle_degrees As Double, _
                   ByVal endConnectionAngle_degrees As Double, ByVal rotation As Single)
        ' Chaining to the rotation overload sets the coordinates and rotation first, then the
        ' section and connection values.
        Me.New(startCoordinates_mm, endCoordinates_mm, rotation)
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_flangeThickness_mm = flangeThickness_mm
        m_webThickness_mm = webThickness_mm
        m_rootRadius_mm = rootRadius_mm
        _startConnectionCutback_mm = startConnectionCutback_mm
        _endConnectionCutback_mm = endConnectionCutback_mm
        _startConnectionAngle_degrees = startConnectionAngle_degrees
        _endConnectionAngle_degrees = endConnectionAngle_degrees
    End Sub

    ' Returns the bounds of the UB graphic.
    Public Function ObjectBounds() As RectangleF
        ' Obtain the path.
        Dim beamPath As GraphicsPath = Path()
        ' Obtain the bounds of the path.
        ' Create a new matrix with no translate or scaling or rotating vertices. 
        Dim rotationMatrix As New System.Drawing.Drawing2D.Matrix
        ' Applies the same rotation about m_position that Draw applies, but without any transform
        ' already on a Graphics, so the bounds are in the shape's own coordinates. At zero
        ' rotation the unrotated bounds are returned. The path is newly built by Path, so
        ' transforming it affects nothing else.
        If m_rotation <> 0 Then
            rotationMatrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Append)
            beamPath.Transform(rotationMatrix)
        End If
        Return beamPath.GetBounds()
    End Function

    ' Draw
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Create a new graphics container.
        Dim gContainer As GraphicsContainer = g.BeginContainer()
        ' Set the smoothing mode.
        If m_rotation Mod 90 = 0 Then
            ' Same smoothing rule as the snow drift graphic: axis-aligned rotations are drawn
            ' without antialiasing.
            g.SmoothingMode = SmoothingMode.None
        Else
            g.SmoothingMode = SmoothingMode.HighQuality
        End If
        ' Perform rotation (if required)
        Dim saveMatrix As Matrix
        saveMatrix = g.Transform
        If m_rotation <> 0 Then
            saveMatrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = saveMatrix
        End If

        ' Create a new GraphicsPath object.
        Dim graphicPath As New GraphicsPath
        ' Get the graphics path.
        graphicPath = Path()
        ' Get the current fill brush (if any)
        Dim fillBrush As Brush = CurrentFillBrush()
        ' Next, fill the graphic path (if required)
        If Not (fillBrush Is Nothing) Then
            ' Fill and outline follow selection only; the highlighted state is not consulted here.
            g.FillPath(fillBrush, graphicPath)
        End If
        ' Obtain the current draw pen and draw the graphics path (if required)
        Dim drawPen As Pen = CurrentDrawPen()
        ' Draw the graphics path.
        If Not (drawPen Is Nothing) Then
            g.DrawPath(drawPen, graphicPath)
        End If
        ' End the graphics container.
        g.EndContainer(gContainer)
        'GraphicPath is type IDisposable and needs to be disposed of when no longer needed to 
        'release the resources it is using
        graphicPath.Dispose()
    End Sub

    ' Plot the section in global co-ordinates.
    Public Overrides Function Path() As GraphicsPath

        ' Get the bounding rectangle of the section.
        Dim boundingRectangle As New RectangleF
        ' Create figure
        Dim beamPath As New GraphicsPath

        ' The beam length is the straight-line distance between start and end as PointF, so only
        ' two coordinates enter it.
        Dim LengthOfBeam As Single = Evriria.Drawing.Line2DF.LengthF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF())
        ' The rectangle's top-left corner is m_position, its width is the beam length and its
        ' height is the section depth. It is later shifted up by half the depth so that m_position
        ' ends on the mid-depth line.
        boundingRectangle = New RectangleF(m_position.X, m_position.Y, LengthOfBeam, m_sectionDepth_mm)

        With beamPath
            ' The start of the figure, the outline of the beam.
            .StartFigure()

            ' Variables for defining the cutbacks at the start and end of the beam.
            Dim startConnectionCutback As Single
            Dim endConnectionCutback As Single
            Dim rotationDegrees As Double
            Dim rotationRadians As Double
            Dim depth As Double
            Dim heightOffset As Double
            Dim startTaperHeight As Single
            ' Variables to define positions.
            Dim xPos As Single
            Dim xLength As Single
            ' Variables to specify the co-ordinates of the corner points.
            Dim topLeftPoint As PointF
            Dim topRightPoint As PointF
            Dim bottomLeftPoint As PointF
            Dim bottomRightPoint As PointF

            ' Retrieve the start and end connection cutbacks
            startConnectionCutback = _startConnectionCutback_mm
            endConnectionCutback = _endConnectionCutback_mm

            ' Convert the rotation of the beam to radians.
            rotationDegrees = m_rotation
            rotationRadians = rotationDegrees * (System.Math.PI / 180)
            depth = boundingRectangle.Height

            ' The horizontal offset of the cut ends across the depth of the section.
            heightOffset = depth * System.Math.Tan(rotationRadians)
            ' The ends lean across the section by depth × tan(rotation), split evenly about xPos.
            ' For example, depth 300 at 10° gives 300 × 0.1763 ≈ 52.9, so the top corners sit 26.4
            ' left of xPos and the bottom corners 26.4 right. At 0° the outline is a plain
            ' rectangle.
            startTaperHeight = heightOffset / 2

            ' The cutbacks measured along the beam.
            startConnectionCutback = System.Math.Abs(CSng(_startConnectionCutback_mm / System.Math.Cos(rotationRadians)))
            ' Each cutback is lengthened by 1 / cos(rotation), so 20 mm at 10° becomes 20 / 0.9848
            ' ≈ 20.3 mm. Abs keeps the result positive where the cosine is negative. As the
            ' rotation nears ±90° the cosine nears zero, and both this value and the taper grow
            ' without bound.
            endConnectionCutback = System.Math.Abs(CSng(_endConnectionCutback_mm / System.Math.Cos(rotationRadians)))

            ' Start and length of the beam between the cutbacks.
            xPos = boundingRectangle.X + startConnectionCutback
            ' Length left between the cutbacks; a 6000 mm beam with two 20.3 mm cutbacks gives
            ' 5959.4. If the cutbacks together exceed the length, xLength goes negative and the
            ' outline folds over itself.
            xLength = boundingRectangle.Width - (startConnectionCutback + endConnectionCutback)

            topLeftPoint = New PointF(xPos - startTaperHeight, boundingRectangle.Y)
            topRightPoint = New PointF(xPos - startTaperHeight + xLength, boundingRectangle.Y)
            bottomLeftPoint = New PointF(xPos + startTaperHeight, boundingRectangle.Y + boundingRectangle.Height)
            bottomRightPoint = New PointF(xPos + startTaperHeight + xLength, boundingRectangle.Y + boundingRectangle.Height)

            ' AddPolygon closes the shape itself, running along the bottom from left to right and
            ' back along the top.
            .AddPolygon(New PointF() {bottomLeftPoint, bottomRightPoint, topRightPoint, topLeftPoint})
            ' End Section.
            .CloseFigure()

            ' The inside faces of the flanges, offset by the flange thickness plus the root radius.
            Dim flangeOffset As Single
            ' Each flange line sits the flange thickness plus the root radius in from its outer
            ' face, for example 15 + 10 = 25 mm.
            depth = m_flangeThickness_mm + m_rootRadius_mm
            heightOffset = depth * System.Math.Tan(rotationRadians)
            ' Shifting the line ends by the same slope keeps them on the sloped end cuts. At 10°
            ' the shift is 25 × 0.1763 ≈ 4.4 mm: left for the bottom line, which is higher than
            ' the bottom face, and right for the top line, which is lower than the top face.
            flangeOffset = heightOffset

            ' Inside face of the bottom flange.
            .StartFigure()
            Dim linePoint1 As New PointF(bottomLeftPoint.X - flangeOffset, bottomLeftPoint.Y - (m_flangeThickness_mm + m_rootRadius_mm))
            Dim linePoint2 As New PointF(bottomRightPoint.X - flangeOffset, bottomRightPoint.Y - (m_flangeThickness_mm + m_rootRadius_mm))
            .AddLine(linePoint1, linePoint2)
            ' Each flange line is its own figure, so it is not joined to the outline or to the
            ' other line.
            .CloseFigure()

            ' Inside face of the top flange.
            .StartFigure()
            linePoint2 = New PointF(topLeftPoint.X + flangeOffset, topLeftPoint.Y + (m_flangeThickness_mm + m_rootRadius_mm))
            linePoint1 = New PointF(topRightPoint.X + flangeOffset, topRightPoint.Y + (m_flangeThickness_mm + m_rootRadius_mm))
            .AddLine(linePoint2, linePoint1)
            .CloseFigure()

            'Create a translate transform matrix, translating the Y co-ordinate by half the total section depth.
            ' to account for the y position of the left of the beam section being half the way down the beam.
            Dim newMatrix1 As New System.Drawing.Drawing2D.Matrix
            ' After this shift m_position lies at mid-depth on the left edge of the bounding
            ' rectangle, so the rotation in Draw and ObjectBounds turns the beam about its centre
            ' line.
            newMatrix1.Translate(0, -(boundingRectangle.Height / 2))
            .Transform(newMatrix1)
        End With

        Return beamPath

    End Function


    ' ToDXF
    Public Overrides Function ToDXF() As String

    End Function
End Class

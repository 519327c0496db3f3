Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Evriria.Drawing

''' <summary>
''' Plan-view graphic for one wall rail: a rectangle along the start-to-end line, as deep as the
''' section depth, rotated about m_position when drawn. It draws no overlays and does not override
''' HitTest, so hit testing comes from the base class.
''' </summary>
Public Class RailPlanGraphic
    Inherits MultibeamGraphic

#Region "Constructers"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Start is set before end and each setter recomputes Rotation from both points, so the angle
    ''' is only right after the end is assigned.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR)
        Me.New()
        Me.StartCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
    End Sub

    ''' <summary>
    ''' Sets only the section sizes. SectionDepth_mm and FlangeWidth_mm go through properties, while
    ''' the rest are written straight to fields. Path here uses only the depth.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
                   ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
                   ByVal middleWebHeight_mm As Single, ByVal thickness_mm As Single, _
                   ByVal lipWidth_mm As Single, ByVal lipHeight_mm As Single, _
                   ByVal webArcRadiusOuter_mm As Single, ByVal webArcRadiusInner_mm As Single, _
                   ByVal flangeArcRadiusOuter_mm As Single, ByVal flangeArcRadiusInner_mm As Single, _
                   ByVal webIndent_mm As Single, ByVal outerWebHeight_mm As Single)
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
    End Sub

    ''' <summary>
    ''' Rotation is assigned after the coordinates, so this explicit value replaces the angle the
    ''' setters derived.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, ByVal rotation As Single)
        Me.New(startCoordinates_mm, endCoordinates_mm)
        Me.Rotation = rotation
    End Sub

    ''' <summary>
    ''' Chains through the rotation overload, so the explicit rotation replaces the angle derived
    ''' from the points.
    ''' </summary>
    Public Sub New(ByVal startCoordinates_mm As Point3DR, ByVal endCoordinates_mm As Point3DR, _
               ByVal sectionDepth_mm As Single, ByVal flangeWidth_mm As Single, _
               ByVal middleWebHeight_mm As Single, ByVal thickness_mm As Single, _
               ByVal lipWidth_mm As Single, ByVal lipHeight_mm As Single, _
               ByVal webArcRadiusOuter_mm As Single, ByVal webArcRadiusInner_mm As Single, _
               ByVal flangeArcRadiusOuter_mm As Single, ByVal flangeArcRadiusInner_mm As Single, _
               ByVal webIndent_mm As Single, ByVal outerWebHeight_mm As Single, _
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
            ' Moving either point re-aims the rail and discards any explicit Rotation set earlier.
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
    ''' Draws inside a graphics container so the smoothing mode and rotation set here are undone at
    ''' EndContainer.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        Dim drawPen As Pen, fillBrush As Brush

        ' Begin a new graphics container
        Dim c As GraphicsContainer = g.BeginContainer
        ' Turn antialiasing off for unrotated graphics
        If Me.m_rotation Mod 90 = 0 Then
            ' Multiples of 90 draw without antialiasing; any other angle, such as 30, gets high
            ' quality smoothing.
            g.SmoothingMode = SmoothingMode.None
        Else
            g.SmoothingMode = SmoothingMode.HighQuality
        End If

        ' Store the current transformation state (position rotation)
        Dim currentState As Drawing2D.Matrix = g.Transform

        ' Rotate the transformation about this graphics' position
        If Not Me.m_rotation = 0 Then
            ' Assigning the rotated copy back is what applies it, because g.Transform returns a
            ' copy; the rotation pivots on the rounded position that Path uses as its corner.
            currentState.RotateAt(m_rotation, _
                                New PointF(CInt(Me.m_position.X), _
                                           CInt(Me.m_position.Y)), _
                                Drawing2D.MatrixOrder.Prepend)

            ' Play back the current graphics transfromation state 
            g.Transform = currentState
        End If

        Dim railPath As GraphicsPath

        ' Path is unrotated; the transform above supplies the rotation.
        railPath = Me.Path

        ' Draw the graphic
        fillBrush = Me.CurrentFillBrush
        ' Fill and outline come from the base class's current brush and pen. When either is
        ' Nothing that step is skipped, so a rail can be drawn outline-only or fill-only.
        If Not fillBrush Is Nothing Then g.FillPath(fillBrush, railPath)

        drawPen = Me.CurrentDrawPen
        If Not drawPen Is Nothing Then g.DrawPath(drawPen, railPath)

        ' Close the graphics container
        g.EndContainer(c)

        railPath.Dispose()
        currentState.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a rectangle of the plan length by the section depth, cornered at the rounded position
    ''' and shifted in -Y by its depth. For example, position (0, 3000), length 5000 and depth 200
    ''' give Y 2800 to 3000.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim railPath As New GraphicsPath
        Dim rail As RectangleF
        Dim translateMatrix As Matrix
        Dim sectionLength_mm As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF, m_endCoordinates_mm.ToPointF)
        rail = New RectangleF(CInt(Me.m_position.X), CInt(Me.m_position.Y), sectionLength_mm, Me.m_sectionDepth_mm)
        With railPath
            .StartFigure()
            .AddRectangle(rail)
            .CloseFigure()
            translateMatrix = New Matrix
            translateMatrix.Translate(0, -rail.Height)
            .Transform(translateMatrix)
            translateMatrix.Dispose()
        End With
        Return railPath
    End Function

    Public Overrides Function ToDXF() As String
        Dim s As String = Nothing
        Return s
    End Function
#End Region

End Class

Imports System.Drawing.Drawing2D

''' <summary>
''' Builds and draws the closed outline of a lipped channel cross-section. The web is on the left at
''' X, the top and bottom flanges run to the right, and a lip turns inward at the right edge of each
''' flange. Every corner is rounded, with one outer radius and one inner radius. Y grows downward,
''' so the top flange is at Y and the bottom flange at Y plus the section depth. Path rebuilds the
''' geometry from the six dimension fields on every call, and Draw rotates, fills and outlines it.
''' </summary>
Public Class MultichannelGraphic
    Inherits ShapeGraphic

    ' Variables
    Protected m_sectionDepth_mm As Single
    ''' <summary>
    ''' Outer width, from the outer face of the web to the outer face of the lips. The
    ''' FlangeWidth_mm setter also copies it into m_size.Width.
    ''' </summary>
    Protected m_flangeWidth_mm As Single
    ''' <summary>
    ''' One thickness is used for the web, both flanges and both lips, so every inner face sits this
    ''' far in from its outer face.
    ''' </summary>
    Protected m_thickness_mm As Single
    ''' <summary>
    ''' Distance from the outer flange face to the free end of each lip. The outline only stays
    ''' coherent while this is at least the outer radius, and at least the inner radius plus the
    ''' thickness.
    ''' </summary>
    Protected m_lipHeight_mm As Single
    ''' <summary>
    ''' Radius of the four outer corners. Twice this must not exceed the flange width or the section
    ''' depth, or the straight runs in Path go negative.
    ''' </summary>
    Protected m_arcRadiusOuter_mm As Single
    ''' <summary>
    ''' Radius of the four inner corners. Each inner arc rectangle is placed one thickness in from
    ''' the matching outer faces.
    ''' </summary>
    Protected m_arcRadiusInner_mm As Single

    ' Properties
    Public Property SectionDepth_mm() As Single
        Get
            Return m_sectionDepth_mm
        End Get
        Set(ByVal Value As Single)
            m_sectionDepth_mm = Value
            ' Keeping m_size.Height equal to the depth gives the base class the section's outer
            ' height without it knowing the profile.
            m_size.Height = m_sectionDepth_mm
        End Set
    End Property

    Public Property FlangeWidth_mm() As Single
        Get
            Return m_flangeWidth_mm
        End Get
        Set(ByVal Value As Single)
            m_flangeWidth_mm = Value
            ' Likewise, m_size.Width follows the flange width, so m_size is always the outer
            ' extent, depth by width.
            m_size.Width = m_flangeWidth_mm
        End Set
    End Property

    Public Property Thickness_mm() As Single
        Get
            Return m_thickness_mm
        End Get
        Set(ByVal Value As Single)
            ' No m_size update is needed, because thickness does not change the outer extent.
            m_thickness_mm = Value
        End Set
    End Property

    Public Property LipHeight_mm() As Single
        Get
            Return m_lipHeight_mm
        End Get
        Set(ByVal Value As Single)
            m_lipHeight_mm = Value
        End Set
    End Property

    Public Property ArcRadiusOuter_mm() As Single
        Get
            Return m_arcRadiusOuter_mm
        End Get
        Set(ByVal Value As Single)
            m_arcRadiusOuter_mm = Value
        End Set
    End Property

    Public Property ArcRadiusInner_mm() As Single
        Get
            Return m_arcRadiusInner_mm
        End Get
        Set(ByVal Value As Single)
            m_arcRadiusInner_mm = Value
        End Set
    End Property

    ' Default Constructor.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructor.
    Public Sub New(ByVal graphicPosition As Point)
        Me.New()
        m_position = graphicPosition
    End Sub

    ' Constructor.
    Public Sub New(ByVal graphicPosition As Point, ByVal sectionDepth_mm As Single, _
                    ByVal flangeWidth_mm As Single, ByVal thickness_mm As Single, _
                    ByVal lipHeight_mm As Single, ByVal arcRadiusOuter_mm As Single, _
                    ByVal arcRadiusInner_mm As Single)
        Me.New(graphicPosition)
        ' Depth and width go through their properties so that m_size follows them. The other four
        ' values have no side effects and are written straight to the fields.
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_thickness_mm = thickness_mm
        m_lipHeight_mm = lipHeight_mm
        m_arcRadiusOuter_mm = arcRadiusOuter_mm
        m_arcRadiusInner_mm = arcRadiusInner_mm
    End Sub

    ' Constructor.
    Public Sub New(ByVal graphicPosition As Point, _
                    ByVal rotation As Single)
        ' Call the default constructor
        Me.New()
        ' Assign parameters to instance variables
        m_position = graphicPosition
        ' Rotation is a base-class property; Draw reads the stored m_rotation in degrees.
        Me.Rotation = rotation
    End Sub

    ' Constructor.
    Public Sub New(ByVal graphicPosition As Point, ByVal sectionDepth_mm As Single, _
                    ByVal flangeWidth_mm As Single, ByVal thickness_mm As Single, _
                    ByVal lipHeight_mm As Single, ByVal arcRadiusOuter_mm As Single, _
                    ByVal arcRadiusInner_mm As Single, ByVal rotation As Single)
        ' Call overloaded constructor (which calls the default constructor)
        Me.New(graphicPosition, rotation)
        ' Assign parameters to instance variables
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_thickness_mm = thickness_mm
        m_lipHeight_mm = lipHeight_mm
        m_arcRadiusOuter_mm = arcRadiusOuter_mm
        m_arcRadiusInner_mm = arcRadiusInner_mm
    End Sub

    ' Draw
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Create a new graphics container.
        Dim gContainer As GraphicsContainer = g.BeginContainer()
        ' Set the smoothing mode.
        g.SmoothingMode = SmoothingMode.HighQuality
        ' Perform rotation (if required)
        Dim saveMatrix As Matrix
        ' Graphics.Transform returns a copy of the matrix, so the rotated copy only takes effect
        ' once it is written back two lines below.
        saveMatrix = g.Transform
        If m_rotation <> 0 Then
            ' The rotation is prepended to whatever transform is already on g, so the pivot
            ' m_position is taken in the shape's own coordinates. Positive angles turn clockwise
            ' on screen because Y points down.
            saveMatrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = saveMatrix
        End If
        ' Declare the GraphicsPath object.
        Dim graphicPath As GraphicsPath
        ' Get the graphics path.
        graphicPath = Path()
        ' Get the current fill brush (if any)
        Dim fillBrush As Brush = CurrentFillBrush()
        ' Next, fill the graphic path (if required)
        If Not (fillBrush Is Nothing) Then
            ' The fill comes before the outline so that the pen stroke stays visible over it. Each
            ' step is skipped when its brush or pen is Nothing, and the highlighted state is not
            ' consulted here.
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
        graphicPath.Dispose()
        saveMatrix.Dispose()
    End Sub

    ' Path
    Public Overrides Function Path() As GraphicsPath
        ' Create figure
        Dim shapePath As New GraphicsPath
        ' Define variables
        Dim flangeOptionSpecific As Single
        Dim webForty As Single

        Dim flangeDepthSpecific As Single
        Dim webSpecific As Single

        ' Straight length of the outer flange face between the two outer arcs. For example, width
        ' 60 with outer radius 3 gives 60 − 6 = 54.
        flangeOptionSpecific = m_flangeWidth_mm - (m_arcRadiusOuter_mm * 2)
        ' Straight length of the inner flange face, which starts one thickness plus one inner
        ' radius in from each side. Width 60, inner radius 1.5 and thickness 1.5 give 60 − 3 − 3 =
        ' 54.
        flangeDepthSpecific = m_flangeWidth_mm - (m_arcRadiusInner_mm * 2) - (m_thickness_mm * 2)

        ' Straight run of the outer web face between the top and bottom outer arcs. Depth 100 with
        ' outer radius 3 gives 94.
        webForty = m_sectionDepth_mm - (m_arcRadiusOuter_mm * 2)
        ' Straight run of the inner web face. Depth 100, inner radius 1.5 and thickness 1.5 give
        ' 100 − 3 − 3 = 94.
        webSpecific = m_sectionDepth_mm - (m_arcRadiusInner_mm * 2) - (m_thickness_mm * 2)

        Dim lipthicknessouterspecific As Single
        Dim lipthicknessinnerspecific As Single
        ' The outer lip face runs from the end of the outer arc at Y + outer radius down to the
        ' lip end at Y + lip height. Lip height 15 with outer radius 3 gives 12.
        lipthicknessouterspecific = m_lipHeight_mm - m_arcRadiusOuter_mm
        ' The inner lip face runs from the lip end back up to where the inner arc begins, at Y +
        ' thickness + inner radius. Lip 15, inner radius 1.5 and thickness 1.5 give 12.
        lipthicknessinnerspecific = m_lipHeight_mm - m_arcRadiusInner_mm - m_thickness_mm

        ' Set up arc rectangles and points:

        ' Top left outer rounded corner
        Dim arcTL_outerRectangle As RectangleF = New RectangleF(X, Y, m_arcRadiusOuter_mm * 2, m_arcRadiusOuter_mm * 2)

        ' Top outer face
        Dim ARCTL_Outerpoint1 As New PointF(X + m_arcRadiusOuter_mm, Y)

        ' The outer flange line ends where the top-right outer arc begins, which is why that arc's
        ' rectangle starts one outer radius to the left of this X.
        Dim ARCTL_Outerpoint2 As New PointF(ARCTL_Outerpoint1.X + flangeOptionSpecific, ARCTL_Outerpoint1.Y)

        ' Top right outer rounded corner
        Dim arcTR_outerRectangle As RectangleF = New RectangleF(ARCTL_Outerpoint2.X - m_arcRadiusOuter_mm, Y, m_arcRadiusOuter_mm * 2, m_arcRadiusOuter_mm * 2)

        ' Point 3
        Dim Point3 As New PointF(X + m_flangeWidth_mm, Y + m_arcRadiusOuter_mm)

        ' Point 4
        ' outer face of the top lip
        Dim Point4 As New PointF(Point3.X, Point3.Y + lipthicknessouterspecific)

        ' Point 5
        Dim Point5 As New PointF(Point4.X, Point4.Y)

        ' Point 6
        ' the thickness of the lip
        Dim Point6 As New PointF(Point5.X - m_thickness_mm, Point5.Y)

        ' Point 7
        Dim Point7 As New PointF(Point6.X, Point6.Y)

        ' Point 8
        ' inner face of the top lip
        Dim Point8 As New PointF(Point7.X, Point7.Y - lipthicknessinnerspecific)

        ' Top right inner rounded corner
        Dim arctr_innerrectangle As New RectangleF(Point8.X - (m_arcRadiusInner_mm * 2), Point8.Y - m_arcRadiusInner_mm, m_arcRadiusInner_mm * 2, m_arcRadiusInner_mm * 2)

        ' Point 9
        ' Top inner face, right hand side
        Dim Point9 As New PointF(Point8.X - m_arcRadiusInner_mm, Point8.Y - m_arcRadiusInner_mm)

        ' Point 10
        Dim Point10 As New PointF(Point9.X - flangeDepthSpecific, Y + m_thickness_mm)

        ' Top left inner rounded corner
        Dim ARCRInner As New RectangleF(X + m_thickness_mm, Y + m_thickness_mm, m_arcRadiusInner_mm * 2, m_arcRadiusInner_mm * 2)

        ' Point 11
        ' Inner face of the web
        Dim Point11 As New PointF(X + m_thickness_mm, Y + m_thickness_mm + m_arcRadiusInner_mm)

        ' Point 12
        Dim Point12 As New PointF(Point11.X, Point11.Y + webSpecific)

        ' Bottom left inner rounded corner
        Dim ARCBottomLeftInner As New RectangleF(Point12.X, Point12.Y - m_arcRadiusInner_mm, m_arcRadiusInner_mm * 2, m_arcRadiusInner_mm * 2)

        ' Point 13
        Dim Point13 As New PointF(X + m_thickness_mm + m_arcRadiusInner_mm, Y + m_sectionDepth_mm - m_thickness_mm)

        ' Point 14
        Dim Point14 As New PointF(Point13.X + flangeDepthSpecific, Point13.Y)

        ' Bottom right inner rounded corner
        Dim ARCBottomRightInner As New RectangleF(X + m_flangeWidth_mm - m_thickness_mm - (m_arcRadiusInner_mm * 2), Y + m_sectionDepth_mm - m_thickness_mm - (m_arcRadiusInner_mm * 2), m_arcRadiusInner_mm * 2, m_arcRadiusInner_mm * 2)

        ' Point 15
        ' Inner face of the bottom lip
        Dim Point15 As New PointF(X + m_flangeWidth_mm - m_thickness_mm, Y + m_sectionDepth_mm - m_arcRadiusInner_mm - m_thickness_mm)

        ' Point 16
        Dim Point16 As New PointF(Point15.X, Point15.Y - lipthicknessinnerspecific)

        ' Point 17
        Dim Point17 As New PointF(Point16.X, Point16.Y)

        ' Point 18
        Dim Point18 As New PointF(Point17.X + m_thickness_mm, Point16.Y)

        ' Point 19
        Dim Point19 As New PointF(Point18.X, Point18.Y)

        ' Point 20
        Dim Point20 As New PointF(Point19.X, Point19.Y + lipthicknessouterspecific)

        ' Bottom right outer rounded corner
        Dim ARCBottomRightOuter As New RectangleF(X + m_flangeWidth_mm - (m_arcRadiusOuter_mm * 2), Y + m_sectionDepth_mm - (m_arcRadiusOuter_mm * 2), m_arcRadiusOuter_mm * 2, m_arcRadiusOuter_mm * 2)

        ' Point 21 bottom outer face, right side
        Dim Point21 As New PointF(X + m_flangeWidth_mm - m_arcRadiusOuter_mm, Y + m_sectionDepth_mm)

        ' Point 22
        Dim Point22 As New PointF(Point21.X - flangeOptionSpecific, Point21.Y)

        ' Bottom left outer rounded corner
        Dim ARCBottomLeftOuter As New RectangleF(X, Y + m_sectionDepth_mm - (m_arcRadiusOuter_mm * 2), m_arcRadiusOuter_mm * 2, m_arcRadiusOuter_mm * 2)

        ' Point 23 outer face of the web
        Dim Point23 As New PointF(X, Y + m_sectionDepth_mm - m_arcRadiusOuter_mm)

        ' Point 24
        Dim Point24 As New PointF(Point23.X, Point23.Y - webForty)

        ' GraphicsPath joins each added arc or line to the end of the previous one with a straight
        ' segment, so any start point that misses the previous end point leaves a stray edge. The
        ' repeated points, such as Point5 equal to Point4, exist so the lip ends join cleanly.
        With shapePath

            ' The single loop runs along the outer top face and the top lip, then back along every
            ' inner face, across the bottom lip, and home along the outer bottom face and the web.
            ' Angles are measured clockwise from the +X axis, so the inner arcs, traversed the
            ' other way, use negative sweeps.
            .StartFigure()

            ' Top left outer corner
            .AddArc(arcTL_outerRectangle, -180, 90)
            ' Top outer face
            .AddLine(ARCTL_Outerpoint1, ARCTL_Outerpoint2)
            ' Top right outer corner
            .AddArc(arcTR_outerRectangle, -90, 90)
            ' Outer face of the top lip
            .AddLine(Point3, Point4)
            ' End of the top lip
            .AddLine(Point5, Point6)
            ' Inner face of the top lip
            .AddLine(Point7, Point8)
            ' Top right inner corner
            .AddArc(arctr_innerrectangle, 0, -90)
            ' Top inner face
            .AddLine(Point9, Point10)
            ' Top left inner corner
            .AddArc(ARCRInner, -90, -90)
            ' Inner face of the web
            .AddLine(Point11, Point12)
            ' Bottom left inner corner
            .AddArc(ARCBottomLeftInner, -180, -90)
            ' Bottom inner face
            .AddLine(Point13, Point14)
            ' Bottom right inner corner
            .AddArc(ARCBottomRightInner, 90, -90)
            ' Inner face of the bottom lip
            .AddLine(Point15, Point16)
            ' End of the bottom lip
            .AddLine(Point17, Point18)
            ' Outer face of the bottom lip
            .AddLine(Point19, Point20)
            ' Bottom right outer corner
            .AddArc(ARCBottomRightOuter, 0, 90)
            ' Bottom outer face
            .AddLine(Point21, Point22)
            ' Bottom left outer corner
            .AddArc(ARCBottomLeftOuter, 90, 90)
            ' Outer face of the web
            .AddLine(Point23, Point24)

            ' Point24 lands at Y + outer radius, exactly where the first arc starts, so the
            ' closing segment has zero length.
            .CloseFigure()

        End With

        ' Nothing is cached, so any dimension change takes effect the next time Path is called.
        Return shapePath

    End Function

    ' ToDXF
    Public Overrides Function ToDXF() As String

    End Function

End Class

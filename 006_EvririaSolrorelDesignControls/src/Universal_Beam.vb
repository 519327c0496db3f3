Imports Evriria.Drawing

Public MustInherit Class UniversalBeamGraphic
	Inherits ShapeGraphic

       ''' <summary>
       ''' Section dimensions in millimetres. Depth and flange width also set the inherited size,
       ''' while the thicknesses and root radius are read only by the elevation outline.
       ''' </summary>
       Protected m_sectionDepth_mm As Single
       Protected m_flangeWidth_mm As Single
       Protected m_flangeThickness_mm As Single
       Protected m_webThickness_mm As Single
       Protected m_rootRadius_mm As Single
       ''' <summary>
       ''' Member axis end points. Only constructors write the start field, and they write it
       ''' before EndCoordinates_mm so Rotation is computed from the right start.
       ''' </summary>
       Protected m_startCoordinates_mm As Point3DR
       Protected m_endCoordinates_mm As Point3DR
       Protected _startConnectionCutback_mm As Double
       Protected _endConnectionCutback_mm As Double
       Protected _startConnectionAngle_degrees As Double
       Protected _endConnectionAngle_degrees As Double
       ''' <summary>
       ''' Export end points, held apart from the drawing end points. ToDXF reads only these, so
       ''' callers must set both before exporting.
       ''' </summary>
       Protected _startCoordinatesForDXF_mm As Point3DR
       Protected _endCoordinatesForDXF_mm As Point3DR

#Region "Properties"
       Public Property StartCoordinatesForDXF_mm() As Point3DR
           Get
               Return _startCoordinatesForDXF_mm
           End Get
           Set(ByVal Value As Point3DR)
               _startCoordinatesForDXF_mm = Value
           End Set
       End Property

       Public Property EndCoordinatesForDXF_mm() As Point3DR
           Get
               Return _endCoordinatesForDXF_mm
           End Get
           Set(ByVal Value As Point3DR)
               _endCoordinatesForDXF_mm = Value
           End Set
       End Property

	Public Property SectionDepth_mm As Single
		Get
			Return m_sectionDepth_mm
		End Get
		Set(value As Single)
			m_sectionDepth_mm = value
			' CInt rounds to the nearest integer with ties to even, so a depth of 203.2 gives
			' a height of 203 and 254.5 gives 254.
			m_size.Height = CInt(m_sectionDepth_mm)
		End Set
	End Property

	Public Property FlangeWidth_mm As Single
		Get
			Return m_flangeWidth_mm
		End Get
		Set(value As Single)
			m_flangeWidth_mm = value
			' Same rounding as depth: a flange width of 133.9 gives a width of 134.
			m_size.Width = CInt(m_flangeWidth_mm)
		End Set
	End Property

	Public Property FlangeThickness_mm As Single
		Get
			Return m_flangeThickness_mm
		End Get
		Set(value As Single)
			m_flangeThickness_mm = value
		End Set
	End Property

	Public Property WebThickness_mm As Single
		Get
			Return m_webThickness_mm
		End Get
		Set(value As Single)
			m_webThickness_mm = value
		End Set
	End Property

	Public Property RootRadius_mm As Single
		Get
			Return m_rootRadius_mm
		End Get
		Set(value As Single)
			m_rootRadius_mm = value
		End Set
	End Property

	''' <summary>
	''' Read-only, because a new start alone would leave Rotation out of step with the points.
	''' </summary>
	Public ReadOnly Property StartCoordinates_mm As Point3DR
		Get
			Return m_startCoordinates_mm
		End Get
	End Property

	Public Property EndCoordinates_mm As Point3DR
		Get
			Return m_endCoordinates_mm
		End Get
		Set(value As Point3DR)
			m_endCoordinates_mm = value

			' Rotation is recomputed from the 2D projection of start and end every time the
			' end changes, replacing any rotation set before.
			Rotation = Line2DF.AngleF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF())
			' The position, which Path builds from and Draw rotates about, is the start point.
			m_position = Point.Round(m_startCoordinates_mm.ToPointF())
		End Set
	End Property

       Public Property startConnectionCutback_mm() As Double
           Get
               Return _startConnectionCutback_mm
           End Get
           Set(ByVal Value As Double)
               _startConnectionCutback_mm = Value
           End Set
       End Property

       Public Property endConnectionCutback_mm() As Double
           Get
               Return _endConnectionCutback_mm
           End Get
           Set(ByVal Value As Double)
               _endConnectionCutback_mm = Value
           End Set
       End Property

       Public Property startConnectionAngle_degrees() As Double
           Get
               Return _startConnectionAngle_degrees
           End Get
           Set(ByVal Value As Double)
               _startConnectionAngle_degrees = Value
           End Set
       End Property

       Public Property endConnectionAngle_degrees() As Double
           Get
               Return _endConnectionAngle_degrees
           End Get
           Set(ByVal Value As Double)
               _endConnectionAngle_degrees = Value
           End Set
       End Property

#End Region
   End Class

Public Class UniversalBeamPlanGraphic
	Inherits UniversalBeamGraphic

	Public Sub New()
	End Sub

	''' <summary>
	''' The start is stored before the end property is set, because the end setter derives
	''' Rotation from both points.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR)
		Me.New()

		m_startCoordinates_mm = startCoordinates_mm
		Me.EndCoordinates_mm = endCoordinates_mm
	End Sub

	''' <summary>
	''' Depth and width go through their properties so the inherited size follows. The other
	''' dimensions are written straight to fields.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
	End Sub

	''' <summary>
	''' The chained constructor first derives Rotation from the points, and the explicit value
	''' then replaces it.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.Rotation = rotation
	End Sub

	''' <summary>
	''' The explicit rotation wins over the angle from the points. The section sizes are applied
	''' afterwards.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm, rotation)

           Me.SectionDepth_mm = sectionDepth_mm
           Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
	End Sub

	''' <summary>
	''' Fills and outlines Path, rotated about the current position. The container restores g's
	''' transform and smoothing afterwards, so later drawing is unaffected.
	''' </summary>
	Public Overrides Sub Draw(g As System.Drawing.Graphics)
		'Store the current state
           Dim container As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer()

           'Set Properties
           If (m_rotation Mod 90.0F) = 0.0F Then
               ' Multiples of 90 (0, 180, -90) keep the rectangle edges axis-aligned, so they are
               ' drawn without anti-aliasing. Other angles, such as 45, get high-quality
               ' smoothing.
               g.SmoothingMode = Drawing2D.SmoothingMode.None
           Else
               g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
           End If

           'Set Transformation Matrix
           Dim matrix As Drawing2D.Matrix = g.Transform
           If m_rotation <> 0.0F Then
               ' g.Transform returns a copy, so the rotation takes effect only once the copy is
               ' assigned back. Prepend applies it before any transform already on g.
               matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Prepend)
               g.Transform = matrix
           End If

           'Get the Path to draw
           Dim shapePath As Drawing2D.GraphicsPath = Nothing
           shapePath = Me.Path

           'Fill Shape
           Dim brush As Brush = Me.CurrentFillBrush
           ' A null brush or a null pen just skips that stage, so a shape can be outline-only or
           ' fill-only.
           If (brush IsNot Nothing) Then g.FillPath(brush, shapePath)
           'Draw Shape
           Dim pen As Pen = Me.CurrentDrawPen
           If (pen IsNot Nothing) Then g.DrawPath(pen, shapePath)

           'Restore the previous state
           g.EndContainer(container)
           shapePath.Dispose()
	End Sub

	''' <summary>
	''' The rectangle is as long as the start-to-end distance and as tall as the flange width,
	''' with its left edge at the current position.
	''' </summary>
	Public Overrides Function Path() As Drawing2D.GraphicsPath
		Dim shapePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

		Dim rect As RectangleF = New RectangleF(CSng(m_position.X), CSng(m_position.Y), Line2DF.LengthF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF()), m_flangeWidth_mm)

		With shapePath
			.StartFigure()
			.AddRectangle(rect)
			.CloseFigure()
		End With

		Dim translate As Drawing2D.Matrix = New Drawing2D.Matrix()
		' Shifts the rectangle up by half the flange width so the beam axis runs through the
		' position, which Draw also uses as the rotation centre. Example: start (0,0), end
		' (3000,0) and flange 150 give a rectangle 3000 long from y-75 to y+75.
		translate.Translate(0, -(rect.Height / 2))
           shapePath.Transform(translate)
           translate.Dispose()

		Return shapePath
	End Function

       ''' <summary>
       ''' Writes one black rectangle between the two DXF points, as wide as the flange. The
       ''' drawing end points take no part.
       ''' </summary>
       Public Overrides Function ToDXF() As String
           Dim dxf As String
           Dim length As Single = Line2DF.LengthF(Me._startCoordinatesForDXF_mm.ToPointF, Me._endCoordinatesForDXF_mm.ToPointF)

           ' Only a rotation of exactly 90 swaps the points before export. Values such as 270 or
           ' 89.9 keep start first.
           If m_rotation = 90.0F Then
               dxf = DXFExport.CreateRectangle(Color.Black, Me._endCoordinatesForDXF_mm.ToPointF, Me._startCoordinatesForDXF_mm.ToPointF, Me.m_flangeWidth_mm)
           Else
               dxf = DXFExport.CreateRectangle(Color.Black, Me._startCoordinatesForDXF_mm.ToPointF, Me._endCoordinatesForDXF_mm.ToPointF, Me.m_flangeWidth_mm)
           End If

           Return dxf
       End Function

End Class

''' <summary>
''' Draws the cross-section outline built by Path, with its top-left at X, Y. The end points do
''' not change its shape.
''' </summary>
Public Class UniversalBeamElevationGraphic
	Inherits UniversalBeamGraphic

	Public Sub New()
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR)
		Me.New()

		m_startCoordinates_mm = startCoordinates_mm
		Me.EndCoordinates_mm = endCoordinates_mm
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.Rotation = rotation
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm, rotation)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
	End Sub

	Public Overrides Sub Draw(g As System.Drawing.Graphics)
		'Store the current state
		Dim container As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer()

		'Set Properties
		g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

		'Set Transformation Matrix
		Dim matrix As Drawing2D.Matrix = g.Transform
		If m_rotation <> 0.0F Then
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Prepend)
			g.Transform = matrix
		End If

		'Get the Path to draw
		Dim shapePath As Drawing2D.GraphicsPath = Nothing
		shapePath = Me.Path

		'Fill Shape
		Dim brush As Brush = Me.CurrentFillBrush
		If (brush IsNot Nothing) Then g.FillPath(brush, shapePath)
		'Draw Shape
		Dim pen As Pen = Me.CurrentDrawPen
		If (pen IsNot Nothing) Then g.DrawPath(pen, shapePath)

		'Restore the previous state
		g.EndContainer(container)
		shapePath.Dispose()
	End Sub

	''' <summary>
	''' Traces the I-section as one closed figure: top flange, right fillets and web face,
	''' bottom flange, then back up the left web face and fillets.
	''' </summary>
	Public Overrides Function Path() As Drawing2D.GraphicsPath
		Dim shapePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

		' Despite its name this is a length, not a radius: the flange outstand from the tip to
		' where the root fillet starts. Example: flange 100, web 6, root 8 gives 50 - 3 - 8 =
		' 39.
		Dim flangeCornersRadius_mm As Single = (m_flangeWidth_mm / 2.0F) - (m_webThickness_mm / 2.0F) - m_rootRadius_mm
		' Straight web between the fillets. Example: depth 200, flange thickness 10, root 8
		' gives 200 - 20 - 16 = 164. Both derived values must be non-negative or the outline
		' folds over itself.
		Dim webHeight_mm As Single = m_sectionDepth_mm - (m_flangeThickness_mm * 2.0F) - (m_rootRadius_mm * 2.0F)

		Dim c1 As PointF = New PointF(CSng(X), CSng(Y))
		Dim c2 As PointF = New PointF(X + m_flangeWidth_mm, CSng(Y))
		' Points c3, c5, c11, c13, c15, c17 and c23 repeat the previous end, so each AddLine
		' begins exactly where the last one stopped.
		Dim c3 As PointF = New PointF(c2.X, c2.Y)
		Dim c4 As PointF = New PointF(c3.X, c3.Y + m_flangeThickness_mm)
		Dim c5 As PointF = New PointF(c4.X, c4.Y)
		Dim c6 As PointF = New PointF(c5.X - flangeCornersRadius_mm, c5.Y)
		' Bounding square of the upper-right fillet, centred on (c6.X, c6.Y + root). With the
		' example numbers it spans X+53..X+69 and Y+10..Y+26, and its arc runs from (X+61,
		' Y+10) to c7 at (X+53, Y+18).
		Dim a1 As RectangleF = New RectangleF(c6.X - m_rootRadius_mm, c6.Y, m_rootRadius_mm * 2, m_rootRadius_mm * 2)
		Dim c7 As PointF = New PointF(c6.X - m_rootRadius_mm, Y + m_flangeThickness_mm + m_rootRadius_mm)
		Dim c8 As PointF = New PointF(c7.X, c7.Y + webHeight_mm)
		Dim a2 As RectangleF = New RectangleF(c8.X, (c8.Y - m_rootRadius_mm), m_rootRadius_mm * 2, m_rootRadius_mm * 2)
		' With the example numbers c9 is (X+61, Y+190), exactly where arc a2 ends, so the
		' lower-right join closes.
		Dim c9 As PointF = New PointF(X + m_flangeWidth_mm - flangeCornersRadius_mm, Y + m_sectionDepth_mm - m_flangeThickness_mm)
		Dim c10 As PointF = New PointF(X + m_flangeWidth_mm, Y + m_sectionDepth_mm - m_flangeThickness_mm)
		Dim c11 As PointF = New PointF(c10.X, c10.Y)
		Dim c12 As PointF = New PointF(c11.X, c11.Y + m_flangeThickness_mm)
		Dim c13 As PointF = New PointF(c12.X, c12.Y)
		Dim c14 As PointF = New PointF(c13.X - m_flangeWidth_mm, c13.Y)
		Dim c15 As PointF = New PointF(c14.X, c14.Y)
		Dim c16 As PointF = New PointF(c14.X, c14.Y - m_flangeThickness_mm)
		Dim c17 As PointF = New PointF(c16.X, c16.Y)
		Dim c18 As PointF = New PointF(c17.X + flangeCornersRadius_mm, c17.Y)
		' Lower-left fillet, centred on (X+39, Y+182) in the example. Its arc ends at c19
		' (X+47, Y+182), giving a web from X+47 to X+53: 6 wide and centred on the 100 flange.
		Dim a3 As RectangleF = New RectangleF(c18.X - m_rootRadius_mm, c18.Y - (m_rootRadius_mm * 2), m_rootRadius_mm * 2, m_rootRadius_mm * 2)
		Dim c19 As PointF = New PointF(X + flangeCornersRadius_mm + m_rootRadius_mm, Y + m_sectionDepth_mm - m_flangeThickness_mm - m_rootRadius_mm)
		Dim c20 As PointF = New PointF(c19.X, c19.Y - webHeight_mm)
		Dim a4 As RectangleF = New RectangleF((c20.X - (m_rootRadius_mm * 2)), Y + m_flangeThickness_mm, m_rootRadius_mm * 2, m_rootRadius_mm * 2)
		Dim c21 As PointF = New PointF(X + flangeCornersRadius_mm, Y + m_flangeThickness_mm)
		Dim c22 As PointF = New PointF(CSng(X), c21.Y)
		Dim c23 As PointF = New PointF(c22.X, c22.Y)
		Dim c24 As PointF = New PointF(c23.X, c23.Y - m_flangeThickness_mm)
		With shapePath
			.StartFigure()
			.AddLine(c1, c2)
			.AddLine(c3, c4)
			.AddLine(c5, c6)
			' GDI+ arc angles are in degrees, clockwise from the positive x axis, so these
			' negative sweeps turn counterclockwise on screen. Each start angle puts the arc's
			' first point on the previous line's end.
			.AddArc(a1, -90.0F, -90.0F)
			.AddLine(c7, c8)
			.AddArc(a2, -180.0F, -90.0F)
			.AddLine(c9, c10)
			.AddLine(c11, c12)
			.AddLine(c13, c14)
			.AddLine(c15, c16)
			.AddLine(c17, c18)
			.AddArc(a3, 90.0F, -90.0F)
			.AddLine(c19, c20)
			.AddArc(a4, 0.0F, -90.0F)
			.AddLine(c21, c22)
			.AddLine(c23, c24)
			.CloseFigure()
		End With

		Return shapePath
	End Function

       Public Overrides Function ToDXF() As String
           Dim dxf As String
           Return dxf
       End Function

End Class

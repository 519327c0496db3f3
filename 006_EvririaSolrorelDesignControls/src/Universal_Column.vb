Imports Evriria.Drawing

''' <summary>
''' Holds the dimensions, orientation and end points shared by the column symbols.
''' Orientation_degrees decides which face Path shows.
''' </summary>
Public MustInherit Class UniversalColumnGraphic
	Inherits ShapeGraphic

	''' <summary>
	''' Section dimensions in millimetres. Depth and flange width also set the inherited size
	''' through CInt rounding, so 203.2 becomes 203.
	''' </summary>
	Protected m_sectionDepth_mm As Single
	Protected m_flangeWidth_mm As Single
	Protected m_flangeThickness_mm As Single
	Protected m_webThickness_mm As Single
	Protected m_rootRadius_mm As Single
	''' <summary>
	''' Read only by Path. Multiples of 180 (0, 180, 360, -180) take one branch, and any other
	''' value, such as 90 or 45, takes the other.
	''' </summary>
	Protected m_orientation_degrees As Single
	Protected m_startCoordinates_mm As Point3DR
	Protected m_endCoordinates_mm As Point3DR

#Region "Properties"
	Public Property SectionDepth_mm As Single
		Get
			Return m_sectionDepth_mm
		End Get
		Set(value As Single)
			m_sectionDepth_mm = value
			m_size.Height = CInt(m_sectionDepth_mm)
		End Set
	End Property

	Public Property FlangeWidth_mm As Single
		Get
			Return m_flangeWidth_mm
		End Get
		Set(value As Single)
			m_flangeWidth_mm = value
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

	Public Property Orientation_degrees As Single
		Get
			Return m_orientation_degrees
		End Get
		Set(value As Single)
			m_orientation_degrees = value
		End Set
	End Property

	''' <summary>
	''' Only constructors write the start field, before EndCoordinates_mm, because the end
	''' setter derives Rotation from both points.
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

			' Recomputed on every end assignment, replacing any rotation set earlier.
			Rotation = Line2DF.AngleF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF())
			' The position, which Path builds from and Draw rotates about, is the start point.
			m_position = Point.Round(m_startCoordinates_mm.ToPointF())
		End Set
	End Property
#End Region

End Class

''' <summary>
''' Shares everything with UniversalColumnAlongGraphic except Path, whose two orientation
''' branches are swapped between the classes.
''' </summary>
Public Class UniversalColumnAcrossGraphic
	Inherits UniversalColumnGraphic

	Public Sub New()
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR)
		Me.New()

		m_startCoordinates_mm = startCoordinates_mm
		Me.EndCoordinates_mm = endCoordinates_mm
	End Sub

	''' <summary>
	''' Depth and width go through their properties so the inherited size follows. The rest are
	''' written straight to fields.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
		m_orientation_degrees = orientation_degrees
	End Sub

	''' <summary>
	''' The chained constructor sets Rotation from the points, and the explicit rotation then
	''' replaces it.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.Rotation = rotation
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm, rotation)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
		m_orientation_degrees = orientation_degrees
	End Sub

	''' <summary>
	''' Shadows hides the base method rather than overriding it, so only calls through a
	''' reference typed as this class reach it. It rotates a new Path about the position,
	''' ignoring any Graphics transform, and returns the rotated path's axis-aligned bounds.
	''' </summary>
	Public Shadows Function ObjectBounds() As RectangleF
		Dim shapePath As System.Drawing.Drawing2D.GraphicsPath = Me.Path()

		Dim matrix As Drawing2D.Matrix = New Drawing2D.Matrix()
		If m_rotation <> 0.0F Then
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Append)
			shapePath.Transform(matrix)
		End If

		Return shapePath.GetBounds()
	End Function

	Public Overrides Sub Draw(g As System.Drawing.Graphics)
		'Store the current state
		Dim container As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer()

		'Set Properties
		If (m_rotation Mod 90.0F) = 0.0F Then
			' Multiples of 90 keep the rectangles axis-aligned, so anti-aliasing is off. Other
			' angles use high-quality smoothing.
			g.SmoothingMode = Drawing2D.SmoothingMode.None
		Else
			g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
		End If

		'Set Transformation Matrix
		Dim matrix As Drawing2D.Matrix = g.Transform
		If m_rotation <> 0.0F Then
			' g.Transform is a copy, so the rotation applies only once it is assigned back.
			' Prepend puts it before g's existing transform, about the current position.
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Prepend)
			g.Transform = matrix
		End If

		'Get the Path to draw
		Dim shapePath As Drawing2D.GraphicsPath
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
	''' The band length is the start-to-end distance. The orientation chooses between one
	''' flange-width rectangle and three depth bands.
	''' </summary>
	Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
		Dim shapePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

		Dim length As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF())
		Dim rect As RectangleF

		With shapePath
			.StartFigure()

			' Multiples of 180 give one plain rectangle as tall as the flange width. Every
			' other orientation gives the three bands below.
			If (m_orientation_degrees Mod 180.0F) = 0.0F Then
				rect = New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_flangeWidth_mm)
				.AddRectangle(rect)
			Else
				rect = New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_sectionDepth_mm)
				' The bands are top flange plus root radius, then web, then bottom flange plus
				' root radius. Example: depth 200, flange 10, root 8 gives bands 18, 164 and
				' 18 tall at offsets 0, 18 and 182.
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_flangeThickness_mm + m_rootRadius_mm))
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y + (m_flangeThickness_mm + m_rootRadius_mm)), length, m_sectionDepth_mm - ((m_flangeThickness_mm + m_rootRadius_mm) * 2.0F)))
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y + m_sectionDepth_mm - (m_flangeThickness_mm + m_rootRadius_mm)), length, m_flangeThickness_mm + m_rootRadius_mm))
			End If

			.CloseFigure()
		End With

		Dim translate As Drawing2D.Matrix = New Drawing2D.Matrix()
		' rect is assigned in both branches to the full symbol height, so this shift centres
		' the symbol on the position. Example: a 200 deep column moves up 100.
		translate.Translate(0, -(rect.Height / 2))
		shapePath.Transform(translate)

		Return shapePath
	End Function

       Public Overrides Function ToDXF() As String
           Dim dxf As String
           Return dxf
       End Function

End Class

''' <summary>
''' Same as UniversalColumnAcrossGraphic, except that Path swaps the orientation branches.
''' </summary>
Public Class UniversalColumnAlongGraphic
	Inherits UniversalColumnGraphic

	Public Sub New()
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR)
		Me.New()

		m_startCoordinates_mm = startCoordinates_mm
		Me.EndCoordinates_mm = endCoordinates_mm
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
		m_orientation_degrees = orientation_degrees
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm)

		Me.Rotation = rotation
	End Sub

	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single, rotation As Single)
		Me.New(startCoordinates_mm, endCoordinates_mm, rotation)

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
		m_orientation_degrees = orientation_degrees
	End Sub

	''' <summary>
	''' Rotates a new Path about the position with a fresh matrix and returns its bounds. As a
	''' Shadows method, it is reached only through references typed as this class.
	''' </summary>
	Public Shadows Function ObjectBounds() As RectangleF
		Dim shapePath As System.Drawing.Drawing2D.GraphicsPath = Me.Path()

		Dim matrix As Drawing2D.Matrix = New Drawing2D.Matrix()
		If m_rotation <> 0.0F Then
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Append)
			shapePath.Transform(matrix)
		End If

		Return shapePath.GetBounds()
	End Function

	Public Overrides Sub Draw(g As System.Drawing.Graphics)
		'Store the current state
		Dim container As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer()

		'Set Properties
		If (m_rotation Mod 90.0F) = 0.0F Then
			g.SmoothingMode = Drawing2D.SmoothingMode.None
		Else
			g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
		End If

		'Set Transformation Matrix
		Dim matrix As Drawing2D.Matrix = g.Transform
		If m_rotation <> 0.0F Then
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Prepend)
			g.Transform = matrix
		End If

		'Get the Path to draw
		Dim shapePath As Drawing2D.GraphicsPath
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

	Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
		Dim shapePath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

		Dim length As Single = Line2DF.LengthF(m_startCoordinates_mm.ToPointF(), m_endCoordinates_mm.ToPointF())
		Dim rect As RectangleF

		With shapePath
			.StartFigure()

			' Here multiples of 180 get the three depth bands and other orientations a single
			' flange-width rectangle, the reverse of the across symbol. Example: orientation
			' 0, depth 200, flange 10, root 8 gives bands 18, 164 and 18.
			If (m_orientation_degrees Mod 180.0F) = 0.0F Then
				rect = New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_sectionDepth_mm)
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_flangeThickness_mm + m_rootRadius_mm))
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y + (m_flangeThickness_mm + m_rootRadius_mm)), length, m_sectionDepth_mm - ((m_flangeThickness_mm + m_rootRadius_mm) * 2.0F)))
				.AddRectangle(New RectangleF(CSng(m_position.X), CSng(m_position.Y + m_sectionDepth_mm - (m_flangeThickness_mm + m_rootRadius_mm)), length, m_flangeThickness_mm + m_rootRadius_mm))
			Else
				rect = New RectangleF(CSng(m_position.X), CSng(m_position.Y), length, m_flangeWidth_mm)
				.AddRectangle(rect)
			End If

			.CloseFigure()
		End With

		Dim translate As Drawing2D.Matrix = New Drawing2D.Matrix()
		' Centres the symbol vertically on the position. Example: flange width 150 at
		' orientation 90 moves the rectangle up 75.
		translate.Translate(0, -(rect.Height / 2))
		shapePath.Transform(translate)

		Return shapePath
	End Function

       Public Overrides Function ToDXF() As String
           Dim dxf As String
           Return dxf
       End Function

End Class

Public Class UniversalColumnElevationGraphic
	Inherits UniversalColumnGraphic

       Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

       End Sub

       Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath

       End Function

       Public Overrides Function ToDXF() As String

       End Function
   End Class

''' <summary>
''' A column seen from above: its I-shaped cross-section centred on the start point, flanges
''' along X and web along Y at orientation 0, turned by the orientation. The root radius is not
''' drawn.
''' </summary>
Public Class UniversalColumnPlanGraphic
	Inherits UniversalColumnGraphic

	''' <summary>
	''' The orientation becomes the rotation, since a column's ends meet in plan and give no
	''' direction of their own.
	''' </summary>
	Public Sub New(startCoordinates_mm As Point3DR, endCoordinates_mm As Point3DR, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single)
		m_startCoordinates_mm = startCoordinates_mm
		Me.EndCoordinates_mm = endCoordinates_mm

		Me.SectionDepth_mm = sectionDepth_mm
		Me.FlangeWidth_mm = flangeWidth_mm
		m_flangeThickness_mm = flangeThickness_mm
		m_webThickness_mm = webThickness_mm
		m_rootRadius_mm = rootRadius_mm
		m_orientation_degrees = orientation_degrees
		Me.Rotation = orientation_degrees
	End Sub

	''' <summary>
	''' The same with the end points given coordinate by coordinate.
	''' </summary>
	Public Sub New(startX_mm As Single, startY_mm As Single, startZ_mm As Single, endX_mm As Single, endY_mm As Single, endZ_mm As Single, sectionDepth_mm As Single, flangeWidth_mm As Single, flangeThickness_mm As Single, webThickness_mm As Single, rootRadius_mm As Single, orientation_degrees As Single)
		Me.New(New Point3DR(startX_mm, startY_mm, startZ_mm), New Point3DR(endX_mm, endY_mm, endZ_mm), sectionDepth_mm, flangeWidth_mm, flangeThickness_mm, webThickness_mm, rootRadius_mm, orientation_degrees)
	End Sub

	Public Overrides Sub Draw(g As System.Drawing.Graphics)
		Dim container As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer()
		g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
		Dim matrix As Drawing2D.Matrix = g.Transform
		If m_rotation <> 0.0F Then
			matrix.RotateAt(m_rotation, New PointF(CSng(m_position.X), CSng(m_position.Y)), Drawing2D.MatrixOrder.Prepend)
			g.Transform = matrix
		End If
		Me.FillAndDrawPath(g, Me.Path)
		g.EndContainer(container)
	End Sub

	''' <summary>
	''' Twelve corners clockwise from the top left of the top flange. Example: depth 200, flange
	''' 100, flange thickness 10, web 6 at (0,0) give flanges from -50 to 50 and a web from -3 to
	''' 3 between y -90 and 90.
	''' </summary>
	Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
		Dim x As Single = m_position.X, y As Single = m_position.Y
		Dim w As Single = m_flangeWidth_mm / 2.0F, d As Single = m_sectionDepth_mm / 2.0F
		Dim t As Single = m_webThickness_mm / 2.0F, f As Single = m_flangeThickness_mm
		Dim shapePath As New Drawing2D.GraphicsPath()
		shapePath.AddPolygon(New PointF() {New PointF(x - w, y - d), New PointF(x + w, y - d), New PointF(x + w, y - d + f), New PointF(x + t, y - d + f), _
		 New PointF(x + t, y + d - f), New PointF(x + w, y + d - f), New PointF(x + w, y + d), New PointF(x - w, y + d), _
		 New PointF(x - w, y + d - f), New PointF(x - t, y + d - f), New PointF(x - t, y - d + f), New PointF(x - w, y - d + f)})
		Return shapePath
	End Function

End Class

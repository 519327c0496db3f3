Imports Evriria.Drawing
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a closed polygon taken from GraphicPolygon, filled first and then outlined, optionally
''' rotated about the graphic's position; its selection outline is the same polygon path.
''' </summary>
Public Class PolygonGraphic
    Inherits ShapeGraphic

#Region " Member Variables "

    ''' <summary>
    ''' Its points go straight into the path with no offset or scaling, so it must be set before
    ''' Path or Draw is called.
    ''' </summary>
    Protected _graphicPolygon As Polygon2DF
    ''' <summary>
    ''' Set only through the constructors; the property exposes it read-only.
    ''' </summary>
    Protected _graphicCoordinates_mm As Point3DR

#End Region

#Region " Public Interface "

    Public ReadOnly Property GraphicCoordinates_mm() As Point3DR
        Get
            Return _graphicCoordinates_mm
        End Get
    End Property

    Public Property GraphicPolygon() As Polygon2DF
        Get
            Return _graphicPolygon
        End Get
        Set(ByVal value As Polygon2DF)
            _graphicPolygon = value
        End Set
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal graphicCoordinates_mm As Point3DR)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
    End Sub

    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF)
        Me.New(graphicCoordinates_mm)
        Me._graphicPolygon = graphicPolygon
    End Sub

    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal rotation As Single)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
        Me.Rotation = rotation
    End Sub

    ''' <summary>
    ''' Chains through the rotation constructor, which sets Rotation through the property rather
    ''' than the field, and then stores the polygon.
    ''' </summary>
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF, ByVal Rotation As Single)
        Me.New(graphicCoordinates_mm, Rotation)
        Me._graphicPolygon = graphicPolygon
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Saves the graphics state, adds the rotation, fills and outlines the path from Path, then
    ''' restores the state so the rotation and smoothing do not carry over to the next graphic
    ''' drawn on g.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        Dim oContainer As GraphicsContainer
        Dim matrix As Drawing2D.Matrix

        Dim p As Pen
        Dim b As Brush

        ' Begin a new graphics state
        oContainer = g.BeginContainer

        ' Smoothing means antialiased for lines. Text smoothing uses the current ClearTypeGridFit setting.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' Works on a copy of the caller's current transform, so any zoom or scroll the caller
        ' set is kept and the rotation is added to it.
        matrix = g.Transform()

        ' Rotate about shape center and add to the Graphics object's transform.
        If (m_rotation <> 0) Then
            ' The pivot is m_position, and Prepend places the rotation before the caller's
            ' transform; a rotation of 0 skips this step.
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
            matrix.Dispose()
        End If


        Dim shape As GraphicsPath
        ' Path builds a new GraphicsPath on every call, so this method owns the result and
        ' must dispose it.
        shape = Path()

        ' The fill is drawn before the outline so the outline stays on top; when no fill brush
        ' is set, only the outline is drawn.
        b = CurrentFillBrush()
        If (b IsNot Nothing) Then
            ' Draw the shape. Drawing2D.GraphicsPath determines the path's start and end points before stroking it with the current Pen.
            ' And then fill the object's area using the current Brush.
            g.FillPath(b, shape)
        End If

        p = CurrentDrawPen()
        If (p IsNot Nothing) Then
            g.DrawPath(p, shape)
        End If

        ' End the new graphics state
        g.EndContainer(oContainer)

        ' The path is disposed only after both FillPath and DrawPath have used it.
        shape.Dispose()

    End Sub

    ''' <summary>
    ''' Builds one closed figure from the polygon's points; CloseFigure joins the last point
    ''' back to the first.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim oPath As New Drawing2D.GraphicsPath()
        With oPath
            .StartFigure()
            .AddPolygon(Me._graphicPolygon.ToPointsF)
            .CloseFigure()
        End With
        Return oPath
    End Function

    Public Overrides Function ToDXF() As String
    End Function
#End Region

End Class

''' <summary>
''' Draws an ellipse inside the rectangle given by m_position and m_size, optionally rotated
''' about m_position, with the same fill-then-outline order as the other shapes.
''' </summary>
Public Class EllipseGraphic
    Inherits ShapeGraphic

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal graphicPosition As Point)
        Me.New()
        m_position = graphicPosition
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size)
        Me.New(graphicPosition)
        m_size = graphicSize
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal rotation As Single)
        Me.New()
        m_position = graphicPosition
        Me.Rotation = rotation
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size, ByVal Rotation As Single)
        Me.New(graphicPosition, Rotation)
        m_size = graphicSize
    End Sub
#End Region

#Region " Public Methods "
    Public Overrides Sub Draw(ByVal g As Graphics)

        Dim oContainer As GraphicsContainer
        Dim matrix As Drawing2D.Matrix
        Dim shape As Rectangle

        Dim p As Pen
        Dim b As Brush

        ' Begin a new graphics state
        oContainer = g.BeginContainer

        ' Smoothing means antialiased for lines. Text smoothing uses the current ClearTypeGridFit setting.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        matrix = g.Transform()

        ' Rotate about shape center and add to the Graphics object's transform.
        If (m_rotation <> 0) Then
            ' Rotates about m_position, the top-left corner of the bounding rectangle, not its
            ' middle.
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
        End If

        ' The ellipse fits this rectangle: position (0,0) with size (100,50) gives an ellipse
        ' 100 wide and 50 tall, touching the rectangle at (50,0), (100,25), (50,50) and
        ' (0,25).
        shape = New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)

        b = CurrentFillBrush()
        If (b IsNot Nothing) Then
            ' Draw the shape. Drawing2D.GraphicsPath determines the path's start and end points before stroking it with the current Pen.
            ' And then fill the object's area using the current Brush.
            g.FillEllipse(b, shape)
        End If

        p = CurrentDrawPen()
        If (p IsNot Nothing) Then
            g.DrawEllipse(p, shape)
        End If

        ' End the new graphics state
        g.EndContainer(oContainer)

    End Sub

    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath

    End Function

    Public Overrides Function ToDXF() As String

    End Function
#End Region

End Class

''' <summary>
''' Draws a bitmap scaled to the graphic's Size at its Position; the image comes from a file or
''' a stream, and the selection outline is the image rectangle.
''' </summary>
Public Class ImageGraphic
    Inherits GraphicObject

    ''' <summary>
    ''' Kept by the file-name constructors.
    ''' </summary>
    Dim _filename As String
    Dim _image As Image

#Region " Public Interface "

    Public ReadOnly Property Image() As Image
        Get
            Return _image
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the file name, position and size and loads the image from the file.
    ''' </summary>
    Public Sub New(ByVal graphicPosition As Point, ByVal size As Size, ByVal filename As String)
        Me.New()
        Me.Position = graphicPosition
        Me.Size = size
        _filename = filename
        _image = Image.FromFile(filename)
    End Sub

    ''' <summary>
    ''' Loads the file at once, then sizes the graphic to the image's pixel size and places it
    ''' at the origin.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        Me.New()
        _filename = filename
        _image = Image.FromFile(filename)

        If (Me.Image IsNot Nothing) Then
            Me.Size = _image.Size
            Dim origin As New Point(0, 0)
            Me.Position = (origin)
        End If
    End Sub

    ''' <summary>
    ''' An empty or Nothing stream gives a blank 100 by 100 bitmap, so the graphic still has an
    ''' image, size and position.
    ''' </summary>
    Public Sub New(ByVal resource As Stream)
        Me.New()
        If (resource IsNot Nothing AndAlso resource.Length > 0) Then
            _image = Image.FromStream(resource)

            If (Me.Image IsNot Nothing) Then
                Me.Size = _image.Size
                Dim origin As New Point(0, 0)
                Me.Position = origin
            End If
        Else
            _image = New Bitmap(100, 100)
            Me.Size = _image.Size
            Dim origin As New Point(0, 0)
            Me.Position = origin
        End If
    End Sub

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Stretches the image to fill Size; no rotation, container or smoothing is applied here.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

        g.DrawImage(_image, Me.Position.X, Me.Position.Y, Me.Size.Width, Me.Size.Height)

    End Sub

    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim gp As New GraphicsPath
        ' The selection rectangle uses the graphic's X, Y, width and height, the same area
        ' that Draw fills.
        Dim rect As Rectangle = New Rectangle(Me.X, Me.Y, Me.Size.Width, Me.Height)
        With gp
            .StartFigure()
            .AddRectangle(rect)
            .CloseFigure()
        End With
        Return gp
    End Function

    Public Overrides Function ToDXF() As String

    End Function

#End Region
End Class

''' <summary>
''' Draws a straight line stored as a start point (m_position) plus a signed offset (m_size) to
''' the end point; it can be rotated about the start and can test whether a point lies on it.
''' </summary>
Public Class LineGraphic
    Inherits ShapeGraphic

#Region " Public Interface "
    ''' <summary>
    ''' The start shares m_position with the base class, and setting it keeps m_size, so the
    ''' whole line moves and the end point shifts by the same amount.
    ''' </summary>
    Public Property StartPosition() As Point
        Get
            Return m_position
        End Get
        Set(ByVal value As Point)
            m_position = value
        End Set
    End Property

    Public Property EndPosition() As Point
        Get
            ' To seed the EndPosition property with the correct W and H values. 
            Dim pt As New Point()
            ' End = start + size; with start (10,20) and size (30,-15) this returns (40,5).
            pt.X = m_position.X + m_size.Width
            pt.Y = m_position.Y + m_size.Height
            Return pt
        End Get
        Set(ByVal value As Point)
            ' To change the size if W and H when EndPosition is edited.
            m_size.Width = value.X - m_position.X
            ' Width and height may go negative: start (10,20) and end (40,5) store a size of
            ' (30,-15).
            m_size.Height = value.Y - m_position.Y
        End Set
    End Property


#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal startPosition As Point)
        Me.New()
        Me.StartPosition = startPosition
    End Sub

    ''' <summary>
    ''' The start must be set before the end, because the EndPosition setter subtracts the
    ''' current start; the other order would give the wrong offset.
    ''' </summary>
    Public Sub New(ByVal startPosition As Point, ByVal endPosition As Point)
        Me.New(startPosition)
        Me.EndPosition = endPosition
    End Sub

    Public Sub New(ByVal startPosition As Point, ByVal endPosition As Point, ByVal lineWidth As Single, ByVal lineColor As Color)
        Me.New(startPosition)
        Me.EndPosition = endPosition
        Me.DefaultDrawPen = New Pen(lineColor, lineWidth)
    End Sub

#End Region

#Region " Public Methods "

    ' Returns True when the point lies on the line's outline.
    Public Overrides Function HitTest(ByVal zoom As Single, ByVal pt As Point) As Boolean
        ' Builds the same line and the same rotation about the start that Draw uses, then asks
        ' GDI+ whether pt falls on that line when stroked with the pen.
        Dim path As New Drawing2D.GraphicsPath
        Dim matrix As New Drawing2D.Matrix()
        ' When no outline pen is set, a black pen is built for the test.
        Dim p As Pen = CurrentDrawPen()
        Dim ownPen As Pen = Nothing
        If p Is Nothing Then
            p = New Pen(Color.Black, -1)
            ownPen = p
        End If

        path.AddLine(m_position.X, m_position.Y, m_position.X + m_size.Width, m_position.Y + m_size.Height)
        ' Unlike Draw, this step runs even when the rotation is 0, which leaves the path
        ' unchanged.
        matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), Drawing2D.MatrixOrder.Append)
        path.Transform(matrix)
        matrix.Dispose()

        Dim hit As Boolean = path.IsOutlineVisible(pt, p)
        path.Dispose()
        If ownPen IsNot Nothing Then ownPen.Dispose()
        Return hit
    End Function

    ''' <summary>
    ''' Draws the line with the current pen inside its own graphics container; no fill is drawn,
    ''' and nothing is drawn at all when there is no pen.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        Dim oContainer As GraphicsContainer

        Dim matrix As Drawing2D.Matrix
        Dim p As Pen

        ' Begin a new graphics state
        oContainer = g.BeginContainer

        ' Smoothing means antialiased for lines. Text smoothing uses the current ClearTypeGridFit setting.
        If ((m_rotation Mod 90) = 0) Then
            ' Any multiple of 90, including 0 and 270, turns antialiasing off; an angle such
            ' as 45 keeps HighQuality smoothing.
            g.SmoothingMode = Drawing2D.SmoothingMode.None
        Else
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        End If
        matrix = g.Transform()

        ' Rotate about shape center and add to the Graphics object's transform.
        If (m_rotation <> 0) Then
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
        End If

        p = CurrentDrawPen()
        If (p IsNot Nothing) Then
            ' Both ends come from m_position and m_position + m_size, the same points that
            ' EndPosition returns.
            g.DrawLine(p, m_position.X, m_position.Y, m_position.X + m_size.Width, m_position.Y + m_size.Height)
        End If


        ' End the new graphics state
        g.EndContainer(oContainer)

    End Sub

    ''' <summary>
    ''' Gives the line as a path for selection; the figure holds only the two end points, and
    ''' the path is not rotated.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim shape As New GraphicsPath
        With shape
            .StartFigure()
            .AddLine(m_position.X, m_position.Y, m_position.X + m_size.Width, m_position.Y + m_size.Height)
            .CloseFigure()
        End With

        Return shape
    End Function

    Public Overrides Function ToDXF() As String
    End Function
#End Region
End Class

''' <summary>
''' Draws a text string in one font and color, either sized to fit the text (AutoSize) or
''' wrapped inside a fixed rectangle; its selection outline is that rectangle.
''' </summary>
Public Class TextGraphic
    Inherits GraphicObject

#Region " Member Variables "

    ''' <summary>
    ''' No font is set by the parameterless constructor, so one must be assigned before Draw,
    ''' which measures and draws with it.
    ''' </summary>
    Protected m_Font As Font
    Protected m_Text As String
    Protected m_Color As Color
    ''' <summary>
    ''' When True, every Draw overwrites m_size with the measured text size.
    ''' </summary>
    Protected m_autoSize As Boolean

#End Region

#Region " Properties "


    Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal Value As Font)
            m_Font = Value
        End Set
    End Property

    Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property

    Property Color() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal Value As Color)
            m_Color = Value
        End Set
    End Property

    Property AutoSize() As Boolean

        Get
            Return m_autoSize
        End Get
        Set(ByVal Value As Boolean)
            If (Value <> m_autoSize) Then
                m_autoSize = Value
            End If
        End Set
    End Property
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Starts with empty text, black color and automatic sizing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_Text = ""
        m_Color = Color.Black
        m_autoSize = True      'True is default
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal text As String, ByVal textFont As Font, ByVal textColor As Color)
        Me.New()
        m_position = graphicPosition
        m_Font = textFont
        m_Text = text
        m_Color = textColor
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal text As String, ByVal textFont As Font, ByVal textColor As Color, ByVal rotation As Single)
        Me.New(graphicPosition, text, textFont, textColor)
        Me.Rotation = rotation
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Saves the graphics state, applies the rotation, then either measures and draws the text
    ''' at its position or draws it inside the stored size, and restores the state at the end.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim rect As RectangleF
        Dim sizetext As SizeF

        ' Begin a new graphics state
        Dim oContainer As GraphicsContainer = g.BeginContainer()

        ' Smoothing means antialiased for lines. Text smoothing uses the current ClearTypeGridFit setting.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim matrix = g.Transform()

        ' Rotate about shape center
        If (m_rotation <> 0) Then
            ' Rotates about m_position, which is also where the text starts.
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
        End If

        ' With AutoSize on, Path reports the size measured during the last Draw; before the
        ' first Draw it reports whatever m_size already held.
        If (m_autoSize = True) Then
            ' Automatic resizing of the text object to fit its text.
            sizetext = g.MeasureString(m_Text, m_Font)
            ' The measured size is stored back into the object, so the selection box follows
            ' the text after each redraw.
            Me.m_size.Width = sizetext.Width
            Me.m_size.Height = sizetext.Height

            Using textBrush As New SolidBrush(m_Color)
                g.DrawString(m_Text, m_Font, textBrush, m_position.X, m_position.Y)
            End Using
        Else
            ' With AutoSize off, the text is laid out inside this rectangle, wrapping at its
            ' width.
            rect = New RectangleF(m_position.X, m_position.Y, m_size.Width, m_size.Height)
            Using textBrush As New SolidBrush(m_Color)
                g.DrawString(m_Text, m_Font, textBrush, rect)
            End Using
        End If

        ' End the new graphics state
        g.EndContainer(oContainer)

    End Sub


    ''' <summary>
    ''' Returns the unrotated rectangle from position and size; with AutoSize on, it matches the
    ''' text only after Draw has run.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim rect As Rectangle
        Dim shape As GraphicsPath

        shape = New GraphicsPath
        ' Compute the translated rectangle.
        rect = New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)
        With shape
            .StartFigure()
            .AddRectangle(rect)
            .CloseFigure()
        End With
        Return shape
    End Function

    Public Overrides Function ToDXF() As String

    End Function

#End Region

End Class

''' <summary>
''' Draws an axis-aligned rectangle from m_position and m_size, optionally rotated about its
''' top-left corner, filled and then outlined.
''' </summary>
Public Class RectangleGraphic
    Inherits ShapeGraphic

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    ' View the rectangle at a specified location.
    Public Sub New(ByVal graphicPosition As Point)
        Me.New()
        m_position = graphicPosition
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size)
        Me.New(graphicPosition)
        m_size = graphicSize
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal rotation As Single)
        Me.New()
        m_position = graphicPosition
        Me.Rotation = rotation
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size, ByVal Rotation As Single)
        Me.New(graphicPosition, Rotation)
        m_size = graphicSize
    End Sub

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Unlike the other shapes, no smoothing mode is set, so the rectangle is drawn with the
    ''' caller's smoothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)

        Dim oContainer As GraphicsContainer
        Dim matrix As Drawing2D.Matrix
        Dim shape As Rectangle

        Dim p As Pen
        Dim b As Brush

        ' Begin a new graphics state
        oContainer = g.BeginContainer

        matrix = g.Transform()

        ' Rotate about shape center and add to the Graphics object's transform.
        If (m_rotation <> 0) Then
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
        End If

        ' With position (10,10) and size (80,40), the rectangle covers x 10 to 90 and y 10 to
        ' 50.
        shape = New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)

        b = CurrentFillBrush()
        If (b IsNot Nothing) Then
            ' Draw the shape. Drawing2D.GraphicsPath determines the path's start and end points before stroking it with the current Pen.
            ' And then fill the object's area using the current Brush.
            g.FillRectangle(b, shape)
        End If

        p = CurrentDrawPen()
        If (p IsNot Nothing) Then
            g.DrawRectangle(p, shape)
        End If

        ' End the new graphics state
        g.EndContainer(oContainer)

    End Sub

    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim shape As New GraphicsPath
        ' Compute the translated rectangle.
        Dim rect As New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)
        With shape
            .StartFigure()
            .AddRectangle(rect)
            .CloseFigure()
        End With

        Return shape
    End Function

    Public Overrides Function ToDXF() As String

    End Function

#End Region

End Class

''' <summary>
''' Draws the first table of a DataSet as a grid: a header row of column names, one row per data
''' row, equal column widths across m_size.Width and a fixed row height, inside an optionally
''' filled and outlined rectangle.
''' </summary>
Public Class TableGraphic
    Inherits ShapeGraphic

#Region " Member Variables "
    ''' <summary>
    ''' Only Tables(0) is read, so the set must hold at least one table before Draw is called.
    ''' </summary>
    Dim _dataSet As DataSet
    ''' <summary>
    ''' Height of the header row and of each data row in drawing units; the grid is RowHeight *
    ''' (rows + 1) tall, whatever m_size.Height is.
    ''' </summary>
    Dim _rowHeight As Integer
#End Region

#Region " Public Interface "
    Public Property DataSet() As DataSet
        Get
            Return _dataSet
        End Get
        Set(ByVal value As DataSet)
            _dataSet = value
        End Set
    End Property

    Public Property RowHeight() As Integer
        Get
            Return _rowHeight
        End Get
        Set(ByVal Value As Integer)
            _rowHeight = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    ' View the table at a specified location.
    Public Sub New(ByVal graphicPosition As Point)
        Me.New()
        m_position = graphicPosition
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size)
        Me.New(graphicPosition)
        m_size = graphicSize
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal rotation As Single)
        Me.New()
        m_position = graphicPosition
        Me.Rotation = rotation
    End Sub

    Public Sub New(ByVal graphicPosition As Point, ByVal graphicSize As Size, ByVal Rotation As Single)
        Me.New(graphicPosition, Rotation)
        m_size = graphicSize
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Draws the frame, then one pass over the columns for the vertical lines and headers, then
    ''' one pass over the rows for the horizontal lines and cell text, and finally the line
    ''' under the last row.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

        Dim oContainer As GraphicsContainer
        Dim matrix As Drawing2D.Matrix
        Dim shape As Rectangle

        'Variables Table
        Dim tablerowtsep As Integer
        Dim tablecolumnsep As Integer
        Dim lastsep As Single
        Dim y As Single

        Dim p As Pen
        Dim b As Brush

        oContainer = g.BeginContainer

        matrix = g.Transform()

        ' Rotate about shape center and add to the Graphics object's transform.
        If (m_rotation <> 0) Then
            matrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = matrix
        End If

        ' The frame uses m_size, but the grid lines use RowHeight, so the frame and the grid
        ' only match when the height fits.
        shape = New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)

        b = CurrentFillBrush()
        If (b IsNot Nothing) Then
            ' Draw the shape. Drawing2D.GraphicsPath determines the path's start and end points before stroking it with the current Pen.
            ' And then fill the object's area using the current Brush.
            g.FillRectangle(b, shape)
        End If

        p = CurrentDrawPen()
        If (p IsNot Nothing) Then
            g.DrawRectangle(p, shape)
        End If

        'Total Length Table
        Dim TableLength As Integer = m_size.Width

        'Columns and rows of Table
        Dim TableColumn As Integer = _dataSet.Tables(0).Columns.Count
        Dim TableRow As Integer = _dataSet.Tables(0).Rows.Count

        ' Every header and cell uses this one Arial font and black brush, whatever the pen and
        ' fill are.
        Dim font As New Font("Arial", 300, FontStyle.Regular)

        ' The loop variable counts columns.
        For tablerowtsep = 0 To TableColumn - 1

            ' Each column is Width / columns wide: a width of 600 with 3 columns gives 200.
            lastsep = TableLength / TableColumn
            ' Draws the left edge of column i at X + 200 * i, from the top down to Y +
            ' RowHeight * (rows + 1); the right edge of the last column comes only from the
            ' frame outline.
            g.DrawLine(Pens.Black, m_position.X + lastsep * tablerowtsep, m_position.Y, m_position.X + lastsep * tablerowtsep, m_position.Y + _rowHeight * (TableRow + 1))

            'Col headers
            Dim format As New StringFormat()
            ' With Far alignment and a point, the text ends at the point, so numeric text
            ' drawn at the column's right edge is right-aligned.
            format.Alignment = StringAlignment.Far

            Dim heading As String = _dataSet.Tables(0).Columns(tablerowtsep).ColumnName

            ' Int32 and Double headers are right-aligned against the column's right edge, at X
            ' + 200 * (i + 1) in the example; other headers start at the column's left edge.
            If _dataSet.Tables(0).Columns(tablerowtsep).DataType Is GetType(System.Int32) Or _dataSet.Tables(0).Columns(tablerowtsep).DataType Is GetType(System.Double) Then
                g.DrawString(heading, font, Brushes.Black, m_position.X + lastsep * (tablerowtsep + 1), m_position.Y, format)
            Else
                g.DrawString(heading, font, Brushes.Black, m_position.X + lastsep * tablerowtsep, m_position.Y)
            End If

        Next

        ' Data row k (from 1) shows DataTable row k - 1, because row 0 of the grid is the
        ' header.
        For rowcounter As Integer = 1 To TableRow

            ' With RowHeight 50, data row 2 has its top line at Y + 100, and its text starts
            ' there.
            y = (rowcounter) * _rowHeight
            lastsep = TableLength / TableColumn
            ' The first pass draws the line under the header; each later pass draws the line
            ' between two data rows.
            g.DrawLine(Pens.Black, m_position.X, m_position.Y + y, m_position.X + TableLength, m_position.Y + y)

            For tablecolumnsep = 0 To TableColumn - 1

                Dim rowformat As New StringFormat
                rowformat.Alignment = StringAlignment.Far

                ' The cell type decides both the text and its alignment: Int32 text as stored,
                ' Double with three decimals, both right-aligned; any other type is converted
                ' to a string and left-aligned.
                If _dataSet.Tables(0).Columns(tablecolumnsep).DataType Is GetType(System.Int32) Then
                    Dim txtVal As String = If(IsDBNull(_dataSet.Tables(0).Rows(rowcounter - 1).Item(tablecolumnsep)), "", CStr(_dataSet.Tables(0).Rows(rowcounter - 1).Item(tablecolumnsep)))     '- 1 because index starts from 0 
                    g.DrawString(txtVal, font, Brushes.Black, m_position.X + lastsep * (tablecolumnsep + 1), m_position.Y + (_rowHeight * (rowcounter)), rowformat)
                ElseIf _dataSet.Tables(0).Columns(tablecolumnsep).DataType Is GetType(System.Double) Then
                    ' The format F3 gives fixed three decimals, so 2.5 is drawn as 2.500.
                    Dim dblVal As String = String.Format("{0:F3}", _dataSet.Tables(0).Rows(rowcounter - 1).Item(tablecolumnsep))
                    g.DrawString(dblVal, font, Brushes.Black, m_position.X + lastsep * (tablecolumnsep + 1), m_position.Y + (_rowHeight * (rowcounter)), rowformat)
                Else
                    ' Left-aligned at the column's left edge, the same x as the vertical line
                    ' drawn for that column.
                    Dim txtVal As String = If(IsDBNull(_dataSet.Tables(0).Rows(rowcounter - 1).Item(tablecolumnsep)), "", CStr(_dataSet.Tables(0).Rows(rowcounter - 1).Item(tablecolumnsep)))
                    g.DrawString(txtVal, font, Brushes.Black, m_position.X + lastsep * tablecolumnsep, m_position.Y + (_rowHeight * (rowcounter)))
                End If

            Next
        Next

        ' Closes the bottom of the last data row, one RowHeight below the last row's top line;
        ' with no rows, y stays 0 and this line falls under the header.
        g.DrawLine(Pens.Black, m_position.X, m_position.Y + y + _rowHeight, m_position.X + TableLength, m_position.Y + y + _rowHeight)
        font.Dispose()

        ' End the new graphics state
        g.EndContainer(oContainer)

    End Sub

    ''' <summary>
    ''' Selection uses the frame rectangle from m_size, not the grid height computed from
    ''' RowHeight.
    ''' </summary>
    Public Overrides Function Path() As System.Drawing.Drawing2D.GraphicsPath
        Dim shape As New GraphicsPath
        ' Compute the translated rectangle.
        Dim rect As New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)
        With shape
            .StartFigure()
            .AddRectangle(rect)
            .CloseFigure()
        End With

        Return shape
    End Function

    Public Overrides Function ToDXF() As String

    End Function

#End Region

End Class

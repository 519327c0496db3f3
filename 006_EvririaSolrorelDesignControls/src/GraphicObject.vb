Imports System.Drawing.Drawing2D

''' <summary>
''' Base of every graphic on a DesignSurface. It holds the position, size and rotation in drawing
''' units (the rotation in degrees about the position), the selection and highlight flags the
''' surface sets, and what the surface may do with it. Each graphic builds its own outline in Path
''' and paints itself in Draw; bounds and hit tests come from that outline, turned by the rotation
''' as Draw turns it.
''' </summary>
Public MustInherit Class GraphicObject

    Protected m_position As Point
    Protected m_size As Size
    Protected m_rotation As Single
    Protected _selected As Boolean
    Protected _visible As Boolean = True
    Protected _highlighted As Boolean

    Private _tag As Object
    Private _container As DesignSurface
    Private _allowSelection As Boolean = True
    Private _allowMove As Boolean
    Private _allowHighlight As Boolean
    Private _allowRotation As Boolean
    Private _allowDelete As Boolean

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Single)
        m_position = New Point(x, y)
        m_size = New Size(width, height)
        m_rotation = rotation
    End Sub
#End Region

#Region " Properties "
    Public Property Position() As Point
        Get
            Return m_position
        End Get
        Set(ByVal value As Point)
            m_position = value
        End Set
    End Property

    Public Property Size() As Size
        Get
            Return m_size
        End Get
        Set(ByVal value As Size)
            m_size = value
        End Set
    End Property

    Public ReadOnly Property X() As Integer
        Get
            Return m_position.X
        End Get
    End Property

    Public ReadOnly Property Y() As Integer
        Get
            Return m_position.Y
        End Get
    End Property

    Public Property Width() As Integer
        Get
            Return m_size.Width
        End Get
        Set(ByVal value As Integer)
            m_size.Width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return m_size.Height
        End Get
        Set(ByVal value As Integer)
            m_size.Height = value
        End Set
    End Property

    ''' <summary>
    ''' Degrees about Position, clockwise on a surface whose Y grows downward.
    ''' </summary>
    Public Property Rotation() As Single
        Get
            Return m_rotation
        End Get
        Set(ByVal value As Single)
            m_rotation = value
        End Set
    End Property

    ''' <summary>
    ''' The model object the graphic stands for; the surface's tag searches compare it by
    ''' reference.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal value As Object)
            _tag = value
        End Set
    End Property

    ''' <summary>
    ''' An invisible graphic is neither drawn nor found at a point.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
        End Set
    End Property

    Public Property Highlighted() As Boolean
        Get
            Return _highlighted
        End Get
        Set(ByVal value As Boolean)
            _highlighted = value
        End Set
    End Property

    Public Property Container() As DesignSurface
        Get
            Return _container
        End Get
        Set(ByVal value As DesignSurface)
            _container = value
        End Set
    End Property

    ''' <summary>
    ''' True by default: a click or a rubber band on the graphic selects it.
    ''' </summary>
    Public Property AllowSelection() As Boolean
        Get
            Return _allowSelection
        End Get
        Set(ByVal value As Boolean)
            _allowSelection = value
        End Set
    End Property

    ''' <summary>
    ''' False by default, like the other Allow flags below it.
    ''' </summary>
    Public Property AllowMove() As Boolean
        Get
            Return _allowMove
        End Get
        Set(ByVal value As Boolean)
            _allowMove = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the surface sets Highlighted while the mouse is over the graphic.
    ''' </summary>
    Public Property AllowHighlight() As Boolean
        Get
            Return _allowHighlight
        End Get
        Set(ByVal value As Boolean)
            _allowHighlight = value
        End Set
    End Property

    Public Property AllowRotation() As Boolean
        Get
            Return _allowRotation
        End Get
        Set(ByVal value As Boolean)
            _allowRotation = value
        End Set
    End Property

    Public Property AllowDelete() As Boolean
        Get
            Return _allowDelete
        End Get
        Set(ByVal value As Boolean)
            _allowDelete = value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Paints the graphic on g in drawing units; the surface has already applied zoom and
    ''' scroll. This base draws nothing.
    ''' </summary>
    Public Overridable Sub Draw(ByVal g As Graphics)
    End Sub

    ''' <summary>
    ''' The unrotated outline in drawing units; Nothing when the graphic has none.
    ''' </summary>
    Public MustOverride Function Path() As GraphicsPath

    ''' <summary>
    ''' The DXF entities for the graphic, as DXFExport writes them; empty when it exports none.
    ''' </summary>
    Public Overridable Function ToDXF() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' The outline turned by the rotation about Position, or Nothing when there is no outline.
    ''' </summary>
    Protected Function RotatedPath() As GraphicsPath
        Dim shape As GraphicsPath = Path()
        If shape IsNot Nothing AndAlso m_rotation <> 0 Then
            Dim m As New Matrix()
            m.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Append)
            shape.Transform(m)
        End If
        Return shape
    End Function

    ''' <summary>
    ''' Axis-aligned bounds of the rotated outline; without an outline, the rectangle at Position
    ''' of Size.
    ''' </summary>
    Public Function ObjectBounds() As RectangleF
        Dim shape As GraphicsPath = RotatedPath()
        If shape Is Nothing Then Return New RectangleF(m_position.X, m_position.Y, m_size.Width, m_size.Height)
        Return shape.GetBounds()
    End Function

    ''' <summary>
    ''' True when pt, in drawing units, lies inside the rotated outline or within two screen
    ''' pixels (2 / zoom drawing units) of its edge, so thin lines can be picked.
    ''' </summary>
    Public Overridable Function HitTest(ByVal zoom As Single, ByVal pt As Point) As Boolean
        Dim shape As GraphicsPath = RotatedPath()
        If shape Is Nothing Then Return New RectangleF(m_position.X, m_position.Y, m_size.Width, m_size.Height).Contains(pt)
        Using p As New Pen(Color.Black, 4 / zoom)
            Return shape.IsVisible(pt) OrElse shape.IsOutlineVisible(pt, p)
        End Using
    End Function

    ''' <summary>
    ''' True when the visible graphic's bounds meet rect, a rectangle in drawing units such as a
    ''' rubber band.
    ''' </summary>
    Public Function HitTest(ByVal rect As Rectangle) As Boolean
        Return _visible AndAlso ObjectBounds().IntersectsWith(rect)
    End Function
#End Region

End Class

Imports Evriria.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GenesisIT.ComponentModel

''' <summary>
''' UserControl whose fields are shared by the mouse handlers, painting and zoom methods.
''' Drawing coordinates become surface pixels by multiplying by m_zoom, and AutoScrollPosition
''' supplies the scroll offset. Mode and the drag flags decide what each mouse event does.
''' </summary>
<ToolboxItem(True)> _
Public Class DesignSurface
    Inherits System.Windows.Forms.UserControl

    'create a mode enum to let the user go from zooming to selecting on the designsurface object
    Public Enum SelectionMode
        ''' <summary>
        ''' Left-dragging draws a rectangle. On mouse up the view zooms to that rectangle and
        ''' Mode goes back to Select.
        ''' </summary>
        Zoom
        ''' <summary>
        ''' Left-dragging moves the object under the mouse, or draws a rubber-band rectangle
        ''' that selects objects. Right-dragging rotates the object.
        ''' </summary>
        [Select]
    End Enum


    ''' <summary>
    ''' Windows mouse-move message. WndProc checks for it so the control can take focus when the
    ''' mouse hovers and MouseFocus is set.
    ''' </summary>
    Private Const WM_MOUSEMOVE As Integer = &H200
    ''' <summary>
    ''' Added to the mouse point, already converted to drawing coordinates, before that point is
    ''' compared with and assigned to the dragged object's position.
    ''' </summary>
    Private dragOffset As Point
    ''' <summary>
    ''' True while a rubber-band rectangle is being drawn. OnPaint draws selectionRect only
    ''' while it is set, and the left mouse-up branches clear it.
    ''' </summary>
    Private selectionDragging As Boolean
    ''' <summary>
    ''' Set when MouseMove actually changes the dragged object's position. MouseUp uses it to
    ''' tell a drag from a click, raises MoveComplete, then clears it.
    ''' </summary>
    Private dragging As Boolean
    Private rotating As Boolean
    ''' <summary>
    ''' Together with originalRotation this offsets the rotation: new angle = mouse angle -
    ''' startingRotation + originalRotation, rounded and taken Mod 360.
    ''' </summary>
    Private startingRotation As Single
    Private originalRotation As Single
    ''' <summary>
    ''' Rubber-band rectangle in client pixels. MouseMove keeps its width and height
    ''' non-negative by anchoring it on m_originalPoint.
    ''' </summary>
    Private selectionRect As Rectangle
    ''' <summary>
    ''' Page rectangle in drawing units. It is scaled by m_zoom to size the scroll area, to fill
    ''' the page background and to test whether the page fits.
    ''' </summary>
    Private m_surfaceBounds As Rectangle
    Private m_ShowGrid As Boolean
    Private m_NonPrintingAreaColor As Color
    Private m_GridColor As Color
    Private m_GridSize As Single
    Private m_GridLineWidth As Integer
    'not needed when multiple objects can be selected
    Private m_SelectedObject As GraphicObject
    ''' <summary>
    ''' Objects whose Selected flag is true. Each handler clears the flags of the current
    ''' members before clearing the collection, so flag and membership stay in step.
    ''' </summary>
    Private m_selectedObjects As GraphicObjects
    ''' <summary>
    ''' Object that drags, rotation and click-selection act on. Nothing means the mouse is over
    ''' empty space, which makes a left drag start a rubber band.
    ''' </summary>
    Private m_objGO As GraphicObject
    ''' <summary>
    ''' Set by ProcessCmdKey when the Control modifier is present and cleared by any key release
    ''' in OnKeyUp. With it set, a click toggles one object instead of replacing the selection.
    ''' </summary>
    Private bControlOn As Boolean
    ''' <summary>
    ''' Scale from drawing units to pixels. The Zoom setter keeps it at 0.001 or more, but
    ''' ZoomIt writes it directly.
    ''' </summary>
    Private m_zoom As Single
    ''' <summary>
    ''' Anchor of the rubber band in client pixels. selectionRect spans from this point to the
    ''' current mouse position.
    ''' </summary>
    Private m_originalPoint As Point
    Private m_leftMargin As Integer
    Private m_rightMargin As Integer
    Private m_topMargin As Integer
    Private m_bottomMargin As Integer
    ''' <summary>
    ''' When false, OnPaint only clears the control to NonPrintingAreaColor and draws no page,
    ''' grid or objects.
    ''' </summary>
    Private _surfaceVisible As Boolean
    Private m_drawingObjects As GraphicObjects
    Private m_MouseFocus As Boolean
    ''' <summary>
    ''' When true, DrawGrid keeps the current AutoScrollPosition. When false, it recomputes the
    ''' scroll for one paint, either from fit-to-page or from m_nonAutoScrollPoint; OnPaint sets
    ''' it back to true after each paint.
    ''' </summary>
    Private m_useAutoScroll As Boolean
    ''' <summary>
    ''' Drawing-unit point that DrawGrid scales by m_zoom into the scroll position when
    ''' m_useAutoScroll is false and the page does not fit.
    ''' </summary>
    Private m_nonAutoScrollPoint As Point

    'declare private variables
    Private m_Mode As SelectionMode
    ''' <summary>
    ''' Declared WithEvents so that its PositionChanged event is re-raised as
    ''' ZoomHistoryPositionChanged with this control as sender.
    ''' </summary>
    Private WithEvents m_zoomHistory As ZoomHistory
    ''' <summary>
    ''' One-shot flag: the next DrawGrid scrolls to the history's ScrollPosition and then clears
    ''' it.
    ''' </summary>
    Private m_useZoomHistory As Boolean

#Region " Exposed Event Implementation "
    Public Event StatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)
    Public Event SelectionChanging(ByVal sender As Object, ByVal e As SelectionChangingEventArgs)
    Public Event SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs)
    Public Event HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs)
    ''' <summary>
    ''' Passed ByRef, and the movers read ome.DragPoint after raising it. A handler can
    ''' therefore change where the lead object ends up, for example to snap it. For the other
    ''' selected objects the handler's DragPoint is not used.
    ''' </summary>
    Public Event ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs)
    Public Event ObjectsMoved(ByVal sender As Object, ByRef e As ObjectsMovedEventArgs)
    ''' <summary>
    ''' Raised on left mouse up after a drag has moved objects, once per drag, with the whole
    ''' selection.
    ''' </summary>
    Public Event MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs)
    Public Event ZoomHistoryPositionChanged As PositionChangedEvent
    ''' <summary>
    ''' Raised by the Zoom setter with the direction and the clamped value. ZoomIt changes
    ''' m_zoom without raising it.
    ''' </summary>
    Public Event Zooming(ByVal sender As Object, ByVal e As ZoomingEventArgs)
    Public Event ModeChanged(ByVal sender As Object, ByVal e As ModeChangedEventArgs)
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Starts in Select mode at zoom 1 with empty drawing and selection collections and an empty
    ''' zoom history; the page stays hidden until SurfaceVisible is set.
    ''' </summary>
    Public Sub New()
        m_drawingObjects = New GraphicObjects
        m_selectedObjects = New GraphicObjects
        m_zoomHistory = New ZoomHistory
        m_zoom = 1
        m_GridLineWidth = 1
        m_Mode = SelectionMode.Select
        m_useAutoScroll = True

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region " zoom selection and history "

    ''' <summary>
    ''' Setting Mode here raises no ModeChanged. That event is raised only when a zoom-rectangle
    ''' drag ends and the mode returns to Select.
    ''' </summary>
    Public Property Mode() As SelectionMode
        Get
            Return m_Mode
        End Get
        Set(ByVal value As SelectionMode)
            m_Mode = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to True makes the next paint scroll to ZoomHistory.ScrollPosition once;
    ''' DrawGrid then resets it.
    ''' </summary>
    Friend WriteOnly Property UseZoomHistory() As Boolean
        Set(ByVal value As Boolean)
            m_useZoomHistory = value
        End Set
    End Property

    Public ReadOnly Property ZoomHistory() As ZoomHistory
        Get
            Return m_zoomHistory
        End Get
    End Property

#End Region

#Region " SurfaceVisible "
    ''' <summary>
    ''' Setting this to True sizes the scroll area right away, with the same one-pixel
    ''' enlargement DrawGrid uses, so both compute the same AutoScrollMinSize. Example: an
    ''' 800x600 page at zoom 0.5 gives 401x301.
    ''' </summary>
    Public Overridable Property SurfaceVisible() As Boolean
        Get
            Return _surfaceVisible
        End Get
        Set(ByVal Value As Boolean)
            _surfaceVisible = Value
            If _surfaceVisible Then
                'scroll bars are updated on the paint event which is too late if we are doing this programatically
                'rather than by the user
                Dim objDesignSurface As Rectangle = m_surfaceBounds
                objDesignSurface = ZoomRectangle(objDesignSurface)
                objDesignSurface.Height += 1
                objDesignSurface.Width += 1
                If Me.AutoScrollMinSize.Height <> objDesignSurface.Height Or Me.AutoScrollMinSize.Width <> objDesignSurface.Width Then
                    Me.AutoScrollMinSize = New Size(objDesignSurface.Width, objDesignSurface.Height)
                End If
            End If
            ' Scroll bars follow visibility, so a hidden surface shows none.
            Me.AutoScroll = _surfaceVisible
        End Set
    End Property
#End Region

#Region " SurfaceBounds "
    ''' <summary>
    ''' Invalidate makes the next paint run DrawGrid, which resizes the scroll area to the new
    ''' page.
    ''' </summary>
    Public Overridable Property SurfaceBounds() As Rectangle
        Get
            Return m_surfaceBounds
        End Get
        Set(ByVal Value As Rectangle)
            m_surfaceBounds = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region " NonPrintingArea Left, Right,Top,Bottom Margins "
    Public Property LeftMargin() As Integer
        Get
            Return m_leftMargin
        End Get
        Set(ByVal Value As Integer)
            m_leftMargin = Value
        End Set
    End Property

    Public Property RightMargin() As Integer
        Get
            Return m_rightMargin
        End Get
        Set(ByVal Value As Integer)
            m_rightMargin = Value
        End Set
    End Property

    Public Property TopMargin() As Integer
        Get
            Return m_topMargin
        End Get
        Set(ByVal Value As Integer)
            m_topMargin = Value
        End Set
    End Property

    Public Property BottomMargin() As Integer
        Get
            Return m_bottomMargin
        End Get
        Set(ByVal Value As Integer)
            m_bottomMargin = Value
        End Set
    End Property
#End Region

#Region " Zoom "
    ''' <summary>
    ''' Setting this does not repaint. Callers such as OnMouseWheel invalidate the control
    ''' themselves.
    ''' </summary>
    Public Property Zoom() As Single
        Get
            Return m_zoom
        End Get
        Set(ByVal Value As Single)
            Dim zoomStatus As ZoomType
            ' A value equal to the current zoom is reported as ZoomIn. The direction is judged
            ' before clamping, so setting 0.0005 from 0.5 reports ZoomOut and stores 0.001.
            If Value < m_zoom Then
                zoomStatus = ZoomType.ZoomOut
            Else
                zoomStatus = ZoomType.ZoomIn
            End If
            ' The lower bound keeps the divisions in gscTogoc and DeZoomRectangle finite and
            ' greater than zero.
            If Value > 0.001 Then
                m_zoom = Value
            Else
                m_zoom = 0.001F
            End If
            RaiseEvent Zooming(Me, New ZoomingEventArgs(zoomStatus, m_zoom))
        End Set
    End Property

    ''' <summary>
    ''' True only when the zoomed page is strictly smaller than the control in both directions.
    ''' The control size includes any scroll bars. Example: a 1000x800 page at zoom 0.5 is
    ''' 500x400, which fits a 600x500 control.
    ''' </summary>
    Friend Function FitToPage() As Boolean
        Dim objDesignSurface As Rectangle = m_surfaceBounds
        objDesignSurface = ZoomRectangle(objDesignSurface)
        If objDesignSurface.Height < Me.Height And objDesignSurface.Width < Me.Width Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Objects "
    ''' <summary>
    ''' Returns the same collection as Objects.
    ''' </summary>
    Public Overridable ReadOnly Property DrawingObjects() As GraphicObjects
        Get
            DrawingObjects = m_drawingObjects
        End Get
    End Property
#End Region

#Region " ShowGrid "
    Public Overridable Property ShowGrid() As Boolean
        Get
            Return m_ShowGrid
        End Get
        Set(ByVal Value As Boolean)
            m_ShowGrid = Value
        End Set
    End Property
#End Region

#Region " GridColor "
    Public Overridable Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As Color)
            m_GridColor = Value
        End Set
    End Property
#End Region

#Region "NonPrintingAreaColor"
    Public Overridable Property NonPrintingAreaColor() As Color
        Get
            NonPrintingAreaColor = m_NonPrintingAreaColor
        End Get
        Set(ByVal Value As Color)
            m_NonPrintingAreaColor = Value
        End Set
    End Property
#End Region

#Region " GridLineWidth "
    Public Overridable Property GridLineWidth() As Integer
        Get
            GridLineWidth = m_GridLineWidth
        End Get
        Set(ByVal Value As Integer)
            ' The width is used for the grid pen, so zero and negative values are rejected
            ' with ArgumentOutOfRangeException.
            If Value > 0 Then
                m_GridLineWidth = Value
            Else
                Throw New ArgumentOutOfRangeException("GridLineWidth", "GridLineWidth must be greater than zero")
            End If
        End Set
    End Property
#End Region

#Region " GridSize "
    ''' <summary>
    ''' Zero or a negative value turns off grid lines, because DrawGrid draws only when the
    ''' scaled spacing is above zero.
    ''' </summary>
    Public Overridable Property GridSize() As Single
        Get
            Return m_GridSize
        End Get
        Set(ByVal Value As Single)
            m_GridSize = Value
        End Set
    End Property
#End Region

#Region " ZoomRectangle "
    ''' <summary>
    ''' Multiplies every component by m_zoom and rounds with CInt, which rounds halves to even.
    ''' Example: (10,20,100,50) at zoom 1.5 gives (15,30,150,75).
    ''' </summary>
    Protected Function ZoomRectangle(ByVal originalRect As Rectangle) As Rectangle
        Dim zoomedRect As New Rectangle(CInt(originalRect.X * m_zoom), CInt(originalRect.Y * m_zoom), CInt(originalRect.Width * m_zoom), CInt(originalRect.Height * m_zoom))
        Return zoomedRect
    End Function

    Protected Function ZoomRectangle(ByVal originalRect As RectangleF) As Rectangle
        Dim zoomedRect As New Rectangle(CInt(originalRect.X * m_zoom), CInt(originalRect.Y * m_zoom), CInt(originalRect.Width * m_zoom), CInt(originalRect.Height * m_zoom))
        Return zoomedRect
    End Function
#End Region

#Region " DeZoomRectangle "
    ''' <summary>
    ''' Inverse of ZoomRectangle. Because of rounding a round trip can differ by a pixel.
    ''' Example: width 101 at zoom 2 becomes 50.5, which rounds to 50 and zooms back to 100.
    ''' </summary>
    Protected Function DeZoomRectangle(ByVal originalRect As Rectangle) As Rectangle
        Dim zoomedRect As New Rectangle(CInt(originalRect.X / m_zoom), CInt(originalRect.Y / m_zoom), CInt(originalRect.Width / m_zoom), CInt(originalRect.Height / m_zoom))
        Return zoomedRect
    End Function
    Protected Function DeZoomRectangle(ByVal originalRect As RectangleF) As Rectangle
        Dim zoomedRect As New Rectangle(CInt(originalRect.X / m_zoom), CInt(originalRect.Y / m_zoom), CInt(originalRect.Width / m_zoom), CInt(originalRect.Height / m_zoom))
        Return zoomedRect
    End Function
#End Region

#Region " DrawGrid "
    ''' <summary>
    ''' Besides drawing, this sizes the scroll area, chooses the scroll position and applies the
    ''' translation that DrawObjects in OnPaint then draws under. It must run first in each
    ''' paint.
    ''' </summary>
    Protected Overridable Sub DrawGrid(ByVal g As Graphics)
        Dim objDesignSurface As Rectangle = m_surfaceBounds
        objDesignSurface = ZoomRectangle(objDesignSurface)

        objDesignSurface.Height += 1
        objDesignSurface.Width += 1

        Dim scrollPosition As Point
        Dim myPen As Pen
        Dim ScaledGridSize_X, ScaledGridSize_Y, I As Single


        ' Assigns only on change, so repeated paints at the same zoom leave the scroll bars
        ' alone.
        If Me.AutoScrollMinSize.Height <> objDesignSurface.Height Or Me.AutoScrollMinSize.Width <> objDesignSurface.Width Then
            Me.AutoScrollMinSize = New Size(objDesignSurface.Width, objDesignSurface.Height)
        End If
        'dont change the scroll bar during a move or something is not right

        If m_useZoomHistory Then
            'dont use to zoom when an object is added to anythere set by scrolling var
            scrollPosition = New Point(m_zoomHistory.ScrollPosition.X, m_zoomHistory.ScrollPosition.Y)
            ' Restores the scroll offset stored with the current history entry. Afterwards
            ' later paints keep whatever position results. The history stores
            ' AutoScrollPosition as read, negative, and the setter takes the offset positive.
            Me.AutoScrollPosition = New Point(-scrollPosition.X, -scrollPosition.Y)
            m_useZoomHistory = False
            m_useAutoScroll = True
        Else
            If m_useAutoScroll Then
                ' Normal case: keep the position the user scrolled to.
                scrollPosition = Me.AutoScrollPosition
            Else
                'you are zooming out to fit the page
                'and you dont want to scroll out of the page boundries so reset
                'make AutoScrollPosition zero if it is less than zero
                'unless zoom on a spot from mouse whell
                If FitToPage() Then
                    ' The whole page fits, so the scroll is reset to the origin and the page
                    ' is not left partly off-screen.
                    scrollPosition = New Point(0, 0)
                Else
                    'no zoom out to less scale allow to use the point
                    'just scale the AutoScrollPosition to the zoomed position if != 0
                    scrollPosition = New Point(CInt(m_nonAutoScrollPoint.X * m_zoom), CInt(m_nonAutoScrollPoint.Y * m_zoom))
                    Me.AutoScrollPosition = scrollPosition
                End If
            End If
        End If
        ' Shifts all later drawing in this paint, including the objects, by scrollPosition.
        ' OnPaint resets the transform before drawing the rubber band, which is in client
        ' pixels.
        g.TranslateTransform(scrollPosition.X, scrollPosition.Y)


        ' The whole client area first takes the non-printing color. Then the zoomed page,
        ' measured from the translated origin, is filled with BackColor.
        g.Clear(m_NonPrintingAreaColor)
        g.FillRectangle(New SolidBrush(BackColor), objDesignSurface)

        If m_ShowGrid Then
            myPen = New Pen(m_GridColor, m_GridLineWidth)

            ' Grid spacing in pixels. Example: GridSize 10 at zoom 1.5 puts lines every 15
            ' pixels starting at 15, so no line is drawn on the page edge at 0.
            ScaledGridSize_Y = m_GridSize * m_zoom
            If ScaledGridSize_Y > 0 Then
                'Drawing of the horizontal gridlinesF
                For I = ScaledGridSize_Y To objDesignSurface.Height Step ScaledGridSize_Y
                    g.DrawLine(myPen, 0, I, objDesignSurface.Width, I)
                Next
            End If

            ScaledGridSize_X = m_GridSize * m_zoom
            If ScaledGridSize_X > 0 Then

                'Drawing of the Vertical gridlines
                For I = ScaledGridSize_X To objDesignSurface.Width Step ScaledGridSize_X
                    g.DrawLine(myPen, I, 0, I, objDesignSurface.Height)
                Next
            End If

        End If
    End Sub

#End Region

#Region " OnPaint "
    '  Called when the project needs to be repainted
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        If _surfaceVisible Then
            Try
                ' Runs before DrawObjects so that the objects are drawn under the scroll
                ' translation set here. The exception is wrapped, not swallowed, so a paint
                ' failure still surfaces.
                DrawGrid(g)
            Catch ex As Exception
                Throw New ApplicationException("Error in DrawGrid (probably zoom related)", ex)
            End Try

            ' Draw background and measurements

            DrawingObjects.DrawObjects(g, m_zoom)

            ' set graphic to untransformed state (so DrawGrid and mouse selection boxes work)
            g.ResetTransform()

            ' if selecting a rectangle of objects by dragging then draw a semi-transparent grey rectangle to show it
            If selectionDragging Then
                DrawSelectionRectangle(g, selectionRect)
            End If

            ' Any one-shot scroll recomputation has now been applied. Later paints go back to
            ' keeping the current scroll position.
            m_useAutoScroll = True
        Else
            g.Clear(m_NonPrintingAreaColor)
        End If

    End Sub
    ''' <summary>
    ''' Draws only the objects at the current zoom onto the caller's Graphics, with no
    ''' background, grid or scroll offset.
    ''' </summary>
    Friend Sub DrawToGraphics(ByRef g As Graphics)
        ' Draw background and measurements
        DrawingObjects.DrawObjects(g, m_zoom)
    End Sub
    ''' <summary>
    ''' Bitmap the size of the control's bounds with the objects drawn at the current zoom and
    ''' no scroll offset. Anything beyond that size falls outside the image. There is no
    ''' background fill, so uncovered pixels keep the new bitmap's transparent default.
    ''' </summary>
    Friend Function ExportAsImage() As Image
        Dim imag As Bitmap
        Dim g As Graphics
        imag = New Bitmap(Bounds.Width, Bounds.Height)
        g = Graphics.FromImage(imag)

        ' Draw background and measurements
        DrawingObjects.DrawObjects(g, m_zoom)

        Return imag

    End Function
    ''' <summary>
    ''' Fills with gray at alpha 75 so objects stay visible beneath. MouseMove keeps
    ''' selectionRect's size non-negative, so the non-negative branches are the ones reached
    ''' from there.
    ''' </summary>
    Private Sub DrawSelectionRectangle(ByRef g As Graphics, ByVal selectionRect As Rectangle)
        Dim transparentRectangle As Rectangle
        Dim transparentBrush As New SolidBrush(Color.FromArgb(75, Color.Gray))

        transparentRectangle.Size = selectionRect.Size
        If selectionRect.Width < 0 Then
            transparentRectangle.X = selectionRect.X - transparentRectangle.Width
        Else
            transparentRectangle.X = selectionRect.X
        End If

        If selectionRect.Height < 0 Then
            transparentRectangle.Y = selectionRect.Y - transparentRectangle.Height
        Else
            transparentRectangle.Y = selectionRect.Y
        End If

        g.FillRectangle(transparentBrush, transparentRectangle)

    End Sub
#End Region

#Region " gscTogoc "
    ' Convert from graphics surface coordinates to graphic objects coordinates
    Private Function gscTogoc(ByVal gsPT As Point) As Point
        Dim goPT As Point
        goPT.X = CInt(((gsPT.X - AutoScrollPosition.X) / m_zoom))
        goPT.Y = CInt(((gsPT.Y - AutoScrollPosition.Y) / m_zoom))

        Return goPT
    End Function

    Private Function gscTogoc(ByVal X As Integer, ByVal Y As Integer) As Point
        Dim goPT As Point
        goPT.X = CInt(((X - AutoScrollPosition.X) / m_zoom))
        goPT.Y = CInt(((Y - AutoScrollPosition.Y) / m_zoom))

        Return goPT
    End Function
#End Region
#Region " gocTogsc "
    ' Convert from graphic objects coordinates to graphics surface coordinates
    Private Function gocTogsc(ByVal goPT As Point) As Point
        Dim gsPT As Point
        gsPT.X = CInt((CType(goPT.X, Single) * m_zoom))
        gsPT.Y = CInt((CType(goPT.Y, Single) * m_zoom))
        Return gsPT
    End Function

    Private Function gocTogsc(ByVal X As Integer, ByVal Y As Integer) As Point
        Dim gsPT As Point
        gsPT.X = CInt((CType(X, Single) * m_zoom))
        gsPT.Y = CInt((CType(Y, Single) * m_zoom))

        Return gsPT
    End Function
#End Region

#Region " MoveObjects "
    ''' <summary>
    ''' Moves the selection by a fixed amount in drawing units. If no object is under the mouse,
    ''' it falls back to the first selected object as the lead object.
    ''' </summary>
    Public Sub MoveObjects(ByVal xShift As Integer, ByVal yShift As Integer)
        ' Sometimes m_objGO is nothing when a user clicks on the edge of an object when selecting it (so others can be selected too)
        If m_objGO Is Nothing Then
            m_objGO = CType(m_selectedObjects.Item(0), GraphicObject)
        End If
        Dim xDiff, yDiff As Integer
        Dim dragPoint As New Point(m_objGO.Position.X + xShift, m_objGO.Position.Y + yShift)
        Dim objOldP As Point

        objOldP = m_objGO.Position
        Dim ome As New ObjectMovingEventArgs(m_objGO, dragPoint)

        ' Only the lead object's target goes through ObjectMoving. The others move by the
        ' lead's actual change, so a snapped lead carries them along. Example: lead at
        ' (10,10), shift (5,0), handler snaps to (20,10): the others move by (10,0). A lead
        ' that cannot move gives a change of zero.
        If m_objGO.AllowMove Then
            RaiseEvent ObjectMoving(Me, ome)
            m_objGO.Position = ome.DragPoint
            RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.PositionChanged, m_objGO, String.Format("Object Moved to {0},{1}", m_objGO.Position.X, m_objGO.Position.Y), m_objGO.Position, 0.0!))
        End If

        xDiff = m_objGO.Position.X - objOldP.X
        yDiff = m_objGO.Position.Y - objOldP.Y
        Dim go As GraphicObject
        For Each go In m_selectedObjects
            If Not go Is m_objGO Then
                If go.AllowMove Then
                    ' The followers' event args carry their current position, and any
                    ' DragPoint a handler sets is not applied.
                    ome = New ObjectMovingEventArgs(go, go.Position)
                    RaiseEvent ObjectMoving(Me, ome)
                    go.Position = New Point(go.Position.X + xDiff, go.Position.Y + yDiff)
                    RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.PositionChanged, go, String.Format("Object Moved to {0},{1}", go.Position.X, go.Position.Y), go.Position, 0.0!))
                End If
            End If
        Next
        Dim osme As New ObjectsMovedEventArgs(m_selectedObjects)
        RaiseEvent ObjectsMoved(Me, osme)
        ' Refresh repaints at once, unlike the Invalidate used while dragging with the mouse.
        Refresh()
    End Sub
#End Region

#Region " MouseDown "
    ''' <summary>
    ''' The graphic last found under the mouse, whatever its AllowHighlight, so HighlightChanged
    ''' is raised only when that graphic changes.
    ''' </summary>
    Private m_hoverObject As GraphicObject

    ''' <summary>
    ''' While no button is pressed, keeps track of the graphic under the mouse.
    ''' </summary>
    Private Sub GraphicsSurface_MouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = MouseButtons.None Then
            HoverObjectAtPoint(gscTogoc(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' A press anchors the rubber band or zoom rectangle on the mouse point, and, over a
    ''' selectable graphic, the drag offset and the rotation start that MouseMove works from.
    ''' A left press in Select mode on an unselected graphic selects it, so that a drag moves it
    ''' and MoveComplete reports it; with Control held, MouseUp toggles it instead.
    ''' </summary>
    Private Sub GraphicsSurface_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim goPT As Point = gscTogoc(e.X, e.Y)
        HoverObjectAtPoint(goPT)
        m_originalPoint = New Point(e.X, e.Y)
        selectionRect = New Rectangle(e.X, e.Y, 0, 0)
        If Not m_objGO Is Nothing Then
            If e.Button = MouseButtons.Left AndAlso m_Mode = SelectionMode.Select AndAlso Not m_objGO.Selected AndAlso Not bControlOn Then SelectedObject = m_objGO
            dragOffset = New Point(m_objGO.Position.X - goPT.X, m_objGO.Position.Y - goPT.Y)
            startingRotation = AngleToPoint(m_objGO.Position, goPT)
            originalRotation = m_objGO.Rotation
        End If
    End Sub

    ''' <summary>
    ''' The topmost visible graphic at goPT becomes m_objGO if it allows selection, and is
    ''' highlighted if it allows highlighting. When it differs from the last one, the last one's
    ''' highlight is cleared and HighlightChanged is raised with it, or with Nothing over empty
    ''' space.
    ''' </summary>
    Private Sub HoverObjectAtPoint(ByVal goPT As Point)
        Dim go As GraphicObject = FindObjectAtPoint(goPT)
        m_objGO = Nothing
        If Not go Is Nothing AndAlso go.AllowSelection Then m_objGO = go
        If go Is m_hoverObject Then Exit Sub

        If Not m_hoverObject Is Nothing AndAlso m_hoverObject.AllowHighlight Then m_hoverObject.Highlighted = False
        m_hoverObject = go
        If Not go Is Nothing AndAlso go.AllowHighlight Then go.Highlighted = True
        RaiseEvent HighlightChanged(Me, New HighlightChangedEventArgs(go))
        Invalidate()
    End Sub
#End Region

#Region " MouseMove "
    ''' <summary>
    ''' Every move raises StatusUpdate with the pointer in drawing coordinates. The work then
    ''' depends on Mode and the pressed button.
    ''' </summary>
    Private Sub GraphicsSurface_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Convert surface coords to drawing coords
        Dim goPT As Point = gscTogoc(e.X, e.Y)

        'Send a StatusUpdateMove Event.To the map form
        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.MouseMove, m_objGO, String.Format("Mouse Moved to {0},{1}", goPT.X, goPT.Y), goPT, 0.0!))

        Dim go As GraphicObject
        ' ------------------
        ' Handle selection
        ' ------------------
        If m_Mode = SelectionMode.Select And e.Button = MouseButtons.Left Then
            ' selecting objects by dragging a rectangle
            If m_objGO Is Nothing And Not bControlOn Then

                selectionDragging = True

                ' Unselect all selected objects
                For Each go In m_selectedObjects
                    go.Selected = False
                Next go
                m_selectedObjects.Clear()

                ' Same conversion as gscTogoc, applied to the rectangle: remove the scroll
                ' offset, then divide by zoom.
                Dim objSelectionRect As Rectangle = DeZoomRectangle(New Rectangle(Me.selectionRect.X - AutoScrollPosition.X, Me.selectionRect.Y - AutoScrollPosition.Y, Me.selectionRect.Width, Me.selectionRect.Height))
                For Each go In m_drawingObjects
                    If go.AllowSelection AndAlso go.HitTest(objSelectionRect) Then
                        go.Selected = True
                        m_selectedObjects.Add(go)
                        ' Notify of selection change
                        RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(go))
                        If go Is Nothing Then
                            RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, go, "No Object Selected", Nothing, 0.0!))
                        Else
                            RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, go, "Selected Object Changed", go.Position, 0.0!))
                        End If

                    End If
                Next go

                ' Whichever side of the anchor the mouse is on, X and Y become the smaller
                ' coordinate and the size stays positive. An equal coordinate leaves that axis
                ' unchanged. Example: anchor (100,100), mouse (60,130) gives X 60, width 40, Y
                ' 100, height 30.
                If e.X < m_originalPoint.X Then
                    selectionRect.X = e.X
                    selectionRect.Width = m_originalPoint.X - e.X
                End If

                If e.Y < m_originalPoint.Y Then
                    selectionRect.Y = e.Y
                    selectionRect.Height = m_originalPoint.Y - e.Y
                End If

                If e.X > m_originalPoint.X Then
                    selectionRect.X = m_originalPoint.X
                    selectionRect.Width = e.X - m_originalPoint.X
                End If

                If e.Y > m_originalPoint.Y Then
                    selectionRect.Y = m_originalPoint.Y
                    selectionRect.Height = e.Y - m_originalPoint.Y
                End If
                ' if an object has been highlighted (under mouse) and the mouse control key is down
                ' then don't do anything
                Invalidate()
            ElseIf m_objGO Is Nothing And bControlOn Then

                ' Check for dragging of a highlighted object
            ElseIf Not m_objGO Is Nothing And Not bControlOn Then
                ' goPT plus dragOffset is the target position for the dragged object.
                goPT.Offset(dragOffset.X, dragOffset.Y)

                ' Nothing happens until the target differs from the current position. A press
                ' without movement leaves dragging False, and MouseUp treats it as a click.
                If m_objGO.Position.X <> goPT.X OrElse m_objGO.Position.Y <> goPT.Y Then
                    dragging = True
                    Dim objOldP As Point = m_objGO.Position
                    Dim ome As New ObjectMovingEventArgs(m_objGO, goPT)

                    If m_objGO.AllowMove Then
                        RaiseEvent ObjectMoving(Me, ome)
                        m_objGO.Position = ome.DragPoint
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.PositionChanged, m_objGO, String.Format("Object Moved to {0},{1}", m_objGO.Position.X, m_objGO.Position.Y), m_objGO.Position, 0.0!))
                    End If

                    ' ------------------------------
                    ' Allow concurrent object moving
                    ' ------------------------------
                    Dim xDiff, yDiff As Integer
                    xDiff = m_objGO.Position.X - objOldP.X
                    yDiff = m_objGO.Position.Y - objOldP.Y
                    For Each go In m_selectedObjects
                        If Not go Is m_objGO Then
                            If go.AllowMove Then
                                ome = New ObjectMovingEventArgs(go, go.Position)
                                RaiseEvent ObjectMoving(Me, ome)
                                go.Position = New Point(go.Position.X + xDiff, go.Position.Y + yDiff)
                                RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.PositionChanged, go, String.Format("Object Moved to {0},{1}", go.Position.X, go.Position.Y), go.Position, 0.0!))
                            End If
                        End If
                    Next

                    Dim osme As New ObjectsMovedEventArgs(m_selectedObjects)
                    RaiseEvent ObjectsMoved(Me, osme)
                    Invalidate()
                End If
            End If
        ElseIf m_Mode = SelectionMode.Select And e.Button = MouseButtons.Right Then
            If Not m_objGO Is Nothing Then

                ' Rotate objects
                If m_objGO.AllowRotation = True Then
                    rotating = True
                    ' Atan2 gives the angle from the object's position to the mouse, from -180
                    ' to 180 degrees. Example: mouse at 45, startingRotation 30,
                    ' originalRotation 90 gives 105. Mod keeps the sign, so -200 stays -200,
                    ' not 160.
                    Dim angle As Single = AngleToPoint(m_objGO.Position, goPT)
                    angle = CInt((angle - startingRotation + originalRotation) Mod 360)
                    m_objGO.Rotation = angle
                    RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.ObjectRotated, m_objGO, String.Format("Object Rotated to {0} degrees", angle), Nothing, angle))
                End If
            End If

        ElseIf m_Mode = SelectionMode.Zoom And e.Button = MouseButtons.Left Then
            ' zoom mode physical zoom rather than digital
            selectionDragging = True

            If e.X < m_originalPoint.X Then
                selectionRect.X = e.X
                selectionRect.Width = m_originalPoint.X - e.X
            End If

            If e.Y < m_originalPoint.Y Then
                selectionRect.Y = e.Y
                selectionRect.Height = m_originalPoint.Y - e.Y
            End If

            If e.X > m_originalPoint.X Then
                selectionRect.X = m_originalPoint.X
                selectionRect.Width = e.X - m_originalPoint.X
            End If

            If e.Y > m_originalPoint.Y Then
                selectionRect.Y = m_originalPoint.Y
                selectionRect.Height = e.Y - m_originalPoint.Y
            End If
            Me.Invalidate()
        End If

    End Sub
#End Region

#Region " MouseUp "
    Private Sub GraphicsSurface_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' For a left release in Select mode, the branches tell a plain click, the end of a
        ' rubber band and the end of a drag apart by the two flags.
        If e.Button = MouseButtons.Left AndAlso m_Mode = SelectionMode.Select Then
            If Not selectionDragging AndAlso Not dragging Then
                ' Ctrl-click toggles the object under the mouse in or out of the selection and
                ' keeps the rest.
                If Not m_objGO Is Nothing AndAlso bControlOn Then
                    m_objGO.Selected = Not m_objGO.Selected
                    If m_objGO.Selected Then
                        m_selectedObjects.Add(m_objGO)

                    Else
                        m_selectedObjects.Remove(m_objGO)
                    End If

                    ' Notify of selection change
                    RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(m_objGO))
                    If m_objGO Is Nothing Then
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "No Object Selected", Nothing, 0.0!))
                    Else
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "Selected Object Changed", m_objGO.Position, 0.0!))
                    End If
                    RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
                ElseIf (Not m_objGO Is Nothing AndAlso Not bControlOn) Then
                    ' Unselect all objects
                    Dim go As GraphicObject
                    For Each go In m_selectedObjects
                        go.Selected = False
                    Next go
                    m_selectedObjects.Clear()

                    ' Notify of selection change
                    RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(m_objGO))
                    m_objGO.Selected = True
                    m_selectedObjects.Add(m_objGO)
                    RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
                    If m_objGO Is Nothing Then
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "No Object Selected", Nothing, 0.0!))
                    Else
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "Selected Object Changed", m_objGO.Position, 0.0!))
                    End If
                ElseIf (m_objGO Is Nothing AndAlso Not bControlOn) Then
                    RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(Nothing))
                    For Each go As GraphicObject In m_selectedObjects
                        go.Selected = False
                    Next

                    m_selectedObjects.Clear()
                    RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
                    If m_objGO Is Nothing Then
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "No Object Selected", Nothing, 0.0!))
                    Else
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, m_objGO, "Selected Object Changed", m_objGO.Position, 0.0!))
                    End If
                End If
                Invalidate()
            ElseIf selectionDragging AndAlso Not dragging Then
                selectionDragging = False
                RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
                Invalidate()
            ElseIf Not selectionDragging AndAlso dragging Then
                Dim mce As New MoveCompleteEventArgs(m_selectedObjects)
                RaiseEvent MoveComplete(Me, mce)
                Invalidate()
                dragging = False
            End If
        ElseIf e.Button = MouseButtons.Right AndAlso m_Mode = SelectionMode.Select Then
            If rotating Then
                rotating = False
            End If

        ElseIf e.Button = MouseButtons.Left AndAlso m_Mode = SelectionMode.Zoom Then

            If selectionDragging Then
                selectionDragging = False
                ' Converts the band from pixels to drawing units and fits that area to the
                ' control with ZoomIt.
                Dim selectionRectangle As Rectangle = DeZoomRectangle(selectionRect)
                ' DrawGrid scrolls once to the band's corner, in drawing units as the rubber
                ' band takes them.
                m_nonAutoScrollPoint = DeZoomRectangle(New Rectangle(selectionRect.X - AutoScrollPosition.X, selectionRect.Y - AutoScrollPosition.Y, 0, 0)).Location
                ' A rectangle with area zooms and triggers a one-shot scroll recomputation in
                ' DrawGrid. A zero-size one keeps the current zoom and scroll.
                If selectionRectangle.Height > 0 AndAlso selectionRectangle.Width > 0 Then
                    ZoomIt(selectionRectangle)
                    m_useAutoScroll = False
                Else
                    m_useAutoScroll = True
                End If
                ' Paints at once through CreateGraphics so that AutoScrollPosition is updated
                ' before it is stored in the history.
                OnPaint(New PaintEventArgs(CreateGraphics, ClientRectangle))
                If selectionRectangle.Height > 0 AndAlso selectionRectangle.Width > 0 Then
                    m_zoomHistory.Add(m_zoom, AutoScrollPosition)
                End If
                ' A zoom drag is a single action: the mode returns to Select, and listeners
                ' are told through ModeChanged.
                m_Mode = SelectionMode.Select
                RaiseEvent ModeChanged(Me, New ModeChangedEventArgs(m_Mode))
            End If
        End If

    End Sub
#End Region


#Region " OnMouseWheel "
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Any nonzero delta, however large, changes zoom by 0.001 through the Zoom setter,
        ' which raises Zooming and clamps. Example: 1.0 becomes 0.999 on a downward turn.
        If e.Delta <> 0 Then
            Dim i As Integer = Math.Abs(e.Delta \ 120)
            Dim d As Boolean = e.Delta < 0
            If d Then
                Zoom = CSng(Zoom - 0.001)
            Else
                Zoom = CSng(Zoom + 0.001)
            End If
            RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SurfaceZoomChanged, m_SelectedObject, String.Format("Zoom set to {0}", m_zoom), Nothing, m_zoom))
            Invalidate()
            ' Each wheel event adds its own history entry with the current scroll position.
            m_zoomHistory.Add(m_zoom, AutoScrollPosition)
        End If
    End Sub
#End Region

#Region " DrawingObjects "
    ' Get/set objects collection
    Public Property Objects() As GraphicObjects
        Get
            Return m_drawingObjects
        End Get
        Set(ByVal newObjects As GraphicObjects)
            m_drawingObjects = newObjects
        End Set
    End Property
#End Region

#Region " SelectedObjects "
    ''' <summary>
    ''' The setter replaces the whole selection. Passing Nothing clears it and raises no
    ''' SelectionChanging or SelectionsChanged. Otherwise SelectionChanging and StatusUpdate are
    ''' raised for each new object, then SelectionsChanged once.
    ''' </summary>
    Public Property SelectedObjects() As GraphicObjects
        Get
            Return m_selectedObjects
        End Get
        Set(ByVal newObjects As GraphicObjects)
            Dim go As GraphicObject

            ' unselect existing groups
            For Each go In m_selectedObjects
                go.Selected = False
            Next

            ' Selection changing
            m_selectedObjects.Clear()

            If newObjects IsNot Nothing Then

                ' Selection changing
                Dim newGo As GraphicObject
                For Each newGo In newObjects
                    ' Select the group
                    newGo.Selected = True
                    m_selectedObjects.Add(newGo)

                    RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(newGo))
                    If newGo Is Nothing Then
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, newGo, "No Object Selected", Nothing, 0.0!))
                    Else
                        RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, newGo, "Selected Object Changed", newGo.Position, 0.0!))
                    End If
                Next newGo

                RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
            End If

            Invalidate()
        End Set
    End Property
#End Region

#Region " SelectedObject "
    ''' <summary>
    ''' The getter returns the first selected object. The setter raises SelectionChanging before
    ''' the old selection is cleared. Nothing leaves the selection empty with a StatusUpdate and
    ''' no SelectionsChanged.
    ''' </summary>
    Public Property SelectedObject() As GraphicObject
        Get
            Return CType(m_selectedObjects.Item(0), GraphicObject)
        End Get
        Set(ByVal newObject As GraphicObject)
            ' Selection changing
            RaiseEvent SelectionChanging(Me, New SelectionChangingEventArgs(newObject))

            ' Unselect and remove all objects in the selectedObjects collection
            Dim go As GraphicObject
            For Each go In m_selectedObjects
                go.Selected = False
            Next
            m_selectedObjects.Clear()

            If newObject Is Nothing Then
                RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, newObject, "No Object Selected", Nothing, 0.0!))
            Else
                ' Set new object selected
                newObject.Selected = True

                ' Add to selected objects collection
                m_selectedObjects.Add(newObject)

                ' Notify of selection change
                RaiseEvent SelectionsChanged(Me, New SelectionsChangedEventArgs(m_selectedObjects))
                RaiseEvent StatusUpdate(Me, New StatusUpdateEventArgs(StatusUpdateType.SelectionChanged, newObject, "Selected Object Changed", newObject.Position, 0.0!))
            End If
            Invalidate()
        End Set
    End Property
#End Region

#Region " DeleteSelectedObject "
    ''' <summary>
    ''' Acts only when the object is in the drawing collection. It is removed, the selection is
    ''' cleared through the SelectedObject setter with its events, and the object is detached
    ''' from its Container.
    ''' </summary>
    Public Sub DeleteSelectedObject()
        Dim go As GraphicObject = SelectedObject
        If Not (go Is Nothing) Then

            ' Remove from collection and unselect
            If m_drawingObjects.Contains(go) Then
                m_drawingObjects.Remove(go)
                SelectedObject = Nothing
                go.Container = Nothing
                Invalidate()
            End If
        End If
    End Sub
#End Region

#Region " DeleteAllObjects "
    Public Sub DeleteAllObjects()
        DeleteAllObjects(True)
    End Sub

    ''' <summary>
    ''' Passing False lets callers make several changes and repaint once.
    ''' </summary>
    Public Sub DeleteAllObjects(ByVal invalidateDesignSurface As Boolean)
        ' Remove from collection and unselect
        m_drawingObjects.Clear()
        m_SelectedObject = Nothing
        If invalidateDesignSurface Then
            Invalidate()
        End If
    End Sub
#End Region

#Region " OnKeyDown "
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' OR-ing Control into keyData leaves it unchanged only when the Control flag is
        ' already present. Example: Ctrl+A sets bControlOn, plain A does not.
        If CInt(keyData) = (CInt(Keys.Control) Or CInt(keyData)) Then
            bControlOn = True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

#Region " OnKeyUp "
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        ' Any key release clears the flag, not only the Control key.
        bControlOn = False
        MyBase.OnKeyUp(e)
    End Sub
#End Region

#Region " AngleToPoint "
    ''' <summary>
    ''' Result is in degrees. Y grows downward, so positive angles turn clockwise on screen.
    ''' Example: origin (0,0), target (10,10) gives 45.
    ''' </summary>
    Private Function AngleToPoint(ByVal Origin As Point, ByVal Target As Point) As Single
        Target.X -= Origin.X
        Target.Y -= Origin.Y
        Dim angle As Single = CSng(Math.Atan2(Target.Y, Target.X) / (Math.PI / 180))
        Return angle
    End Function
#End Region

#Region " DesignSurface_KeyDown "
    Private Sub DesignSurface_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Delete
                ' Deletion happens only when the object allows it.
                If Not SelectedObject Is Nothing AndAlso SelectedObject.AllowDelete Then
                    DeleteSelectedObject()
                End If
                Exit Sub
        End Select
    End Sub
#End Region

#Region " FindObjectAtPoint "
    Public Function FindObjectAtPoint(ByVal pt As Point) As GraphicObject
        ' Passes the current zoom to the collection. The tag searches below delegate without
        ' it.
        Return m_drawingObjects.FindObjectAtPoint(m_zoom, pt)
    End Function
#End Region

#Region "FindAnyObjectWithTag"
    Public Function FindAnyObjectWithTag(ByVal tag As Object) As GraphicObject
        Return m_drawingObjects.FindAnyObjectWithTag(tag)
    End Function
#End Region

#Region "FindVisibleObjectWithTag"
    Public Function FindVisibleObjectWithTag(ByVal tag As Object) As GraphicObject
        Return m_drawingObjects.FindVisibleObjectWithTag(tag)
    End Function
#End Region

#Region " FindAnyObjectsWithTags "
    Public Function FindAnyObjectsWithTags(ByVal tags As Object()) As GraphicObjects
        Return m_drawingObjects.FindAnyObjectsWithTags(tags)
    End Function
#End Region

#Region " FindAnyobjectsWithTags "
    Public Function FindVisibleObjectsWithTags(ByVal tags As Object()) As GraphicObjects
        Return m_drawingObjects.FindVisibleObjectsWithTags(tags)
    End Function
#End Region

#Region " ZoomAll "
    ''' <summary>
    ''' Fits the whole page and records the result in the history with scroll (0,0).
    ''' </summary>
    Public Sub ZoomAll()
        ZoomIt(m_surfaceBounds)
        m_zoomHistory.Add(m_zoom, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Computes a height-fit and a width-fit scale and keeps the smaller. If the page at the
    ''' candidate scale would overflow the other direction, a scroll bar will appear, so its
    ''' size is subtracted. Example: control 801x601, bounds 1000x800: height-fit 600/800=0.75;
    ''' width-fit 800/1000=0.8 makes the page 640 high, so it is recomputed with the scroll-bar
    ''' margin and 0.75 wins.
    ''' </summary>
    Private Sub ZoomIt(ByVal bounds As Rectangle)
        Dim zoom1 As Double = ((CType(Height - 1, Double)) / bounds.Height)
        If m_surfaceBounds.Width * zoom1 > Me.Width Then
            Dim margin As Integer = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight + 1
            zoom1 = CType(Height - margin, Double) / bounds.Height
        End If
        Dim zoom2 As Double = (CType(Width - 1, Double) / bounds.Width)
        If (m_surfaceBounds.Height * zoom2) > Height Then
            Dim margin As Integer = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 1
            zoom2 = CType(Me.Width - margin, Double) / bounds.Width
        End If

        ' Set directly, bypassing the Zoom setter, so there is no 0.001 clamp and no Zooming
        ' event.
        m_zoom = CSng(Math.Min(zoom1, zoom2))

        Invalidate()
    End Sub
    ''' <summary>
    ''' Same test as FitToPage() but for any rectangle in drawing units.
    ''' </summary>
    Friend Function FitToPage(ByVal bounds As Rectangle) As Boolean
        bounds = ZoomRectangle(bounds)
        If bounds.Height < Me.Height And bounds.Width < Me.Width Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " ZoomToRectangle "
    ''' <summary>
    ''' rect is in drawing units. The history entry stores scroll (0,0).
    ''' </summary>
    Public Sub ZoomToRectangle(ByVal rect As Rectangle)
        ZoomIt(rect)
        m_zoomHistory.Add(m_zoom, New Point(0, 0))
    End Sub
#End Region

#Region " ZoomObject "
    ''' <summary>
    ''' Fits the bounds of the selected graphics to the control, scrolls to them and records the
    ''' result in the history. Does nothing without a selection.
    ''' </summary>
    Public Sub ZoomObject()
        If m_selectedObjects.Count = 0 Then Exit Sub
        Dim bounds As RectangleF = m_selectedObjects(0).ObjectBounds()
        For Each go As GraphicObject In m_selectedObjects
            bounds = RectangleF.Union(bounds, go.ObjectBounds())
        Next
        Dim rect As Rectangle = Rectangle.Round(bounds)
        ZoomIt(rect)
        ' As after a zoom rectangle: DrawGrid scrolls once to the bounds' corner, then the
        ' resulting scroll is stored with the zoom.
        m_nonAutoScrollPoint = rect.Location
        m_useAutoScroll = False
        OnPaint(New PaintEventArgs(CreateGraphics, ClientRectangle))
        m_zoomHistory.Add(m_zoom, AutoScrollPosition)
    End Sub
#End Region

#Region " ZoomHeight "
    Public Sub ZoomHeight()
        ' Gives the rectangle the control's aspect ratio so both fits in ZoomIt nearly agree
        ' and the page height fills the view. Example: control 800x400, page height 500 gives
        ' a 1000x500 rectangle and zoom about 0.798.
        Dim widthHeightRatio As Double = CType(Me.Width, Double) / CType(Me.Height, Double)
        Dim width As Integer = CType(m_surfaceBounds.Height * widthHeightRatio, Integer)
        ZoomIt(New Rectangle(0, 0, width, m_surfaceBounds.Height))
        m_zoomHistory.Add(m_zoom, New Point(0, 0))
    End Sub
#End Region

#Region " ZoomWidth "
    Public Sub ZoomWidth()
        ' Mirror of ZoomHeight: the rectangle takes the page width and the control's aspect
        ' ratio, so the page width fills the view.
        Dim heightWidthRatio As Double = CType(Me.Height, Double) / CType(Me.Width, Double)
        Dim height As Integer = CType(m_surfaceBounds.Width * heightWidthRatio, Integer)
        ZoomIt(New Rectangle(0, 0, m_surfaceBounds.Width, height))
        m_zoomHistory.Add(m_zoom, New Point(0, 0))
    End Sub
#End Region

#Region " Private Methods "

    'this is to reload an image if an item is removed this auto repaints the drgsuface to the surface graphics
    Friend Sub ForceRePaint()
        ' Runs OnPaint synchronously on a Graphics from CreateGraphics instead of waiting for
        ' the next paint message.
        OnPaint(New PaintEventArgs(CreateGraphics, ClientRectangle))
    End Sub
#End Region

#Region " Control Zoom History "
    Private Sub m_zoomHistory_PositionChanged(ByVal sender As Object, ByVal e As PositionChangedEventArgs) Handles m_zoomHistory.PositionChanged
        ' Re-raised with this control as sender so that listeners need not subscribe to the
        ' history object.
        RaiseEvent ZoomHistoryPositionChanged(Me, e)
    End Sub
#End Region

#Region "WnDProc"
    'if the mouse is hovering over the document then set the mouse focus as long as MouseFocus = True has been set on the control
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_MOUSEMOVE
                ' With MouseFocus set, hovering takes focus, so key presses such as Control
                ' reach this control without a click first.
                If m_MouseFocus = True Then
                    If Not Me.Focused Then
                        Me.Focus()
                    End If
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    Public Property MouseFocus() As Boolean
        Get
            Return m_MouseFocus
        End Get
        Set(ByVal Value As Boolean)
            m_MouseFocus = Value
        End Set

    End Property
#End Region

#Region " to DXF "

    ''' <summary>
    ''' Builds the whole file text in memory in this order: header, start of the entities
    ''' section, each drawing object's ToDXF in collection order, end of section, end of file.
    ''' StreamWriter creates or overwrites the file as UTF-8.
    ''' </summary>
    Public Sub toDXF(ByVal filename As String)
        Dim s As String = ""

        'this is the standard part
        s &= DXFExport.CreateHeader()
        s &= DXFExport.CreateEntities()

        'this is for the items to export
        Dim go As GraphicObject
        For Each go In m_drawingObjects

            s &= go.ToDXF()

        Next go
        ' Finish Entities Section
        s &= DXFExport.CreateEndSection()

        s &= DXFExport.CreateEndOfFile()

        'write the file
        Dim f As New System.IO.StreamWriter(filename)
        ' WriteLine adds a line break after the text, and Close flushes it to disk.
        f.WriteLine(s)
        f.Close()


    End Sub

#End Region

End Class

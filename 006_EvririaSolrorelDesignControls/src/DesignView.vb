''' <summary>
''' Wraps a DesignSurface (dsu) in a user control with a toolbar, and exposes the surface's
''' settings, lookups, deletion, zoom and export as pass-throughs that keep no state of their own.
''' Events from dsu are raised again unchanged, and some of them also update the toolbar: a
''' selection enables zoom-to-object, the zoom-history position enables back and forward, and the
''' mode keeps the zoom-to-window toggle in step. Toolbar clicks and the Ctrl+plus/minus shortcuts
''' both go through HandleToolbarClick, which changes dsu's zoom or mode and records zoom history.
''' Arrow and page keys move the selection, or scroll when nothing is selected. Buttons are found by
''' position, so the enum and every hard-coded index depend on the button order set in
''' InitializeComponent.
''' </summary>
<ComponentModel.ToolboxItem(True)> Public Class DesignView : Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These events are raised again with dsu's own sender, so handlers get the surface as sender,
    ''' not this control.
    ''' </summary>
    Public Event StatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)
    Public Event SelectionChanging(ByVal sender As Object, ByVal e As SelectionChangingEventArgs)
    Public Event SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs)
    Public Event HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs)

    ''' <summary>
    ''' The move events take their args ByRef, and the forwarding handlers pass that reference on,
    ''' so a handler that assigns a new args object hands it back to dsu's own RaiseEvent.
    ''' </summary>
    Public Event ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs)
    Public Event ObjectsMoved(ByVal sender As Object, ByRef e As ObjectsMovedEventArgs)
    Public Event MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs)
    ''' <summary>
    ''' Fed only from dsu.MouseDown, so the coordinates are in dsu's client space, not this
    ''' control's, and clicks on the toolbar do not raise it.
    ''' </summary>
    Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

    ''' <summary>
    ''' Values are positions in tbr.Buttons as added in InitializeComponent: separators sit at 1, 4
    ''' and 7, which is why the numbering jumps. Reordering the buttons breaks this enum and the
    ''' literal indices used in the Load, history, zoom and mode handlers.
    ''' </summary>
    Private Enum ToolBarButtons
        btnZoomToWindow

        btnZoomIn = 2
        btnZoomOut

        btnZoomToPage = 5
        btnZoomToObject

        btnZoomBack = 8
        btnZoomForward
    End Enum

    ''' <summary>
    ''' This property and the ones after it up to SelectedObject read and write dsu directly.
    ''' Because the constructor has already run InitializeComponent, they work before the control is
    ''' shown.
    ''' </summary>
    Public Overridable Property SurfaceVisible() As Boolean
        Get
            Return dsu.SurfaceVisible
        End Get
        Set(ByVal Value As Boolean)
            dsu.SurfaceVisible = Value
        End Set
    End Property

    Public Overridable Property SurfaceBounds() As Rectangle
        Get
            Return dsu.SurfaceBounds
        End Get
        Set(ByVal Value As Rectangle)
            dsu.SurfaceBounds = Value
        End Set
    End Property

    Public Property LeftMargin() As Integer
        Get
            Return dsu.LeftMargin
        End Get
        Set(ByVal Value As Integer)
            dsu.LeftMargin = Value
        End Set
    End Property

    Public Property RightMargin() As Integer
        Get
            Return dsu.RightMargin
        End Get
        Set(ByVal Value As Integer)
            dsu.RightMargin = Value
        End Set
    End Property

    Public Property TopMargin() As Integer
        Get
            Return dsu.TopMargin
        End Get
        Set(ByVal Value As Integer)
            dsu.TopMargin = Value
        End Set
    End Property

    Public Property BottomMargin() As Integer
        Get
            Return dsu.BottomMargin
        End Get
        Set(ByVal Value As Integer)
            dsu.BottomMargin = Value
        End Set
    End Property

    Public Property Zoom() As Single
        Get
            Return dsu.Zoom
        End Get
        Set(ByVal Value As Single)
            dsu.Zoom = Value
        End Set
    End Property

    Public Overridable ReadOnly Property DrawingObjects() As GraphicObjects
        Get
            Return dsu.DrawingObjects
        End Get
    End Property

    Public Overridable Property ShowGrid() As Boolean
        Get
            Return dsu.ShowGrid
        End Get
        Set(ByVal Value As Boolean)
            dsu.ShowGrid = Value
        End Set
    End Property

    Public Overridable Property GridColor() As Color
        Get
            Return dsu.GridColor
        End Get
        Set(ByVal Value As Color)
            dsu.GridColor = Value
        End Set
    End Property

    Public Overridable Property NonPrintingAreaColor() As Color
        Get
            Return dsu.NonPrintingAreaColor
        End Get
        Set(ByVal Value As Color)
            dsu.NonPrintingAreaColor = Value
        End Set
    End Property

    Public Overridable Property GridLineWidth() As Integer
        Get
            Return dsu.GridLineWidth
        End Get
        Set(ByVal Value As Integer)
            dsu.GridLineWidth = Value
        End Set
    End Property

    Public Overridable Property GridSize() As Single
        Get
            Return dsu.GridSize
        End Get
        Set(ByVal Value As Single)
            dsu.GridSize = Value
        End Set
    End Property

    Public Property Objects() As GraphicObjects
        Get
            Return dsu.Objects
        End Get
        Set(ByVal Value As GraphicObjects)
            dsu.Objects = Value
        End Set
    End Property

    Public Property SelectedObjects() As GraphicObjects
        Get
            Return dsu.SelectedObjects
        End Get
        Set(ByVal Value As GraphicObjects)
            dsu.SelectedObjects = Value
        End Set
    End Property

    Public Property SelectedObject() As GraphicObject
        Get
            Return dsu.SelectedObject
        End Get
        Set(ByVal Value As GraphicObject)
            dsu.SelectedObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at Top to match the toolbar's initial place, so assigning Top first is a no-op and
    ''' leaves tbr untouched.
    ''' </summary>
    Private m_toolBar As DockStyle = DockStyle.Top

    Public Property Toolbar() As DockStyle
        Get
            Return m_toolBar
        End Get
        Set(ByVal Value As DockStyle)
            ' Changes are applied only when the value differs. None just hides tbr and keeps its
            ' previous Dock, so switching back to the same edge later shows it there again.
            If Not Value = m_toolBar Then
                m_toolBar = Value
                With tbr
                    Select Case m_toolBar
                        Case DockStyle.None
                            .Visible = False
                        Case Else
                            .Dock = m_toolBar
                            .Visible = True
                    End Select
                End With
                ' Refresh repaints at once, so the surface is redrawn in the space the toolbar
                ' freed or took.
                Refresh()
            End If
        End Set
    End Property

    Public ReadOnly Property ToolbarControl() As ToolBar
        Get
            Return tbr
        End Get
    End Property

    Public Function FindAnyObjectWithTag(ByVal tag As Object) As GraphicObject
        Return dsu.FindAnyObjectWithTag(tag)
    End Function

    Public Function FindVisibleObjectWithTag(ByVal tag As Object) As GraphicObject
        Return dsu.FindVisibleObjectWithTag(tag)
    End Function

    Public Function FindAnyObjectsWithTags(ByVal tags() As Object) As GraphicObjects
        Return dsu.FindAnyObjectsWithTags(tags)
    End Function

    Public Function FindVisibleObjectsWithTags(ByVal tags() As Object) As GraphicObjects
        Return dsu.FindVisibleObjectsWithTags(tags)
    End Function

    Public Sub DeleteSelectedObject()
        dsu.DeleteSelectedObject()
    End Sub

    Public Sub DeleteAllObjects()
        ' This overload always invalidates the surface, so deleted objects disappear on the next
        ' paint.
        dsu.DeleteAllObjects(True)
    End Sub

    Public Sub DeleteAllObjects(ByVal invalidateDesignSurface As Boolean)
        dsu.DeleteAllObjects(invalidateDesignSurface)
    End Sub

    Public Sub InvalidateDesignSurface()
        dsu.Invalidate()
    End Sub

    Public Sub ZoomAll()
        dsu.ZoomAll()
    End Sub

    Public Sub ZoomToRectangle(ByVal rect As Rectangle)
        dsu.ZoomToRectangle(rect)
    End Sub

    Public Sub ZoomHeight()
        dsu.ZoomHeight()
    End Sub

    Public Sub ZoomWidth()
        dsu.ZoomWidth()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub dsu_StatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Handles dsu.StatusUpdate
        RaiseEvent StatusUpdate(sender, e)
    End Sub

    Private Sub dsu_SelectionChanging(ByVal sender As Object, ByVal e As SelectionChangingEventArgs) Handles dsu.SelectionChanging
        RaiseEvent SelectionChanging(sender, e)
    End Sub

    Private Sub dsu_SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs) Handles dsu.SelectionsChanged
        ' Zoom-to-object has nothing to target without a selection. The designer starts it
        ' disabled, and this is the only place that turns it back on. The button is updated before
        ' the event is forwarded, so handlers see the current toolbar state.
        If e.SelectedObjects.Count = 0 Then
            tbr.Buttons(CInt(ToolBarButtons.btnZoomToObject)).Enabled = False
        Else
            tbr.Buttons(CInt(ToolBarButtons.btnZoomToObject)).Enabled = True
        End If
        RaiseEvent SelectionsChanged(sender, e)
    End Sub

    Private Sub dsu_HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs) Handles dsu.HighlightChanged
        RaiseEvent HighlightChanged(sender, e)
    End Sub

    Private Sub dsu_ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs) Handles dsu.ObjectMoving
        RaiseEvent ObjectMoving(sender, e)
    End Sub

    Private Sub dsu_ObjectsMoved(ByVal sender As Object, ByRef e As ObjectsMovedEventArgs) Handles dsu.ObjectsMoved
        RaiseEvent ObjectsMoved(sender, e)
    End Sub

    Private Sub dsu_MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs) Handles dsu.MoveComplete
        RaiseEvent MoveComplete(sender, e)
    End Sub

    Private Sub dsu_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dsu.MouseDown
        RaiseEvent MouseDown(sender, e)
    End Sub

    'Rasied for arbitrary keys - should be used for processesing shortcuts, although if
    'a control on the form has focus then the key whuch give focus will not fire this
    'so easier to user MouseFocus in designsurface?
    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Returning True marks the key as handled, so it never reaches the focused child control,
        ' and all other keys go to the base. Oemplus is the key that also carries '=', so holding
        ' Shift adds Keys.Shift to keyData and this case no longer matches.
        Select Case keyData
            Case Keys.Control + Keys.OemMinus
                ' Shortcuts go through the same routine as the toolbar, so they also add
                ' zoom-history entries.
                HandleToolbarClick(ToolBarButtons.btnZoomOut)
                Return True
            Case Keys.Control + Keys.Oemplus
                HandleToolbarClick(ToolBarButtons.btnZoomIn)
                Return True

            Case Keys.Right
                ' With a selection, arrows move objects by one unit through dsu.MoveObjects.
                ' Otherwise they scroll one pixel.
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(1, 0)
                Else
                    ' AutoScrollPosition reads back negative but is set with positive offsets,
                    ' hence the negation. Scrolled 100 right, X reads -100, and 0 - (-100 - 1) =
                    ' 101 moves one pixel further right. Left gives 0 - (-100 + 1) = 99.
                    dsu.AutoScrollPosition = New Point(0 - (dsu.AutoScrollPosition.X - 1), 0 - dsu.AutoScrollPosition.Y)
                End If
                Return True
            Case Keys.Left
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(-1, 0)
                Else
                    dsu.AutoScrollPosition = New Point(0 - (dsu.AutoScrollPosition.X + 1), 0 - dsu.AutoScrollPosition.Y)
                End If
                Return True
            Case Keys.Up
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(0, -1)
                Else
                    dsu.AutoScrollPosition = New Point(0 - dsu.AutoScrollPosition.X, 0 - (dsu.AutoScrollPosition.Y + 1))
                End If
                Return True
            Case Keys.Down
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(0, 1)
                Else
                    dsu.AutoScrollPosition = New Point(0 - dsu.AutoScrollPosition.X, 0 - (dsu.AutoScrollPosition.Y - 1))
                End If
                Return True
            ' With a selection, the page keys move objects five units instead of one. Without one
            ' they scroll nearly a screen.
            Case Keys.PageDown
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(0, 5)
                Else
                    ' Uses this control's client height, which includes the toolbar. With Y
                    ' reading -100 and height 206: 0 - (-100 - 201) = 301, so the view moves down
                    ' 201 pixels, leaving 5 pixels of overlap.
                    dsu.AutoScrollPosition = New Point(0 - dsu.AutoScrollPosition.X, 0 - (dsu.AutoScrollPosition.Y - (Me.ClientRectangle.Height - 5)))
                End If
                Return True
            Case Keys.PageUp
                If dsu.SelectedObjects.Count <> 0 Then
                    dsu.MoveObjects(0, -5)
                Else
                    dsu.AutoScrollPosition = New Point(0 - dsu.AutoScrollPosition.X, 0 - (dsu.AutoScrollPosition.Y + (Me.ClientRectangle.Height - 5)))
                End If
                Return True
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
    End Function

    Private Sub tbr_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles tbr.ButtonClick
        ' The clicked button's position is cast straight to the enum. An index with no named
        ' member matches no case in HandleToolbarClick and does nothing.
        HandleToolbarClick(CType(tbr.Buttons.IndexOf(e.Button), ToolBarButtons))
    End Sub

    Private Sub DesignView_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'Reset Tool tips as these are lost by the Designer.

        tbr.Buttons(0).ToolTipText = "Zoom to Window"
        ' These indices are the ToolBarButtons values, written as literals. Tooltips are set at
        ' load time and not in the designer.
        tbr.Buttons(2).ToolTipText = "Zoom In (Ctrl++)"
        tbr.Buttons(3).ToolTipText = "Zoom Out (Ctrl+-)"
        tbr.Buttons(5).ToolTipText = "Zoom to Page"
        tbr.Buttons(6).ToolTipText = "Zoom to Selected Object(s)"
        tbr.Buttons(8).ToolTipText = "Back to Previous Zoom"
        tbr.Buttons(9).ToolTipText = "Forward to Next Zoom"
    End Sub

    Private Sub dsu_ZoomHistoryPositionChanged(ByVal sender As System.Object, ByVal e As GenesisIT.ComponentModel.PositionChangedEventArgs) Handles dsu.ZoomHistoryPositionChanged
        ' Example with three history entries: position 2 allows only back, position 0 allows only
        ' forward, and position 1 allows both. A single entry at 0 disables both. An empty history
        ' reporting 0 fails the first three tests and enables both.
        If e.NewPosition = dsu.ZoomHistory.Count - 1 AndAlso e.NewPosition <> 0 Then
            tbr.Buttons(9).Enabled = False 'Last Item cannot go forward anymore
            tbr.Buttons(8).Enabled = True
        ElseIf e.NewPosition = dsu.ZoomHistory.Count - 1 AndAlso e.NewPosition = 0 Then
            tbr.Buttons(9).Enabled = False
            tbr.Buttons(8).Enabled = False
        ElseIf e.NewPosition = 0 AndAlso dsu.ZoomHistory.Count > 0 Then
            tbr.Buttons(9).Enabled = True
            tbr.Buttons(8).Enabled = False
        Else
            tbr.Buttons(9).Enabled = True
            tbr.Buttons(8).Enabled = True
        End If
        'Invalidate display (if not already invalidated)
        dsu.Invalidate()
    End Sub

    Private Sub dsu_Zooming(ByVal sender As System.Object, ByVal e As Evriria.Solrorel.Design.Controls.ZoomingEventArgs) Handles dsu.Zooming
        If Not tbr Is Nothing Then
            'If tbr isn't nothing then check the zoom level and, at the lowest level, disable the zoom out button
            If e.ZoomLevel = 0.001F Then
                tbr.Buttons(3).Enabled = False
            ElseIf tbr.Buttons.Count >= 3 Then
                tbr.Buttons(3).Enabled = True
            End If
        End If
    End Sub

    Private Sub dsu_ModeChanged(ByVal sender As System.Object, ByVal e As Evriria.Solrorel.Design.Controls.ModeChangedEventArgs) Handles dsu.ModeChanged
        ' Keeps the toggle in step when the mode is changed on dsu directly. Any mode other than
        ' Select shows the button pushed.
        If e.Mode = Evriria.Solrorel.Design.Controls.DesignSurface.SelectionMode.Select Then
            tbr.Buttons(0).Pushed = False
        Else
            tbr.Buttons(0).Pushed = True
        End If
    End Sub

    Private Sub HandleToolbarClick(ByVal e As ToolBarButtons)
        Select Case e
            Case ToolBarButtons.btnZoomToWindow
                ' A toggle button's Pushed state has already flipped when ButtonClick fires, so
                ' Pushed here is the new state.
                If tbr.Buttons(0).Pushed Then
                    dsu.Mode = Evriria.Solrorel.Design.Controls.DesignSurface.SelectionMode.Zoom
                Else
                    dsu.Mode = Evriria.Solrorel.Design.Controls.DesignSurface.SelectionMode.Select
                End If
            Case ToolBarButtons.btnZoomToPage
                dsu.ZoomAll()

            Case ToolBarButtons.btnZoomIn
                With dsu
                    ' Each step changes the zoom by 0.001, for example 0.5 to 0.501. The new level
                    ' and the current scroll position are then added to the history, which raises
                    ' the position change that updates back and forward.
                    .Zoom += 0.001F
                    dsu.Invalidate()
                    .ZoomHistory.Add(.Zoom, .AutoScrollPosition)
                End With
            Case ToolBarButtons.btnZoomOut
                With dsu
                    .Zoom -= 0.001F
                    dsu.Invalidate()
                    .ZoomHistory.Add(.Zoom, .AutoScrollPosition)
                End With
            Case ToolBarButtons.btnZoomToObject
                ' ZoomObject works on dsu's current selection. The button is enabled only while
                ' that selection is non-empty.
                dsu.ZoomObject()
            Case ToolBarButtons.btnZoomBack
                With dsu
                    ' Nothing changes when MovePrevious fails at the first entry. On success, the
                    ' stored level is applied, UseZoomHistory is set and the surface is repainted.
                    ' Unlike zoom in and out, no new history entry is added here.
                    If .ZoomHistory.MovePrevious Then
                        .Zoom = .ZoomHistory.ZoomLevel
                        .UseZoomHistory = True
                        .Invalidate()
                    End If
                End With
            Case ToolBarButtons.btnZoomForward
                With dsu
                    ' Same as back, but moves forward and does nothing past the last entry.
                    If .ZoomHistory.MoveNext Then
                        .Zoom = .ZoomHistory.ZoomLevel
                        .UseZoomHistory = True
                        .Invalidate()
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Export and DrawToGraphics pass everything to dsu. This control adds no drawing of its own.
    ''' </summary>
    Public Function ExportAsImage() As Image
        Return dsu.ExportAsImage
    End Function

    Public Sub DrawToGraphics(ByRef g As Graphics)
        dsu.DrawToGraphics(g)
    End Sub

    Public Property MouseFocus() As Boolean
        Get
            Return dsu.MouseFocus
        End Get
        Set(ByVal Value As Boolean)
            dsu.MouseFocus = Value
        End Set
    End Property

    Public Function toDXF(ByVal filename As String) As String
        ' The file name goes to dsu.toDXF unchanged.
        dsu.toDXF(filename)
    End Function
End Class

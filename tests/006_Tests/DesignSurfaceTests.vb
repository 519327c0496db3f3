Imports System.IO
Imports System.Reflection
Imports Evriria.Drawing

''' <summary>
''' The design surface as 004's views use it: graphics drawn at a zoom, zoom steps kept in the
''' history, selection and highlighting by mouse, dragging, DXF export, and each graphic kind
''' drawing itself where its bounds say.
''' </summary>
Public Class DesignSurfaceTests

    ''' <summary>
    ''' A 400 x 300 surface showing a page of the same size at zoom 1, whose mouse events a test
    ''' raises as Windows would.
    ''' </summary>
    Private Class TestSurface
        Inherits DesignSurface

        Public Sub New()
            ' The client area and the page bounds are the same 400 by 300, so at zoom 1 with no
            ' scrolling the client points the tests pass to Hover and Drag are also page points; a
            ' press at (30, 30), for example, lands inside a rectangle placed at (10, 10) with
            ' size 50 by 50.
            Size = New Size(400, 300)
            SurfaceBounds = New Rectangle(0, 0, 400, 300)
            SurfaceVisible = True
            ' CreateControl creates the control's handle without placing it on a shown form, which
            ' the tests never do.
            CreateControl()
        End Sub

        Public Sub Hover(ByVal x As Integer, ByVal y As Integer)
            ' No button and no clicks, so the surface sees a plain pointer move; the highlight
            ' test relies on this reaching its hover handling.
            OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
        End Sub

        ''' <summary>
        ''' Hover, press at the first point, move through the others with the button down,
        ''' release at the last.
        ''' </summary>
        Public Sub Drag(ByVal ParamArray points As Point())
            ' The pointer is moved to the press point first, as Windows would send a move before a
            ' press.
            Hover(points(0).X, points(0).Y)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, points(0).X, points(0).Y, 0))
            ' With a single point the loop makes no moves and the button comes up where it went
            ' down, which is how the tests click; with three points the pointer passes through the
            ' middle one with the button held.
            For i As Integer = 1 To points.Length - 1
                OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, points(i).X, points(i).Y, 0))
            Next
            ' For a single point this is the press point itself.
            Dim last As Point = points(points.Length - 1)
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, last.X, last.Y, 0))
        End Sub

        Public Sub PressKey(ByVal keyData As Keys)
            OnKeyDown(New KeyEventArgs(keyData))
        End Sub

        Public Function CommandKey(ByVal keyData As Keys) As Boolean
            ' The Message is left empty and only keyData carries the key; the Boolean answer tells
            ' whether the surface treated the key as handled.
            Return ProcessCmdKey(New Message(), keyData)
        End Function
    End Class

    ''' <summary>
    ''' A design view whose keys and toolbar buttons a test can press.
    ''' </summary>
    Private Class TestView
        Inherits DesignView

        Public Function Key(ByVal keyData As Keys) As Boolean
            ' The view's own ProcessCmdKey, so keys go through the view and not the inner surface;
            ' the tests expect True for the arrow, page and Ctrl+Plus/Minus keys.
            Return ProcessCmdKey(New Message(), keyData)
        End Function

        Public Sub ClickButton(ByVal index As Integer)
            ' ToolBar.OnButtonClick is protected, so reflection invokes it with event arguments
            ' naming the button at index, raising ButtonClick as a real click would; in the zoom
            ' test button 8 steps back through the zoom history and button 9 steps forward.
            GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ToolbarControl, New Object() {New ToolBarButtonClickEventArgs(ToolbarControl.Buttons(index))})
        End Sub

        Public ReadOnly Property Surface As DesignSurface
            Get
                ' The inner surface is reached through the non-public property named dsu; if that
                ' property is absent GetProperty returns Nothing and the call throws a
                ' NullReferenceException.
                Return CType(GetType(DesignView).GetProperty("dsu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Me), DesignSurface)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A design view 400 by 331 pixels, its tool bar included, showing a page of the given bounds.
    ''' </summary>
    Private Shared Function ShownView(ByVal surfaceBounds As Rectangle) As TestView
        ' The height includes the tool bar, so the part left for the page is shorter than 331 by
        ' the tool bar's height; the ZoomAll check in the zoom test works from that remainder.
        Dim view As New TestView With {.Size = New Size(400, 331)}
        view.CreateControl()
        view.SurfaceBounds = surfaceBounds
        view.SurfaceVisible = True
        Return view
    End Function

    Private Shared Sub Paint(ByVal surface As DesignSurface, ByVal g As Graphics)
        ' OnPaint is protected on Control, so it is invoked by reflection; Invoke dispatches to
        ' the surface's override, and the drawing goes to the given Graphics with the client
        ' rectangle as the clip rectangle.
        GetType(Control).GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surface, New Object() {New PaintEventArgs(g, surface.ClientRectangle)})
    End Sub

    ''' <summary>
    ''' Read by RefuseMove each time the surface raises ObjectMoving: False for the first drag in
    ''' the move test, True for the second.
    ''' </summary>
    Private _refuseMoves As Boolean

    Private Sub RefuseMove(ByVal sender As Object, ByRef e As ObjectMovingEventArgs)
        ' Setting the drag point to where the object already is makes the move a move to its own
        ' position, so the object stays put while the flag is set.
        If _refuseMoves Then e.DragPoint = e.SelectedObject.Position
    End Sub

    <Fact>
    Public Sub DrawsAtAZoomAndStepsBackAndForwardThroughTheZoomHistory()
        Using view As TestView = ShownView(New Rectangle(0, 0, 1000, 800))
            ' A black fill makes the rectangle's pixels opaque in the exported image.
            view.DrawingObjects.Add(New RectangleGraphic(New Point(100, 100), New Size(200, 100)) With {.DefaultFillBrush = Brushes.Black})

            view.Zoom = 0.5F
            ' At zoom 0.5 the rectangle from (100, 100) to (300, 200) is drawn from (50, 50) to
            ' (150, 100), so (100, 75) lies inside it and (160, 75) lies past its right edge,
            ' where the export has alpha 0.
            Using image As Bitmap = CType(view.ExportAsImage(), Bitmap)
                Assert.Equal(255, image.GetPixel(100, 75).A)
                Assert.Equal(0, image.GetPixel(160, 75).A)
            End Using

            view.ZoomAll()
            Dim fit As Single = view.Zoom
            ' The fit is the height left below the tool bar, less one pixel, divided by the page
            ' height of 800, compared to four decimal places.
            Assert.Equal((view.ClientSize.Height - view.ToolbarControl.Height - 1) / 800.0F, fit, 4)
            ' Each Ctrl+Plus and Ctrl+Minus is a zoom step: two in and one out, the last one
            ' leaving the zoom below zoomedIn.
            Assert.True(view.Key(Keys.Control Or Keys.Oemplus))
            Assert.True(view.Key(Keys.Control Or Keys.Oemplus))
            Dim zoomedIn As Single = view.Zoom
            Assert.True(view.Key(Keys.Control Or Keys.OemMinus))
            Assert.True(view.Zoom < zoomedIn)

            ' The first step back undoes the zoom out and returns to zoomedIn; after the later
            ' steps back the zoom is the fit again and button 8 is disabled, so the history holds
            ' no step before the fit.
            view.ClickButton(8)
            Assert.Equal(zoomedIn, view.Zoom)
            view.ClickButton(8)
            view.ClickButton(8)
            view.ClickButton(8)
            Assert.Equal(fit, view.Zoom)
            Assert.False(view.ToolbarControl.Buttons(8).Enabled)
            view.ClickButton(9)
            Assert.Equal(fit + 0.001F, view.Zoom)

            ' A step back to a zoom kept while scrolled scrolls back there.
            view.Zoom = 1
            ' At zoom 1 the 1000 by 800 page is taller than the surface, so PageDown scrolls down,
            ' which AutoScrollPosition reports as a negative Y.
            Assert.True(view.Key(Keys.PageDown))
            Dim scrolled As Point = view.Surface.AutoScrollPosition
            Assert.True(scrolled.Y < 0)
            ' The zoom in is taken while scrolled; PageUp and the zoom out then move away from
            ' that state, and the step back returns to it.
            Assert.True(view.Key(Keys.Control Or Keys.Oemplus))
            Assert.True(view.Key(Keys.PageUp))
            Assert.True(view.Key(Keys.Control Or Keys.OemMinus))
            view.ClickButton(8)
            ' The surface is painted into a bitmap before the scroll position is read, and the
            ' test expects the scroll kept with that zoom step to be in place by then.
            Using image As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(image)
                Paint(view.Surface, g)
            End Using
            Assert.Equal(scrolled, view.Surface.AutoScrollPosition)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowAndPageKeysMoveTheSelectionTheWayTheyPoint()
        Using view As TestView = ShownView(New Rectangle(0, 0, 400, 300))
            Dim a As New RectangleGraphic(New Point(100, 100), New Size(20, 20)) With {.AllowMove = True}
            view.DrawingObjects.Add(a)
            view.SelectedObject = a
            ' Down and PageDown together move the rectangle 6 down from y 100, and PageUp moves it
            ' 5 back up to 101, so each key moves the selection the way it points.
            Assert.True(view.Key(Keys.Down))
            Assert.True(view.Key(Keys.PageDown))
            Assert.Equal(New Point(100, 106), a.Position)
            Assert.True(view.Key(Keys.PageUp))
            Assert.Equal(New Point(100, 101), a.Position)
        End Using
    End Sub

    ''' <summary>
    ''' A shortcut of the surface's menu is handled once, and the surface says so.
    ''' </summary>
    <Fact>
    Public Sub AMenuShortcutIsReportedHandled()
        Using surface As New TestSurface
            Dim runs As Integer = 0
            ' One menu item with the Ctrl+K shortcut; its click handler counts runs, so the test
            ' sees both that the surface answers True and that the item ran exactly once.
            surface.ContextMenu = New ContextMenu({New MenuItem("Zoom all", Sub() runs += 1, Shortcut.CtrlK)})
            Assert.True(surface.CommandKey(Keys.Control Or Keys.K))
            Assert.Equal(1, runs)
        End Using
    End Sub

    <Fact>
    Public Sub SelectsByClickAndRubberBandAndHighlightsOnHover()
        Using surface As New TestSurface
            Dim a As New RectangleGraphic(New Point(10, 10), New Size(50, 50)) With {.AllowHighlight = True}
            Dim b As New RectangleGraphic(New Point(200, 100), New Size(50, 50))
            surface.DrawingObjects.Add(a)
            surface.DrawingObjects.Add(b)
            Dim highlights As New List(Of GraphicObject)
            Dim selections As New List(Of GraphicObject())
            AddHandler surface.HighlightChanged, Sub(s, e) highlights.Add(e.HighlightedObject)
            AddHandler surface.SelectionsChanged, Sub(s, e) selections.Add(e.SelectedObjects.ToArray())

            ' a allows highlighting, so hovering inside it highlights it.
            surface.Hover(30, 30)
            Assert.True(a.Highlighted)
            ' Hovering over empty space reports Nothing, and hovering over b reports b, yet
            ' b.Highlighted stays False because b does not set AllowHighlight.
            surface.Hover(150, 150)
            surface.Hover(220, 120)
            Assert.Equal(New GraphicObject() {a, Nothing, b}, highlights)
            Assert.False(a.Highlighted)
            Assert.False(b.Highlighted)

            ' A single-point drag is a click inside a, which selects it.
            surface.Drag(New Point(30, 30))
            Assert.Same(a, surface.SelectedObject)
            Assert.True(a.Selected)

            ' The band from (150, 50) to (300, 200) encloses b, which spans (200, 100) to (250,
            ' 150), but not a, which ends at (60, 60); the selection is replaced by b alone and a
            ' is deselected.
            surface.Drag(New Point(150, 50), New Point(290, 190), New Point(300, 200))
            Assert.Equal(New GraphicObject() {b}, surface.SelectedObjects)
            Assert.False(a.Selected)
            Assert.True(b.Selected)
            Assert.Equal(New GraphicObject() {b}, selections.Last())
        End Using
    End Sub

    <Fact>
    Public Sub MovesWhereTheMovingEventAllowsAndReportsTheMoveComplete()
        Using surface As New TestSurface
            Dim a As New RectangleGraphic(New Point(10, 10), New Size(50, 50)) With {.AllowMove = True}
            surface.DrawingObjects.Add(a)
            Dim completed As New List(Of GraphicObject)
            AddHandler surface.ObjectMoving, AddressOf RefuseMove
            ' The handler takes e ByRef to match the MoveComplete delegate's signature.
            AddHandler surface.MoveComplete, Sub(s As Object, ByRef e As MoveCompleteEventArgs) completed.Add(e.SelectedObjects(0))

            ' The pointer goes from (30, 30) to (60, 40), a move of 30 across and 10 down, so a
            ' goes from (10, 10) to (40, 20).
            surface.Drag(New Point(30, 30), New Point(45, 35), New Point(60, 40))
            Assert.Equal(New Point(40, 20), a.Position)
            Assert.Equal(New GraphicObject() {a}, completed)

            ' With the flag set, RefuseMove holds the drag point at a's position, so the second
            ' drag leaves a where it was.
            _refuseMoves = True
            surface.Drag(New Point(60, 40), New Point(90, 90))
            Assert.Equal(New Point(40, 20), a.Position)
        End Using
    End Sub

    <Fact>
    Public Sub DeletesTheSelectedObjectAndOnTheDeleteKeyOnlyOneThatAllowsIt()
        Using surface As New TestSurface
            Dim a As New RectangleGraphic(New Point(10, 10), New Size(50, 50))
            Dim b As New RectangleGraphic(New Point(200, 100), New Size(50, 50)) With {.AllowDelete = True}
            surface.DrawingObjects.Add(a)
            surface.DrawingObjects.Add(b)

            surface.SelectedObject = a
            ' a does not set AllowDelete, so the Delete key leaves it in place, while
            ' DeleteSelectedObject removes it regardless and clears the selection.
            surface.PressKey(Keys.Delete)
            Assert.True(surface.DrawingObjects.Contains(a))
            surface.DeleteSelectedObject()
            Assert.False(surface.DrawingObjects.Contains(a))
            Assert.Null(surface.SelectedObject)

            surface.SelectedObject = b
            ' b sets AllowDelete, so the Delete key removes it and the list is left empty.
            surface.PressKey(Keys.Delete)
            Assert.Equal(0, surface.DrawingObjects.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Painted as on screen, under the paint's clip, a purlin of the plan at a zoom shows where
    ''' it lies.
    ''' </summary>
    <Fact>
    Public Sub PaintsThePlanAtAZoomUnderThePaintsClip()
        Using surface As New TestSurface, image As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(image)
            surface.SurfaceBounds = New Rectangle(0, 0, 8000, 6000)
            ' At zoom 0.05 the 8000 by 6000 page becomes 400 by 300 pixels, so the purlin from
            ' (1000, 3000) to (7000, 3000) lies from x 50 to 350 near y 150, its 65 mm flange only
            ' about 3 pixels wide.
            surface.Zoom = 0.05F
            surface.DrawingObjects.Add(New PurlinPlanGraphic(New Point3DR(1000, 3000, 0), New Point3DR(7000, 3000, 0)) With {.FlangeWidth_mm = 65})
            ' The clip matches the client rectangle, as on an on-screen paint.
            g.SetClip(surface.ClientRectangle)
            Paint(surface, g)
            ' Rows 148 to 152 at x 200 allow for the purlin's few pixels of width.
            Assert.True(Enumerable.Range(148, 5).Any(Function(y) image.GetPixel(200, y).GetBrightness() < 0.5F))
        End Using
    End Sub

    ''' <summary>
    ''' A zoom window zooms to the rectangle dragged and scrolls to it; a click that drags out no
    ''' rectangle keeps the zoom.
    ''' </summary>
    <Fact>
    Public Sub ZoomWindowZoomsAndScrollsToTheRectangle()
        Using surface As New TestSurface
            surface.Mode = DesignSurface.SelectionMode.Zoom
            ' A press and release at the same point drags out no rectangle.
            surface.Drag(New Point(200, 150), New Point(200, 150))
            Assert.Equal(1.0F, surface.Zoom)
            surface.Mode = DesignSurface.SelectionMode.Zoom
            ' The window from (200, 150) to (300, 225) is 100 by 75, a quarter of the 400 by 300
            ' surface both ways, so the zoom rises above 3, and the scroll puts the window's
            ' corner (200, 150), zoomed, at the client origin.
            surface.Drag(New Point(200, 150), New Point(250, 180), New Point(300, 225))
            Assert.True(surface.Zoom > 3)
            Assert.Equal(New Point(-CInt(200 * surface.Zoom), -CInt(150 * surface.Zoom)), surface.AutoScrollPosition)
        End Using
    End Sub

    <Fact>
    Public Sub WritesTheGraphicsAsADxfDrawing()
        Using surface As New TestSurface
            Dim purlin As New PurlinPlanGraphic(New Point3DR(0, 100, 0), New Point3DR(6000, 100, 0))
            With purlin
                .FlangeWidth_mm = 65
                ' The DXF coordinates are set from the plan coordinates.
                .StartCoordinatesForDXF_mm = .StartCoordinates_mm
                .EndCoordinatesForDXF_mm = .EndCoordinates_mm
                .ViewPurlinLabelsAndKey = True
                .MultibeamSectionKey = "P265/220"
            End With
            surface.DrawingObjects.Add(purlin)
            surface.DrawingObjects.Add(New RectangleGraphic(New Point(0, 0), New Size(10, 10)))

            Dim fileName As String = Path.GetTempFileName()
            surface.toDXF(fileName)
            Dim lines As String() = File.ReadAllLines(fileName)
            File.Delete(fileName)

            ' A DXF file is a run of line pairs, a group code then a value; picking the value
            ' after each group code 0 gives the order of section markers, entities and the end of
            ' file.
            Dim entities As String() = Enumerable.Range(0, lines.Length \ 2).Where(Function(i) lines(2 * i) = "0").Select(Function(i) lines(2 * i + 1)).ToArray()
            Assert.Equal(New String() {"SECTION", "ENDSEC", "SECTION", "LINE", "LINE", "LINE", "LINE", "TEXT", "ENDSEC", "EOF"}, entities)
            Assert.Equal(New String() {"0", "SECTION", "2", "HEADER"}, lines.Take(4))
            ' Three lines after the first ENDSEC come "2" and "ENTITIES", after the "0" and
            ' "SECTION" that open the second section.
            Assert.Equal(New String() {"2", "ENTITIES"}, lines.Skip(Array.IndexOf(lines, "ENDSEC") + 3).Take(2))
            ' The rectangle's far side lies the flange width to the left of the purlin's direction.
            Assert.Contains("165", lines)
            Assert.Contains("P265/220", lines)
        End Using
    End Sub

    Public Shared Iterator Function GraphicKinds() As IEnumerable(Of Object())
        Dim font As New Font("Arial", 20)
        Dim square As New Polygon2DF(New PointF(0, 0), New PointF(400, 0), New PointF(400, 300), New PointF(0, 300))
        Dim table As New DataSet
        table.Tables.Add().Columns.Add("Span", GetType(Double))
        table.Tables(0).Rows.Add(6.5)
        ' A 20 by 20 red bitmap saved as PNG into memory gives the image graphic something opaque
        ' to draw.
        Dim png As New MemoryStream
        Using red As New Bitmap(20, 20)
            Graphics.FromImage(red).Clear(Color.Red)
            red.Save(png, Imaging.ImageFormat.Png)
        End Using
        ' The stream is rewound so ImageGraphic reads the PNG from its start.
        png.Position = 0
        Dim origin As New Point3DR(1000, 2000, 0)
        Dim along As New Point3DR(7000, 2000, 0)
        Dim up As New Point3DR(1000, -2000, 0)

        Yield New Object() {"Rectangle", New RectangleGraphic(New Point(10, 20), New Size(100, 50))}
        Yield New Object() {"Ellipse", New EllipseGraphic(New Point(10, 20), New Size(100, 50))}
        Yield New Object() {"Line", New LineGraphic(New Point(10, 20), New Point(110, 60)) With {.DefaultDrawPen = New Pen(Color.Black, 6)}}
        Yield New Object() {"Text", New TextGraphic(New Point(0, 0), "Roof", font, Color.Black) With {.AutoSize = False, .Size = New Size(100, 40)}}
        Yield New Object() {"Image", New ImageGraphic(png)}
        Yield New Object() {"Table", New TableGraphic(New Point(0, 0), New Size(3000, 1200)) With {.DataSet = table, .RowHeight = 400}}
        Yield New Object() {"Polygon", New PolygonGraphic(origin, square)}
        Yield New Object() {"Overlay", New OverlayGraphic(origin, square)}
        Yield New Object() {"SnowDriftPlan", New SnowDriftPlanGraphic(origin, square, 1)}
        Yield New Object() {"FrameDimension", New FrameDimensionGraphic("3000 mm", font, Color.Black, 0, 0, 1000, 3000, 0)}
        Yield New Object() {"BayDimension", New BayDimensionGraphic("6000 mm", font, Color.Black, New SizeF(300, 50), 1000, 6000, 0, 0, 0)}
        Yield New Object() {"PurlinPlan", New PurlinPlanGraphic(origin, along) With {.FlangeWidth_mm = 65}}
        Yield New Object() {"RailPlan", New RailPlanGraphic(origin, along, 200, 65, 100, 1.6, 15, 18, 5, 3.5, 5, 3.5, 8, 50)}
        Yield New Object() {"PurlinElevation", New PurlinElevationGraphic(origin, origin, 265, 65, 132.5, 1.9, 15, 18, 5, 3.5, 5, 3.5, 8, 53, True, False, False, "", False)}
        Yield New Object() {"Multichannel", New MultichannelGraphic(New Point(0, 0), 150, 65, 1.4, 18, 4, 2.6)}
        Yield New Object() {"UniversalBeamPlan", New UniversalBeamPlanGraphic(origin, along, 398, 141.8, 8.6, 6.4, 10.2)}
        Yield New Object() {"UniversalBeamElevation", New UniversalBeamElevationGraphic(origin, origin, 398, 141.8, 8.6, 6.4, 10.2)}
        Yield New Object() {"UniversalBeamAcross", New UniversalBeamAcrossGraphic(origin, along, 398, 141.8, 8.6, 6.4, 10.2, 20, 20, 0, 0)}
        Yield New Object() {"UniversalColumnAcross", New UniversalColumnAcrossGraphic(origin, up, 203.2, 203.6, 11, 7.2, 10.2, 90)}
        Yield New Object() {"UniversalColumnAlong", New UniversalColumnAlongGraphic(origin, up, 203.2, 203.6, 11, 7.2, 10.2, 0)}
        Yield New Object() {"UniversalColumnPlan", New UniversalColumnPlanGraphic(origin, origin, 203.2, 203.6, 11, 7.2, 10.2, 30)}
        Yield New Object() {"EavesBeamElevation", New EavesBeamElevationGraphic(New Point(0, 0), 170, 1.6, 100, 20, 120, 20, 150, 60, 40, 5, 3.4, 0, 8, 60, 20)}
        Yield New Object() {"EavesBeamPlan", New EavesBeamPlanGraphic(origin, up, 170, 1.6, 100, 20, 120, 20, 150, 60, 40, 5, 3.4, 0, 8, 60, 20)}
    End Function

    ''' <summary>
    ''' Draws the graphic with its bounds scaled to 100 pixels at (20, 20), finds the drawn pixel
    ''' nearest the middle of the bounds, and hit-tests the drawing point under it and a point
    ''' beyond the bounds.
    ''' </summary>
    <Theory, MemberData(NameOf(GraphicKinds))>
    Public Sub EachGraphicDrawsWithinItsBoundsAndIsHitThere(ByVal kind As String, ByVal graphic As GraphicObject)
        Dim bounds As RectangleF = graphic.ObjectBounds()
        ' The longer side of the bounds is scaled to 100 pixels, leaving a 20 pixel margin in the
        ' 140 by 140 bitmap.
        Dim scale As Single = 100 / Math.Max(bounds.Width, bounds.Height)
        Using image As New Bitmap(140, 140), g As Graphics = Graphics.FromImage(image)
            ' The transforms prepend, so a page point p is drawn at 20 plus scale times (p minus
            ' the bounds' corner); with a scale of 1 and bounds starting at X 10, page X 10 lands
            ' on pixel X 20.
            g.TranslateTransform(20, 20)
            g.ScaleTransform(scale, scale)
            g.TranslateTransform(-bounds.X, -bounds.Y)
            graphic.Draw(g)

            Dim middle As New PointF(20 + bounds.Width * scale / 2, 20 + bounds.Height * scale / 2)
            Dim nearest As PointF? = Nothing
            For x As Integer = 20 To CInt(20 + bounds.Width * scale)
                For y As Integer = 20 To CInt(20 + bounds.Height * scale)
                    ' Squared distances are compared, so no square root is needed; the first
                    ' opaque pixel starts the search and closer ones replace it.
                    If image.GetPixel(x, y).A > 0 AndAlso (nearest Is Nothing OrElse (x - middle.X) ^ 2 + (y - middle.Y) ^ 2 < (nearest.Value.X - middle.X) ^ 2 + (nearest.Value.Y - middle.Y) ^ 2) Then nearest = New PointF(x, y)
                Next
            Next
            Assert.True(nearest.HasValue, kind & " drew nothing within its bounds")
            ' The pixel's centre is mapped back through the transforms: less the 20 pixel margin,
            ' divided by the scale, plus the bounds' corner, then rounded to a whole page point.
            Dim hit As New Point(CInt((nearest.Value.X + 0.5F - 20) / scale + bounds.X), CInt((nearest.Value.Y + 0.5F - 20) / scale + bounds.Y))
            Assert.True(graphic.HitTest(scale, hit), kind & " missed at " & hit.ToString())
            ' A point one bounds' width and height beyond the bottom-right corner lies well
            ' outside the graphic, so no hit is expected there.
            Assert.False(graphic.HitTest(scale, Point.Round(New PointF(bounds.Right + bounds.Width, bounds.Bottom + bounds.Height))), kind)
        End Using
    End Sub


    <Fact>
    Public Sub ALineDrawsInTheWidthAndColourItIsMadeWith()
        Using image As New Bitmap(120, 40), g As Graphics = Graphics.FromImage(image)
            ' A pen 8 pixels wide along y 20 covers y 16 to 24, so the pixel at (60, 23) lies
            ' inside the line and is expected fully red.
            Dim line As New LineGraphic(New Point(10, 20), New Point(110, 20), 8, Color.Red)
            line.Draw(g)
            Assert.Equal(Color.Red.ToArgb(), image.GetPixel(60, 23).ToArgb())
        End Using
    End Sub
End Class

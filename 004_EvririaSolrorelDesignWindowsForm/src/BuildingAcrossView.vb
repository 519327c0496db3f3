Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
Imports Evriria.Solrorel.Design.Links.Fastrak

''' <summary>
''' Form that rebuilds its drawing from scratch on every SetupDesignView call. It takes one
''' reference member from the selection, sizes the dsu surface from the model extents, and adds
''' a graphic for every member on the same Y plane or joined end to end to a hip raker. It then
''' highlights the selection. Each graphic carries its model object in Tag, and that link is
''' what lets the selection be found again among the drawn objects.
''' </summary>
Public Class BuildingAcrossView

#Region "Fields and Properties"
    ''' <summary>
    ''' Section catalogue fetched once in the constructor. Its column, beam and multibeam tables
    ''' are indexed by section name. Throughout this class a Nothing result counts as a miss,
    ''' which sends a column or rafter lookup on to the other table.
    ''' </summary>
    Private _sections As Evriria.Solrorel.Sections.Sections

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The base constructor and InitializeComponent run before the catalogue is fetched. Every
    ''' drawing method reads _sections, so it must be assigned before SetupDesignView is first
    ''' called.
    ''' </summary>
    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Transfer shared objects
        _sections = Evriria.Solrorel.Sections.Sections.SharedInstance()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Only the first selected object chooses the reference member, but the whole array is
    ''' passed on later for highlighting. If that first object is Nothing, or its case leaves
    ''' the ID empty, the surface is cleared and hidden. The ID stays empty for a rafter,
    ''' canopy, rail, eaves beam, a purlin carried by a rafter, or any type not listed.
    ''' </summary>
    Public Overrides Sub SetupDesignView(ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, _
        ByVal selectedObjects As Object())
        ' Stays empty unless a case below fills it. The empty string is the only signal used
        ' further down to hide the view instead of drawing.
        Dim selectedMemberId As String = ""
        ' Only hip rakers and jack rafters give a real plan angle. Members that lead to the
        ' same-Y search set 0, because the angle is read only on the connection path, where
        ' other hip rakers must equal it exactly.
        Dim selectedMemberPlanAngle_degrees As Double
        ' The plan start point is used either as the Y plane to draw (same-Y path) or as one
        ' of the two joints the connection flood starts from.
        Dim selectedMemberStart_xy As Point2DR
        Dim selectedMemberEnd_xy As Point2DR
        ' True only for a hip raker, selected directly or as the support of a selected purlin,
        ' and it chooses the connection flood over the same-Y search. A jack rafter leaves it
        ' False, so only the Y of its start point decides what is drawn.
        Dim selectedMemberIsConnected As Boolean = False
        ' Checks the array is non-empty before indexing and the first element is not Nothing
        ' before calling GetType on it. Without these checks an empty selection would throw
        ' instead of hiding the view.
        If Not selectedObjects Is Nothing AndAlso selectedObjects.Length <> 0 AndAlso Not selectedObjects(0) Is Nothing Then
            ' Dispatch compares the full runtime type name as a string. A derived type with
            ' its own name falls through every case and hides the view, just as an unknown
            ' type does.
            Select Case selectedObjects(0).GetType.ToString
                ' A column sets plan angle 0 and reads its plan start and end from its
                ' millimetre coordinates. Because the flag stays False, the view shows every
                ' member with an end on the column's start Y.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Column"
                    Dim column As Evriria.Solrorel.Design.Links.Fastrak.Column = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Column)
                    selectedMemberId = column.MemberId
                    selectedMemberPlanAngle_degrees = 0
                    selectedMemberStart_xy = column.StartCoordinates_mm.ToPoint2DR
                    selectedMemberEnd_xy = column.EndCoordinates_mm.ToPoint2DR
                    column = Nothing
                ' Leaving the Select here keeps the ID empty, so a selected rafter hides the
                ' view.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                    Exit Select
                ' A gable post is handled exactly like a column: its start Y fixes the plane
                ' that is drawn.
                Case "Evriria.Solrorel.Design.Links.Fastrak.GablePost"
                    Dim gablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.GablePost)
                    selectedMemberId = gablePost.MemberId
                    selectedMemberPlanAngle_degrees = 0
                    selectedMemberStart_xy = gablePost.StartCoordinates_mm.ToPoint2DR
                    selectedMemberEnd_xy = gablePost.EndCoordinates_mm.ToPoint2DR
                    gablePost = Nothing
                ' A parapet is read the same way as a column and a gable post, through the
                ' local declared on the next line. Its start Y again fixes the plane.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Parapet"
                    Dim gablePost As Evriria.Solrorel.Design.Links.Fastrak.Parapet = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Parapet)
                    selectedMemberId = gablePost.MemberId
                    selectedMemberPlanAngle_degrees = 0
                    selectedMemberStart_xy = gablePost.StartCoordinates_mm.ToPoint2DR
                    selectedMemberEnd_xy = gablePost.EndCoordinates_mm.ToPoint2DR
                    gablePost = Nothing
                ' A canopy leaves the ID empty, so the view is hidden.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Canopy"
                    Exit Select
                ' The flag is set before the cast, so a selected hip raker always takes the
                ' connection path. Its own plan angle becomes the filter: only hip rakers with
                ' exactly that angle are drawn and followed.
                Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                    selectedMemberIsConnected = True
                    Dim hipRaker As Evriria.Solrorel.Design.Links.Fastrak.HipRaker = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.HipRaker)
                    selectedMemberId = hipRaker.MemberId
                    selectedMemberPlanAngle_degrees = hipRaker.PlanAngle_degrees
                    selectedMemberStart_xy = hipRaker.StartCoordinates_mm.ToPoint2DR
                    selectedMemberEnd_xy = hipRaker.EndCoordinates_mm.ToPoint2DR
                    hipRaker = Nothing
                ' A jack rafter supplies its plan angle, but the flag stays False. The drawing
                ' therefore depends only on the Y of its start point, not on which members
                ' touch it.
                Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                    Dim jackRafter As Evriria.Solrorel.Design.Links.Fastrak.JackRafter = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.JackRafter)
                    selectedMemberId = jackRafter.MemberId
                    selectedMemberPlanAngle_degrees = jackRafter.PlanAngle_degrees
                    selectedMemberStart_xy = jackRafter.StartCoordinates_mm.ToPoint2DR
                    selectedMemberEnd_xy = jackRafter.EndCoordinates_mm.ToPoint2DR
                    jackRafter = Nothing
                ' A purlin defines no plane of its own. The member two levels up its Parent
                ' chain is taken as the reference instead, so the view shows the frame that
                ' carries the purlin. The purlin's graphic is tagged with the purlin, so it
                ' can still be highlighted if that frame's purlins get drawn.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Purlin"
                    Dim purlin As Evriria.Solrorel.Design.Links.Fastrak.Purlin = CType(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Purlin)
                    Dim supportFrame As Object = purlin.Parent.Parent.ParentMember
                    ' The support is dispatched by type name as before. A rafter support, or
                    ' any type not listed, leaves the ID empty and hides the view.
                    Select Case supportFrame.GetType.ToString
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                            Exit Select
                        ' A hip raker support behaves exactly as a directly selected hip
                        ' raker: the connection flood runs from its ends with its plan angle.
                        Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                            selectedMemberIsConnected = True
                            Dim hipRaker As Evriria.Solrorel.Design.Links.Fastrak.HipRaker = CType(supportFrame, Evriria.Solrorel.Design.Links.Fastrak.HipRaker)
                            selectedMemberId = hipRaker.MemberId
                            selectedMemberPlanAngle_degrees = hipRaker.PlanAngle_degrees
                            selectedMemberStart_xy = hipRaker.StartCoordinates_mm.ToPoint2DR
                            selectedMemberEnd_xy = hipRaker.EndCoordinates_mm.ToPoint2DR
                            hipRaker = Nothing
                        ' A jack rafter support leads to the same-Y search from the jack
                        ' rafter's start point, as when the jack rafter itself is selected.
                        Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                            Dim jackRafter As Evriria.Solrorel.Design.Links.Fastrak.JackRafter = CType(supportFrame, Evriria.Solrorel.Design.Links.Fastrak.JackRafter)
                            selectedMemberId = jackRafter.MemberId
                            selectedMemberPlanAngle_degrees = jackRafter.PlanAngle_degrees
                            selectedMemberStart_xy = jackRafter.StartCoordinates_mm.ToPoint2DR
                            selectedMemberEnd_xy = jackRafter.EndCoordinates_mm.ToPoint2DR
                            jackRafter = Nothing
                    End Select
                ' A rail leaves the ID empty, so the view is hidden.
                Case "Evriria.Solrorel.Design.Links.Fastrak.Rail"
                    Exit Select
                ' This case has no statements, so an eaves beam also leaves the ID empty and
                ' hides the view.
                Case "Evriria.Solrorel.Design.Links.Fastrak.EavesBeam"
            End Select
        End If

        'Add the objects
        dsu.DeleteAllObjects(False)
        ' DeleteAllObjects has already run just above, so this branch leaves an empty, hidden
        ' surface with its toolbar undocked rather than the previous drawing. Callers can pass
        ' any selection without clearing the view first.
        If selectedMemberId.Length = 0 Then
            With dsu
                .SurfaceVisible = False
                .Toolbar = DockStyle.None
            End With
        Else

            'Set transform details to pick up once
            With portalTransfer
                ' The margins must be set before any graphic is created, because
                ' ToPointOnDesignView reads LeftMargin, TopMargin and SurfaceBounds.Height on
                ' every call. The left margin moves the smallest model X to 250: with
                ' MinimumXCoordinate_mm = -1000 it is 250 + 1000 = 1250. CInt rounds to the
                ' nearest whole number, with halves going to the even one.
                dsu.LeftMargin = 250 - CInt(.MinimumXCoordinate_mm)
                ' Same rule for Z: a MinimumZCoordinate_mm of 0 gives a top margin of 250. The
                ' surface bounds set next add 500 to each extent, which leaves 250 on both
                ' sides of the model.
                dsu.TopMargin = 250 - CInt(.MinimumZCoordinate_mm)

                'Resize the surface
                dsu.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 500 + CInt(.MaximumXCoordinate_mm - .MinimumXCoordinate_mm), _
                    500 + CInt(.MaximumZCoordinate_mm - .MinimumZCoordinate_mm))
            End With

            'Get surface bounds details once
            '------------------------------
            With dsu
                ' This is the height just assigned: 500 plus the Z extent. For example, Z from
                ' 0 to 8000 gives 8500. It is read once here and handed down to the Add
                ' methods.
                Dim viewHeight As Double = .SurfaceBounds.Height
                Dim leftMargin As Double = .LeftMargin
                Dim bottomMargin As Double = .BottomMargin
                Dim topMargin As Double = .TopMargin
                ' For a hip raker the members are found by joint coincidence. Otherwise only
                ' the selected start Y is used: every column, gable post, parapet and jack
                ' rafter with either end on that Y is drawn.
                If selectedMemberIsConnected Then
                    'Add support detail using connections
                    Dim connectedObjectsWithSelectedAngle As New ArrayList
                    ' The ID list starts empty, so on the first pass the selected hip raker
                    ' matches by its own end points and is drawn along with everything joined
                    ' to it. The returned list is not kept; only the graphics added to dsu
                    ' matter.
                    AddConnectedObjectsWithSelectedAngle(connectedObjectsWithSelectedAngle, _
                        selectedMemberPlanAngle_degrees, selectedMemberStart_xy, selectedMemberEnd_xy, portalTransfer, _
                        viewHeight, leftMargin, topMargin)
                Else
                    'Add support detail on same Y plane
                    AddObjectsWithSelectedY(selectedMemberStart_xy.Y, portalTransfer, viewHeight, leftMargin, topMargin)
                End If

            End With


            ' Must run after all graphics exist. FindVisibleObjectsWithTags matches the
            ' selection against the graphics' Tag values, so a selected object that was not
            ' drawn above cannot be highlighted.
            With dsu

                'Highlight selected item
                .SelectedObjects = .FindVisibleObjectsWithTags(selectedObjects)

                'Set Views variables
                .Toolbar = DockStyle.Left
                ' Zoom and visibility are set last, after the graphics and the highlighted
                ' selection are in place. The toolbar is docked only on this drawn path.
                .ZoomHeight()
                .SurfaceVisible = True

            End With

        End If

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Searches columns, then gable posts, for a member whose start point equals (x_mm, y_mm)
    ''' exactly. The cutback it returns is half that member's flange width or depth. The first
    ''' match wins and ends the search. With no match, both ByRef arguments keep whatever the
    ''' caller passed in.
    ''' </summary>
    Private Sub ConnectionDetailsAtXY(ByVal x_mm As Double, ByVal y_mm As Double, _
        ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, ByRef connectionCutback_mm As Double, _
        ByRef connectionAngle_degrees As Double)

        'Loop thru columns for start coordinates
        For Each column As Evriria.Solrorel.Design.Links.Fastrak.Column In portalTransfer.FrameGeometry.ColumnList
            ' Only start coordinates are compared, so a member whose end alone lies on the
            ' point is not found.
            With column
                ' Exact Double equality is required. A start point that differs by any
                ' rounding amount is treated as having no column.
                If .StartCoordinates_mm.x = x_mm And .StartCoordinates_mm.y = y_mm Then
                    ' The column table is tried first and the beam table second. The section
                    ' name must exist in one of them, or the With block below has no section
                    ' to read.
                    Dim sectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                        _sections.UniversalColumnSections(.SectionName)
                    If sectionUC Is Nothing Then
                        'Default to UB
                        Dim sectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                            _sections.UniversalBeamSections(.SectionName)
                        With sectionUB
                            ' Orientation decides which dimension lies across the joint. 0,
                            ' 180 or 360 give Mod 180 = 0 and half the flange width, e.g. 254
                            ' wide gives 127. 90 or 270 give 90 and half the section depth,
                            ' e.g. 300 deep gives 150. Any other angle, such as 45, also takes
                            ' the depth.
                            If column.ColumnOrientation_Degrees Mod 180 = 0 Then
                                ' Column angle is 0, 180, 360
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            Else
                                ' Column angle is 90, 270
                                connectionCutback_mm = .SectionDepth_mm / 2
                            End If
                        End With
                        ' Returning here stops the search at the first matching column, so
                        ' gable posts are never examined once a column starts at the point.
                        Return
                    Else
                        'Found column section
                        With sectionUC
                            If column.ColumnOrientation_Degrees Mod 180 = 0 Then
                                ' Column angle is 0, 180, 360
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            Else
                                ' Column angle is 90, 270
                                connectionCutback_mm = .SectionDepth_mm / 2
                            End If
                        End With
                        Return
                    End If
                End If
            End With
        Next

        'Loop for gable posts
        For Each gablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost In portalTransfer.FrameGeometry.GablePostList
            ' Gable posts are reached only when no column starts at the point. They use the
            ' same table order and the same orientation rule.
            With gablePost
                If .StartCoordinates_mm.x = x_mm And .StartCoordinates_mm.y = y_mm Then
                    Dim sectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                        _sections.UniversalColumnSections(.SectionName)
                    If sectionUC Is Nothing Then
                        'Default to UB
                        Dim sectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                            _sections.UniversalBeamSections(.SectionName)
                        With sectionUB
                            If gablePost.ColumnOrientation_Degrees Mod 180 = 0 Then
                                ' Column angle is 0, 180, 360
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            Else
                                ' Column angle is 90, 270
                                connectionCutback_mm = .SectionDepth_mm / 2
                            End If
                        End With
                        Return
                    Else
                        'Found column section
                        With sectionUC
                            If gablePost.ColumnOrientation_Degrees Mod 180 = 0 Then
                                ' Column angle is 0, 180, 360
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            Else
                                ' Column angle is 90, 270
                                connectionCutback_mm = .SectionDepth_mm / 2
                            End If
                        End With
                        Return
                    End If
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Uses the same search order as ConnectionDetailsAtXY, columns first and then gable posts,
    ''' matching start points only. It returns the section name and orientation so the caller
    ''' can work out the cutback itself. found is cleared first, but sectionName and
    ''' columnOrientation_degrees are written only on a match, so callers must read them only
    ''' when found is True.
    ''' </summary>
    Private Sub ColumnOrGablePostDetailsAtXY(ByVal x_mm As Double, ByVal y_mm As Double, _
        ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, ByRef found As Boolean, _
        ByRef sectionName As String, ByRef columnOrientation_degrees As Double)
        ' Cleared up front, so a caller's earlier True never survives a lookup that finds
        ' nothing.
        found = False
        For Each column As Evriria.Solrorel.Design.Links.Fastrak.Column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' The comparison is exact on x and y, and height is ignored. A column starting
                ' at the same plan point as a rafter end counts, whatever its Z.
                If .StartCoordinates_mm.x = x_mm And .StartCoordinates_mm.y = y_mm Then
                    sectionName = .SectionName
                    columnOrientation_degrees = .ColumnOrientation_Degrees
                    found = True
                    ' Return keeps the first column found, so a later column or gable post at
                    ' the same point cannot replace it.
                    Return
                End If
            End With
        Next
        ' Parapets are not searched. A rafter whose end sits on a parapet's start point gets
        ' no cutback at that end.
        For Each gablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost In portalTransfer.FrameGeometry.GablePostList
            With gablePost
                If .StartCoordinates_mm.x = x_mm And .StartCoordinates_mm.y = y_mm Then
                    sectionName = .SectionName
                    columnOrientation_degrees = .ColumnOrientation_Degrees
                    found = True
                    Return
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Draws every column, gable post, parapet and jack rafter whose start or end Y exactly
    ''' equals y_mm, each tagged with its model object. Jack rafters also bring along the
    ''' purlins they carry. Members are added in list order, columns first, so DrawingObjects
    ''' holds them in that sequence.
    ''' </summary>
    Private Sub AddObjectsWithSelectedY(ByVal y_mm As Double, _
        ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, _
        ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double)

        'Loop thru columns for start coordinates
        Dim sectionUB As Evriria.Solrorel.Sections.UniversalBeamSection
        ' These working variables are shared by all four loops. Each one is reassigned before
        ' it is read for a member, so no value carries over from one member to the next.
        Dim sectionUC As Evriria.Solrorel.Sections.UniversalColumnSection
        Dim graphic As Evriria.Solrorel.Design.Controls.GraphicObject
        Dim graphicUB As Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic
        Dim graphicUC As Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic
        For Each column As Evriria.Solrorel.Design.Links.Fastrak.Column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' Either end on the plane is enough. A member with just one end on the
                ' selected Y is included and drawn in full with both of its ends.
                If .StartCoordinates_mm.y = y_mm Or .EndCoordinates_mm.y = y_mm Then
                    'Section is found so add graphic
                    sectionUC = _sections.UniversalColumnSections(column.SectionName)
                    If sectionUC Is Nothing Then
                        'Default to UB
                        sectionUB = _sections.UniversalBeamSections(column.SectionName)
                        With sectionUB
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(column.StartCoordinates_mm), _
                                ToPointOnDesignView(column.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    Else
                        'Found column section
                        With sectionUC
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(column.StartCoordinates_mm), _
                                ToPointOnDesignView(column.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    End If
                    ' The Tag ties the graphic back to the model column. SetupDesignView
                    ' relies on it to highlight the selection, and a column drawn without it
                    ' could not be selected.
                    graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                    graphic.Tag = CType(column, Object)
                    dsu.DrawingObjects.Add(graphic)
                End If
            End With
        Next

        'Loop thru gable posts
        For Each gablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost In portalTransfer.FrameGeometry.GablePostList
            With gablePost
                ' Gable posts follow the same Y test, table order and column graphic as
                ' columns, and are tagged with the gable post.
                If .StartCoordinates_mm.y = y_mm Or .EndCoordinates_mm.y = y_mm Then
                    'Section is found so add graphic
                    sectionUC = _sections.UniversalColumnSections(gablePost.SectionName)
                    If sectionUC Is Nothing Then
                        'Default to UB
                        sectionUB = _sections.UniversalBeamSections(gablePost.SectionName)
                        With sectionUB
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(gablePost.StartCoordinates_mm), _
                                ToPointOnDesignView(gablePost.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    Else
                        'Found column section
                        With sectionUC
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(gablePost.StartCoordinates_mm), _
                                ToPointOnDesignView(gablePost.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    End If
                    graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                    graphic.Tag = CType(gablePost, Object)
                    dsu.DrawingObjects.Add(graphic)
                End If
            End With
        Next

        'Loop thru parapets for end coordinates
        For Each parapet As Evriria.Solrorel.Design.Links.Fastrak.Parapet In portalTransfer.FrameGeometry.ParapetList
            With parapet
                ' Parapets use the same Y test and column graphic, and are tagged with the
                ' parapet itself.
                If .StartCoordinates_mm.y = y_mm Or .EndCoordinates_mm.y = y_mm Then
                    'Section is found so add graphic
                    sectionUC = _sections.UniversalColumnSections(parapet.SectionName)
                    If sectionUC Is Nothing Then
                        'Default to UB
                        sectionUB = _sections.UniversalBeamSections(parapet.SectionName)
                        With sectionUB
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(parapet.StartCoordinates_mm), _
                                ToPointOnDesignView(parapet.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    Else
                        'Found column section
                        With sectionUC
                            graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                ToPointOnDesignView(parapet.StartCoordinates_mm), _
                                ToPointOnDesignView(parapet.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    End If
                    graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                    graphic.Tag = CType(parapet, Object)
                    dsu.DrawingObjects.Add(graphic)
                End If
            End With
        Next

        'Loop thru Jack Rafters for start and end coordinates
        For Each jackRafter As Evriria.Solrorel.Design.Links.Fastrak.JackRafter In portalTransfer.FrameGeometry.JackRafterList
            With jackRafter
                ' Jack rafters are found by the same start-or-end Y test. Each one also gets
                ' cutbacks from the columns or gable posts at its ends.
                If .StartCoordinates_mm.y = y_mm Or .EndCoordinates_mm.y = y_mm Then
                    'Found support
                    sectionUB = _sections.UniversalBeamSections(jackRafter.SectionName)
                    If sectionUB Is Nothing Then
                        'Default to UC
                        sectionUC = _sections.UniversalColumnSections(jackRafter.SectionName)
                        With sectionUC
                            ' start cutback calculation
                            Dim startCutback_mm As Double = 0
                            Dim connectionAngle_degrees As Double
                            Dim startColumnFound As Boolean
                            Dim startColumnSectionName As String
                            ' Looks for a column or gable post starting at the rafter's start
                            ' point. If none is found, the start cutback stays 0 and the
                            ' graphic runs to the full start point.
                            ColumnOrGablePostDetailsAtXY(jackRafter.StartCoordinates_mm.x, jackRafter.StartCoordinates_mm.y, portalTransfer, _
                                startColumnFound, startColumnSectionName, connectionAngle_degrees)
                            If startColumnFound Then
                                Dim startColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                    _sections.UniversalColumnSections(startColumnSectionName)
                                If startColumnSectionUC Is Nothing Then
                                    Dim startColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                        _sections.UniversalBeamSections(startColumnSectionName)
                                    With startColumnSectionUB
                                        ' The supporting column's orientation picks the
                                        ' dimension. At 0 the cutback is half its flange
                                        ' width, e.g. 203 wide gives 101.5. At 90 it is half
                                        ' its depth.
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            startCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            startCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                Else
                                    'Found column section
                                    With startColumnSectionUC
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            startCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            startCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                End If
                            End If
                            ' end cutback calculation
                            Dim endCutback_mm As Double = 0
                            Dim endColumnFound As Boolean
                            Dim endColumnSectionName As String
                            ' The same angle variable serves the end lookup. It is read only
                            ' when endColumnFound is True, which is right after this call has
                            ' written it.
                            ColumnOrGablePostDetailsAtXY(jackRafter.EndCoordinates_mm.x, jackRafter.EndCoordinates_mm.y, portalTransfer, _
                                endColumnFound, endColumnSectionName, connectionAngle_degrees)
                            If endColumnFound Then
                                Dim endColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                    _sections.UniversalColumnSections(endColumnSectionName)
                                If endColumnSectionUC Is Nothing Then
                                    Dim endColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                        _sections.UniversalBeamSections(endColumnSectionName)
                                    With endColumnSectionUB
                                        ' Same rule at the end joint. A column at 270 gives
                                        ' 270 Mod 180 = 90, so the cutback is half its section
                                        ' depth.
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            endCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            endCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                Else
                                    'Found column section
                                    With endColumnSectionUC
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            endCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            endCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                End If
                            End If
                            ' The rafter's own section gives the profile, and the two cutbacks
                            ' come from the supporting members. Both end points go through
                            ' ToPointOnDesignView with the margins set earlier.
                            graphicUB = New Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic( _
                                ToPointOnDesignView(jackRafter.StartCoordinates_mm), _
                                ToPointOnDesignView(jackRafter.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, 666, 666)
                        End With
                    Else
                        'Found beam section
                        With sectionUB
                            ' start cutback calculation
                            Dim startCutback_mm As Double = 0
                            Dim connectionAngle_degrees As Double
                            Dim startColumnFound As Boolean
                            Dim startColumnSectionName As String
                            ' Same start-end cutback sequence as the column-table branch
                            ' above. Only the section table that supplied the rafter's profile
                            ' differs.
                            ColumnOrGablePostDetailsAtXY(jackRafter.StartCoordinates_mm.x, jackRafter.StartCoordinates_mm.y, portalTransfer, _
                                startColumnFound, startColumnSectionName, connectionAngle_degrees)
                            If startColumnFound Then
                                Dim startColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                    _sections.UniversalColumnSections(startColumnSectionName)
                                If startColumnSectionUC Is Nothing Then
                                    Dim startColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                        _sections.UniversalBeamSections(startColumnSectionName)
                                    With startColumnSectionUB
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            startCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            startCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                Else
                                    'Found column section
                                    With startColumnSectionUC
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            startCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            startCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                End If
                            End If
                            ' end cutback calculation
                            Dim endCutback_mm As Double = 0
                            Dim endColumnFound As Boolean
                            Dim endColumnSectionName As String
                            ColumnOrGablePostDetailsAtXY(jackRafter.EndCoordinates_mm.x, jackRafter.EndCoordinates_mm.y, portalTransfer, _
                                endColumnFound, endColumnSectionName, connectionAngle_degrees)
                            If endColumnFound Then
                                Dim endColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                    _sections.UniversalColumnSections(endColumnSectionName)
                                If endColumnSectionUC Is Nothing Then
                                    Dim endColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                        _sections.UniversalBeamSections(endColumnSectionName)
                                    With endColumnSectionUB
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            endCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            endCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                Else
                                    'Found column section
                                    With endColumnSectionUC
                                        If connectionAngle_degrees Mod 180 = 0 Then
                                            ' Column angle is 0, 180, 360
                                            endCutback_mm = .FlangeWidth_mm / 2
                                        Else
                                            ' Column angle is 90, 270
                                            endCutback_mm = .SectionDepth_mm / 2
                                        End If
                                    End With
                                End If
                            End If
                            graphicUB = New Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic( _
                                ToPointOnDesignView(jackRafter.StartCoordinates_mm), _
                                ToPointOnDesignView(jackRafter.EndCoordinates_mm), _
                                .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, 666, 666)
                        End With
                    End If
                    ' The graphic is tagged with the jack rafter, so a selected jack rafter is
                    ' found among the drawn objects.
                    graphic = CType(graphicUB, Evriria.Solrorel.Design.Controls.GraphicObject)
                    graphic.Tag = CType(jackRafter, Object)
                    dsu.DrawingObjects.Add(graphic)
                    ' Purlins are added right after their jack rafter, so each rafter's
                    ' purlins follow it in DrawingObjects. Columns, gable posts and parapets
                    ' bring no purlins here.
                    AddSupportedPurlins(jackRafter.MemberId, portalTransfer, viewHeight, leftMargin, bottomMargin)
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Depth-first flood over members joined end to end in plan. Any column, gable post,
    ''' parapet or hip raker with an end exactly at the support's start or end (x, y) is drawn,
    ''' tagged, recorded by MemberId, and then becomes the new support. Hip rakers must also
    ''' match the selected plan angle exactly. Example: a hip raker from A to B finds the column
    ''' at A; recursing from that column finds the other same-angle hip rakers at A, and so on
    ''' until no new ID turns up.
    ''' </summary>
    Private Function AddConnectedObjectsWithSelectedAngle( _
        ByVal connectedObjectIDs As ArrayList, ByVal supportPlanAngle_degrees As Double, _
        ByVal supportStart As Point2DR, ByVal supportEnd As Point2DR, _
        ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, _
        ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As ArrayList

        'Loop thru columns for start coordinates
        Dim sectionUB As Evriria.Solrorel.Sections.UniversalBeamSection
        Dim sectionUC As Evriria.Solrorel.Sections.UniversalColumnSection
        Dim graphic As Evriria.Solrorel.Design.Controls.GraphicObject
        Dim graphicUB As Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic
        Dim graphicUC As Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic
        ' Only x and y are compared. A vertical column, whose start and end share one plan
        ' point, matches a support joint at any height.
        For Each column As Evriria.Solrorel.Design.Links.Fastrak.Column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' Any of the four end pairings counts as a joint. An ID already in the list
                ' stops both drawing and recursion, so a member reached through two joints is
                ' drawn only once.
                If (.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) Or _
                    (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) Or _
                    (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) Or _
                    (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y) Then
                    'Connection to support is present
                    If connectedObjectIDs.IndexOf(column.MemberId) = -1 Then
                        'Object is not yet added

                        'Add ID to collection
                        connectedObjectIDs.Add(column.MemberId)

                        'Section is found so add graphic
                        sectionUC = _sections.UniversalColumnSections(column.SectionName)
                        ' Table order and graphic follow the same-Y search: the column table
                        ' first, the beam table second, and a column graphic with the member's
                        ' orientation.
                        If sectionUC Is Nothing Then
                            'Default to UB
                            sectionUB = _sections.UniversalBeamSections(column.SectionName)
                            With sectionUB
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(column.StartCoordinates_mm), _
                                    ToPointOnDesignView(column.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                            End With
                        Else
                            'Found column section
                            With sectionUC
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(column.StartCoordinates_mm), _
                                    ToPointOnDesignView(column.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                            End With
                        End If
                        graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                        graphic.Tag = CType(column, Object)
                        dsu.DrawingObjects.Add(graphic)

                        'Recursive call
                        Dim connectedColumn As Evriria.Solrorel.Design.Links.Fastrak.Column = CType(column, Evriria.Solrorel.Design.Links.Fastrak.Column)
                        ' The ID was added before this call, so the recursion cannot return to
                        ' this column and loop forever. The call hands back the same list
                        ' object that was passed in, now holding every ID found beneath it.
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle( _
                            connectedObjectIDs, supportPlanAngle_degrees, _
                            connectedColumn.StartCoordinates_mm.ToPoint2DR, _
                            connectedColumn.EndCoordinates_mm.ToPoint2DR, _
                            portalTransfer, viewHeight, leftMargin, bottomMargin)
                        connectedColumn = Nothing
                    End If
                End If
            End With
        Next

        'Loop thru gable posts
        For Each gablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost In portalTransfer.FrameGeometry.GablePostList
            ' Gable posts join the flood on the same end-point test as columns, with no angle
            ' filter, and are followed from both of their ends.
            With gablePost
                If (.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) Or _
                    (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) Or _
                    (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) Or _
                    (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y) Then
                    'Connection to support is present
                    If connectedObjectIDs.IndexOf(gablePost.MemberId) = -1 Then
                        'Object is not yet added

                        'Add ID to collection
                        connectedObjectIDs.Add(gablePost.MemberId)

                        'Section is found so add graphic
                        sectionUC = _sections.UniversalColumnSections(gablePost.SectionName)
                        If sectionUC Is Nothing Then
                            'Default to UB
                            sectionUB = _sections.UniversalBeamSections(gablePost.SectionName)
                            With sectionUB
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(gablePost.StartCoordinates_mm), _
                                    ToPointOnDesignView(gablePost.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                            End With
                        Else
                            'Found column section
                            With sectionUC
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(gablePost.StartCoordinates_mm), _
                                    ToPointOnDesignView(gablePost.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                            End With
                        End If
                        graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                        graphic.Tag = CType(gablePost, Object)
                        dsu.DrawingObjects.Add(graphic)

                        'Recursive call
                        Dim connectedGablePost As Evriria.Solrorel.Design.Links.Fastrak.GablePost = CType(gablePost, Evriria.Solrorel.Design.Links.Fastrak.GablePost)
                        ' Recursion from a gable post can reach hip rakers on the far side of
                        ' it, provided their plan angle matches the selected one.
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle( _
                            connectedObjectIDs, supportPlanAngle_degrees, _
                            connectedGablePost.StartCoordinates_mm.ToPoint2DR, _
                            connectedGablePost.EndCoordinates_mm.ToPoint2DR, _
                            portalTransfer, viewHeight, leftMargin, bottomMargin)
                        connectedGablePost = Nothing
                    End If
                End If
            End With
        Next

        'Loop thru parapets for end coordinates
        For Each parapet As Evriria.Solrorel.Design.Links.Fastrak.Parapet In portalTransfer.FrameGeometry.ParapetList
            ' Parapets also join with no angle filter. Recursing from a parapet's ends lets
            ' the flood climb above the column it stands on.
            With parapet
                If (.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) Or _
                    (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) Or _
                    (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) Or _
                    (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y) Then
                    'Connection to support is present
                    If connectedObjectIDs.IndexOf(parapet.MemberId) = -1 Then
                        'Object is not yet added

                        'Add ID to collection
                        connectedObjectIDs.Add(parapet.MemberId)

                        'Section is found so add graphic
                        sectionUC = _sections.UniversalColumnSections(parapet.SectionName)
                        If sectionUC Is Nothing Then
                            'Default to UB
                            sectionUB = _sections.UniversalBeamSections(parapet.SectionName)
                            With sectionUB
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(parapet.StartCoordinates_mm), _
                                    ToPointOnDesignView(parapet.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                            End With
                        Else
                            'Found column section
                            With sectionUC
                                graphicUC = New Evriria.Solrorel.Design.Controls.UniversalColumnAcrossGraphic( _
                                    ToPointOnDesignView(parapet.StartCoordinates_mm), _
                                    ToPointOnDesignView(parapet.EndCoordinates_mm), _
                                    .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                    .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                            End With
                        End If
                        graphic = CType(graphicUC, Evriria.Solrorel.Design.Controls.GraphicObject)
                        graphic.Tag = CType(parapet, Object)
                        dsu.DrawingObjects.Add(graphic)

                        'Recursive call
                        Dim connectedParapet As Evriria.Solrorel.Design.Links.Fastrak.Parapet = CType(parapet, Evriria.Solrorel.Design.Links.Fastrak.Parapet)
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle( _
                            connectedObjectIDs, supportPlanAngle_degrees, _
                            connectedParapet.StartCoordinates_mm.ToPoint2DR, _
                            connectedParapet.EndCoordinates_mm.ToPoint2DR, _
                            portalTransfer, viewHeight, leftMargin, bottomMargin)
                        connectedParapet = Nothing
                    End If
                End If
            End With
        Next

        'Loop thru Hip for start and end coordinates
        For Each hipRaker As Evriria.Solrorel.Design.Links.Fastrak.HipRaker In portalTransfer.FrameGeometry.HipRakerList
            With hipRaker
                ' This compares Double angles exactly. A hip raker whose angle differs even
                ' slightly is neither drawn nor followed, which keeps the flood on the
                ' selected slope.
                If .PlanAngle_degrees = supportPlanAngle_degrees Then
                    If (.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) Or _
                        (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) Or _
                        (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) Or _
                        (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y) Then
                        'Connection to support is present
                        If connectedObjectIDs.IndexOf(hipRaker.MemberId) = -1 Then
                            'Object is not yet added

                            'Add ID to collection
                            connectedObjectIDs.Add(hipRaker.MemberId)

                            'Section is found so add graphic
                            sectionUB = _sections.UniversalBeamSections(hipRaker.SectionName)
                            ' Hip rakers try the beam table first and fall back to the column
                            ' table, like jack rafters in the same-Y search.
                            If sectionUB Is Nothing Then
                                'Default to UC
                                sectionUC = _sections.UniversalColumnSections(hipRaker.SectionName)
                                With sectionUC
                                    ' start cutback calculation
                                    Dim startCutback_mm As Double = 0
                                    Dim connectionAngle_degrees As Double
                                    Dim startColumnFound As Boolean
                                    Dim startColumnSectionName As String
                                    ' Cutbacks come from a column or gable post starting at
                                    ' each end of the hip raker. An end with none keeps a
                                    ' cutback of 0.
                                    ColumnOrGablePostDetailsAtXY(hipRaker.StartCoordinates_mm.x, hipRaker.StartCoordinates_mm.y, portalTransfer, _
                                        startColumnFound, startColumnSectionName, connectionAngle_degrees)
                                    If startColumnFound Then
                                        Dim startColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                            _sections.UniversalColumnSections(startColumnSectionName)
                                        If startColumnSectionUC Is Nothing Then
                                            Dim startColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                                _sections.UniversalBeamSections(startColumnSectionName)
                                            With startColumnSectionUB
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    startCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    startCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        Else
                                            'Found column section
                                            With startColumnSectionUC
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    startCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    startCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        End If
                                    End If
                                    ' end cutback calculation
                                    Dim endCutback_mm As Double = 0
                                    Dim endColumnFound As Boolean
                                    Dim endColumnSectionName As String
                                    ColumnOrGablePostDetailsAtXY(hipRaker.EndCoordinates_mm.x, hipRaker.EndCoordinates_mm.y, portalTransfer, _
                                        endColumnFound, endColumnSectionName, connectionAngle_degrees)
                                    If endColumnFound Then
                                        Dim endColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                            _sections.UniversalColumnSections(endColumnSectionName)
                                        If endColumnSectionUC Is Nothing Then
                                            Dim endColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                                _sections.UniversalBeamSections(endColumnSectionName)
                                            With endColumnSectionUB
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    endCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    endCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        Else
                                            'Found column section
                                            With endColumnSectionUC
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    endCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    endCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        End If
                                    End If
                                    ' The hip raker's profile comes from its own section, with
                                    ' the cutbacks found above. Drawing uses the same beam
                                    ' graphic as jack rafters.
                                    graphicUB = New Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic( _
                                        ToPointOnDesignView(hipRaker.StartCoordinates_mm), _
                                        ToPointOnDesignView(hipRaker.EndCoordinates_mm), _
                                        .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                        .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, 666, 666)
                                End With
                            Else
                                'Found beam section
                                With sectionUB
                                    ' start cutback calculation
                                    Dim startCutback_mm As Double = 0
                                    Dim connectionAngle_degrees As Double
                                    Dim startColumnFound As Boolean
                                    Dim startColumnSectionName As String
                                    ' Same start-then-end cutback sequence as the column-table
                                    ' branch. Only the table that supplied the profile
                                    ' differs.
                                    ColumnOrGablePostDetailsAtXY(hipRaker.StartCoordinates_mm.x, hipRaker.StartCoordinates_mm.y, portalTransfer, _
                                        startColumnFound, startColumnSectionName, connectionAngle_degrees)
                                    If startColumnFound Then
                                        Dim startColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                            _sections.UniversalColumnSections(startColumnSectionName)
                                        If startColumnSectionUC Is Nothing Then
                                            Dim startColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                                _sections.UniversalBeamSections(startColumnSectionName)
                                            With startColumnSectionUB
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    startCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    startCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        Else
                                            'Found column section
                                            With startColumnSectionUC
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    startCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    startCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        End If
                                    End If
                                    ' end cutback calculation
                                    Dim endCutback_mm As Double = 0
                                    Dim endColumnFound As Boolean
                                    Dim endColumnSectionName As String
                                    ColumnOrGablePostDetailsAtXY(hipRaker.EndCoordinates_mm.x, hipRaker.EndCoordinates_mm.y, portalTransfer, _
                                        endColumnFound, endColumnSectionName, connectionAngle_degrees)
                                    If endColumnFound Then
                                        Dim endColumnSectionUC As Evriria.Solrorel.Sections.UniversalColumnSection = _
                                            _sections.UniversalColumnSections(endColumnSectionName)
                                        If endColumnSectionUC Is Nothing Then
                                            Dim endColumnSectionUB As Evriria.Solrorel.Sections.UniversalBeamSection = _
                                                _sections.UniversalBeamSections(endColumnSectionName)
                                            With endColumnSectionUB
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    endCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    endCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        Else
                                            'Found column section
                                            With endColumnSectionUC
                                                If connectionAngle_degrees Mod 180 = 0 Then
                                                    ' Column angle is 0, 180, 360
                                                    endCutback_mm = .FlangeWidth_mm / 2
                                                Else
                                                    ' Column angle is 90, 270
                                                    endCutback_mm = .SectionDepth_mm / 2
                                                End If
                                            End With
                                        End If
                                    End If
                                    graphicUB = New Evriria.Solrorel.Design.Controls.UniversalBeamAcrossGraphic( _
                                        ToPointOnDesignView(hipRaker.StartCoordinates_mm), _
                                        ToPointOnDesignView(hipRaker.EndCoordinates_mm), _
                                        .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, _
                                        .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, 666, 666)
                                End With
                            End If
                            ' The hip raker graphic is tagged before it is added, so a
                            ' selected hip raker, or one reached from it, can be highlighted.
                            graphic = CType(graphicUB, Evriria.Solrorel.Design.Controls.GraphicObject)
                            graphic.Tag = CType(hipRaker, Object)
                            dsu.DrawingObjects.Add(graphic)
                            ' On this path only hip rakers bring purlins. A selected purlin on
                            ' a hip raker is therefore drawn here and matched by its Tag.
                            AddSupportedPurlins(hipRaker.MemberId, portalTransfer, viewHeight, leftMargin, bottomMargin)

                            'Recursive call
                            Dim connectedHipRaker As Evriria.Solrorel.Design.Links.Fastrak.HipRaker = CType(hipRaker, Evriria.Solrorel.Design.Links.Fastrak.HipRaker)
                            ' The flood continues from the hip raker's own two ends with the
                            ' same angle filter. A chain of same-angle hip rakers is followed
                            ' to its end.
                            connectedObjectIDs = AddConnectedObjectsWithSelectedAngle( _
                                connectedObjectIDs, supportPlanAngle_degrees, _
                                connectedHipRaker.StartCoordinates_mm.ToPoint2DR, _
                                connectedHipRaker.EndCoordinates_mm.ToPoint2DR, _
                                portalTransfer, viewHeight, leftMargin, bottomMargin)
                            connectedHipRaker = Nothing
                        End If
                    End If
                End If
            End With
        Next

        ' This is the same ArrayList the caller passed, holding every MemberId visited in this
        ' branch and in all deeper ones.
        Return connectedObjectIDs
    End Function
    ''' <summary>
    ''' Looks up the purlin list carried by one member and draws each purlin whose
    ''' PlanSlope_degrees is exactly 90 as an elevation graphic. Each graphic is labelled with
    ''' the purlin's distance along the member. If the member has no list, nothing is drawn.
    ''' </summary>
    Private Sub AddSupportedPurlins(ByVal supportMemberID As String, ByVal portalTransfer As Evriria.Solrorel.Design.Links.Fastrak.PortalTransfer, _
        ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double)
        'Loop thru purlinLists found for support member
        Dim supportedPurlinList As Evriria.Solrorel.Design.Links.Fastrak.MemberPurlinList = portalTransfer.PurlinList(supportMemberID)
        If Not supportedPurlinList Is Nothing Then
            ' The list's across slope is negated and narrowed to Single once, then handed to
            ' every purlin graphic in the list: an AcrossSlope_degrees of 15 gives -15.
            Dim memberAcrossSlope_degrees As Single = -CSng(supportedPurlinList.AcrossSlope_degrees)
            Dim sectionMultibeam As Evriria.Solrorel.Sections.MultibeamSection
            For Each purlin As Evriria.Solrorel.Design.Links.Fastrak.Purlin In supportedPurlinList.Purlins
                With purlin
                    ' Only exactly 90 passes. Every other purlin in the list is skipped
                    ' without a graphic.
                    If .PlanSlope_degrees = 90 Then
                        'Purlin is vertical
                        sectionMultibeam = _sections.MultibeamSections(purlin.SectionSize.SectionName)
                        ' The multibeam table must hold the purlin's section name. The With
                        ' block reads all the profile dimensions from that entry.
                        With sectionMultibeam
                            ' The label has one decimal place: a DistanceAlongMember_mm of
                            ' 1234.56 shows as "1234.6 mm". Section depth is narrowed to
                            ' Single, and BackOfWebOnLeft sets which side the web is drawn on.
                            Dim graphic As Evriria.Solrorel.Design.Controls.PurlinElevationGraphic = _
                                New Evriria.Solrorel.Design.Controls.PurlinElevationGraphic( _
                                ToPointOnDesignView(purlin.StartCoordinates_mm), _
                                ToPointOnDesignView(purlin.EndCoordinates_mm), _
                                CSng(.SectionDepth_mm), .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, _
                                .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, _
                                .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, _
                                purlin.BackOfWebOnLeft, True, True, _
                                String.Format("{0:0.0} mm", purlin.DistanceAlongMember_mm), False, _
                                memberAcrossSlope_degrees)
                            Dim graphicObject As Evriria.Solrorel.Design.Controls.GraphicObject = CType(graphic, Evriria.Solrorel.Design.Controls.GraphicObject)
                            ' Tagging with the purlin itself is what lets a selected purlin be
                            ' highlighted by FindVisibleObjectsWithTags in SetupDesignView.
                            graphicObject.Tag = purlin
                            ' In this class purlin graphics are the only ones given AllowMove.
                            ' Columns and rafters keep whatever the graphic type starts with.
                            graphicObject.AllowMove = True
                            dsu.DrawingObjects.Add(graphicObject)
                        End With
                    End If
                End With
            Next
        End If
    End Sub
    ''' <summary>
    ''' Converts a point on the design surface back to model coordinates using the current
    ''' surface height, left margin and top margin. It mirrors ToPointOnDesignView only while
    ''' those dsu values are unchanged since the graphics were built.
    ''' </summary>
    Public Function ToPointAcross(ByVal designViewPoint As System.Drawing.Point) As Evriria.Solrorel.Design.Links.Fastrak.Coordinates
        'Reverse the process of setting the transform
        Dim viewHeight As Double = dsu.SurfaceBounds.Height
        Dim leftMargin As Double = dsu.LeftMargin
        Dim bottomMargin As Double = dsu.BottomMargin
        Dim topMargin As Double = dsu.TopMargin
        Return New Evriria.Solrorel.Design.Links.Fastrak.Coordinates( _
            designViewPoint, viewHeight, leftMargin, topMargin)
    End Function
    ''' <summary>
    ''' Maps model coordinates onto the surface by reading the dsu height and margins at call
    ''' time. This is why SetupDesignView sets LeftMargin, TopMargin and SurfaceBounds before it
    ''' creates any graphic. Both end points of every member pass through here.
    ''' </summary>
    Public Function ToPointOnDesignView(ByVal acrossPoint As Evriria.Solrorel.Design.Links.Fastrak.Coordinates) As Evriria.Drawing.Point3DR
        'Reverse the process of setting the transform
        Dim viewHeight As Double = dsu.SurfaceBounds.Height
        Dim leftMargin As Double = dsu.LeftMargin
        Dim bottomMargin As Double = dsu.BottomMargin
        Dim topMargin As Double = dsu.TopMargin
        ' The conversion uses height, left margin and top margin, the same three values
        ' ToPointAcross hands to the reverse conversion.
        Return acrossPoint.ToPoint3DR_OnScreenAcross(viewHeight, leftMargin, topMargin)
    End Function

#End Region

End Class

Imports Evriria.Solrorel.Sections
Imports Evriria.Solrorel.Design.Links.Fastrak
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Drawing

''' <summary>
''' Elevation view that draws the frame line or hip run of the selected member, using real
''' section sizes. Graphics are tagged with their model objects so that the selection can be
''' matched back to them.
''' </summary>
Public Class BuildingAlongView

    ''' <summary>
    ''' Shared section catalogue. Sections are looked up in it by name in the universal column,
    ''' universal beam and multibeam tables, and it is set once in the constructor.
    ''' </summary>
    Private _sections As Sections.Sections

    ''' <summary>
    ''' InitializeComponent runs before the catalogue is fetched, so the designer-built surface
    ''' exists before any drawing state is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _sections = Sections.Sections.SharedInstance
    End Sub


    ' Public Methods
    ' ==============
    Public Overrides Sub SetupDesignView(ByVal portalTransfer As PortalTransfer, ByVal selectedObjects() As Object)
        ' Rebuilds the whole drawing for the first selected object. It works out which member
        ' defines the view, clears the surface, and sizes the surface and margins from the
        ' portal extents. It then draws either the frame line at that member's x or the chain
        ' of hip members joined to it. newSupportAngle and newSupportEnd are only used by the
        ' hip path; the frame-line path needs only newSupportStart.X.
        Dim newSupportStart As Point2DR
        Dim newSupportEnd As Point2DR
        Dim newSupportAngle As Double
        Dim isHip As Boolean = False
        ' An empty string here means that no drawable member was recognised. The check after
        ' the deletion below depends on this to hide the surface.
        Dim selectedMemberId As String = ""

        ' Get the new support coordinates and angle, and set whether the new support its a hip.
        If Not selectedObjects Is Nothing Then
            ' In VB a non-zero Length converts to True, so an empty array skips all
            ' recognition and leaves selectedMemberId empty.
            If selectedObjects.Length Then
                If Not selectedObjects(0) Is Nothing Then

                    ' Dispatch compares the exact runtime full type name. An object of a
                    ' derived type matches no case and is treated as an unrecognised
                    ' selection.
                    Dim selectedTypeName As String = selectedObjects(0).GetType.ToString
                    Select Case selectedTypeName
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Column"
                            With DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Column)
                                selectedMemberId = .MemberId
                                ' Vertical members get a fixed angle of 90, but since they are
                                ' never hips, only their start x affects what is drawn.
                                newSupportAngle = 90
                                newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                            End With
                        ' For a rafter, the plan slope is recorded, but the non-hip path below
                        ' still draws everything at the rafter's start x.
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                            With DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Rafter)
                                selectedMemberId = .MemberId
                                newSupportAngle = .PlanSlope_degrees
                                newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                            End With
                        Case "Evriria.Solrorel.Design.Links.Fastrak.GablePost"
                            With DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.GablePost)
                                selectedMemberId = .MemberId
                                newSupportAngle = 90
                                newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                            End With
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Parapet"
                            With DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Parapet)
                                selectedMemberId = .MemberId
                                newSupportAngle = 90
                                newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                            End With
                        ' Canopy, JackRafter, Rail and EavesBeam have empty branches, so
                        ' nothing is set. VB Select Case does not fall through, so selecting
                        ' one of these leaves the surface hidden.
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Canopy"
                        Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                            ' A hip switches SetupDesignView to the connectivity walk, which
                            ' follows shared plan points instead of a single x coordinate.
                            isHip = True
                            With DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.HipRaker)
                                selectedMemberId = .MemberId
                                newSupportAngle = .PlanSlope_degrees
                                newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                            End With
                        Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Purlin"
                            ' A selected purlin shows the view of the member that carries it,
                            ' reached through Parent.Parent.ParentMember. That member's
                            ' runtime type then picks the branch, just as a direct selection
                            ' would; a JackRafter parent sets nothing.
                            Dim parentMember As Object = DirectCast(selectedObjects(0), Evriria.Solrorel.Design.Links.Fastrak.Purlin).Parent.Parent.ParentMember
                            Dim parentMemberTypeName As String = parentMember.GetType.ToString
                            Select Case parentMemberTypeName
                                Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                                    With DirectCast(parentMember, Evriria.Solrorel.Design.Links.Fastrak.Rafter)
                                        selectedMemberId = .MemberId
                                        newSupportAngle = .PlanSlope_degrees
                                        newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                        newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                                    End With
                                Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                                    isHip = True
                                    With DirectCast(parentMember, Evriria.Solrorel.Design.Links.Fastrak.HipRaker)
                                        selectedMemberId = .MemberId
                                        newSupportAngle = .PlanSlope_degrees
                                        newSupportStart = .StartCoordinates_mm.ToPoint2DR
                                        newSupportEnd = .EndCoordinates_mm.ToPoint2DR
                                    End With
                                Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                            End Select
                        Case "Evriria.Solrorel.Design.Links.Fastrak.Rail"
                        Case "Evriria.Solrorel.Design.Links.Fastrak.EavesBeam"
                    End Select
                End If
            End If
        End If
        ' Delete all existing Objects
        dsu.DeleteAllObjects(False)

        ' All objects were already deleted just above, so an unrecognised selection leaves an
        ' empty, hidden surface with no toolbar.
        If selectedMemberId.Length = 0 Then
            With dsu
                .SurfaceVisible = False
                .Toolbar = DockStyle.None
            End With
        Else
            ' Get the current view height, left and bottom margins.
            With portalTransfer
                ' The margins and bounds must be set before any drawing method runs, because
                ' ToPointOnDesignView reads them from dsu on every call. The 250 mm pad means
                ' the minimum coordinate lands 250 in from the edge. For example,
                ' MinimumYCoordinate_mm = -1000 gives LeftMargin 1250, and 0 gives 250.
                dsu.LeftMargin = 250 - CInt(.MinimumYCoordinate_mm)
                dsu.TopMargin = 250 - CInt(.MinimumZCoordinate_mm)
                ' The size is the model extent plus 250 on each side. For example, Y from 0 to
                ' 30000 and Z from 0 to 8000 give a 30500 by 8500 surface; CInt rounds the
                ' fractional extents.
                dsu.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 500 + CInt(.MaximumYCoordinate_mm - .MinimumYCoordinate_mm), 500 + CInt(.MaximumZCoordinate_mm - .MinimumZCoordinate_mm))
            End With

            ' These are read back from dsu after being set, so they match what
            ' ToPointOnDesignView will use.
            Dim viewHeight_mm As Double = dsu.SurfaceBounds.Height
            Dim leftMargin_mm As Double = dsu.LeftMargin
            Dim bottomMargin_mm As Double = dsu.BottomMargin
            Dim topMargin_mm As Double = dsu.TopMargin

            ' Hips are sloped in plan, so no single x line contains them. Their view is built
            ' instead by following members that share plan end points.
            If isHip Then
                ' Add hip objects 
                Dim connectedObjectIDs As New ArrayList
                ' The returned list is discarded, because the walk adds IDs to this same
                ' ArrayList instance through the reference. A fresh list per setup means that
                ' nothing is treated as already drawn.
                AddConnectedObjectsWithSelectedAngle(connectedObjectIDs, newSupportAngle, newSupportStart, newSupportEnd, portalTransfer, viewHeight_mm, leftMargin_mm, topMargin_mm)
            Else
                ' Add main axis objects with the same x coordinate as the new support start.
                AddObjectsWithSelectedX(newSupportStart.X, portalTransfer, viewHeight_mm, leftMargin_mm, topMargin_mm)
            End If

            ' The model objects themselves are passed, and FindVisibleObjectsWithTags matches
            ' them against each graphic's Tag. That is why every graphic added below has its
            ' model object as its Tag.
            With dsu
                .SelectedObjects = .FindVisibleObjectsWithTags(selectedObjects)
                .Toolbar = DockStyle.Left
                .SurfaceVisible = True
                ' The drawing is made visible and zoomed to fit the height only after all
                ' graphics are in place.
                .ZoomHeight()
            End With
        End If
    End Sub

    ' Private Methods
    ' ===============
    Private Sub GetConnectionDetails(ByVal x_mm As Double, ByVal y_mm As Double, ByVal z_mm As Double, ByVal connectedToMemberID As String, ByVal portalTransfer As PortalTransfer, ByRef connectionCutback_mm As Double, ByRef connectionAngle_degrees As Double)
        ' Works out how far the end of a beam at (x, y, z) is cut back, and at what end angle,
        ' from the member it meets. Rafters other than the caller are checked first, then
        ' columns, then gable posts, and the first match wins. Both ByRef outputs are always
        ' written: no match gives a cutback of 0 and an angle of 0.
        Dim beamSection As Sections.UniversalBeamSection
        Dim columnSection As Sections.UniversalColumnSection

        Dim rafter As Rafter
        For Each rafter In portalTransfer.FrameGeometry.RafterList
            With rafter
                ' The caller's own ID is skipped so that a rafter never matches its own end
                ' point.
                If .MemberId <> connectedToMemberID Then
                    ' This needs an exact 3D coordinate match with no tolerance, so ends that
                    ' differ by rounding fall through to the column search.
                    If (.StartCoordinates_mm.x = x_mm And .StartCoordinates_mm.y = y_mm And .StartCoordinates_mm.z = z_mm) Or _
                       (.EndCoordinates_mm.x = x_mm And .EndCoordinates_mm.y = y_mm And .EndCoordinates_mm.z = z_mm) Then
                        ' A rafter meeting another rafter is not cut back. The end angle takes
                        ' the other rafter's direction on the view, measured between its two
                        ' converted end points.
                        connectionCutback_mm = 0
                        connectionAngle_degrees = Line2DF.AngleF(ToPointOnDesignView(.StartCoordinates_mm).ToPointF, ToPointOnDesignView(.EndCoordinates_mm).ToPointF)
                        Exit Sub
                    End If
                End If
            End With
        Next

        Dim column As Column
        For Each column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' Only the column's start x is compared, which puts it in the same frame line.
                ' Its offset in y then decides whether the beam end actually lands within the
                ' column's section.
                If .StartCoordinates_mm.x = x_mm Then
                    ' Columns are looked up in the universal column table first, and then in
                    ' the universal beam table.
                    columnSection = _sections.UniversalColumnSections(.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(.SectionName)
                        With beamSection
                            ' Orientation 0, 180, 360 and so on presents the section depth
                            ' along the view, so half the depth is the reach from the
                            ' centreline. Any other orientation, such as 90, uses half the
                            ' flange width.
                            If column.ColumnOrientation_Degrees Mod 180 = 0 Then
                                connectionCutback_mm = .SectionDepth_mm / 2
                            Else
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            End If
                        End With
                    Else
                        With columnSection
                            If column.ColumnOrientation_Degrees Mod 180 = 0 Then
                                connectionCutback_mm = .SectionDepth_mm / 2
                            Else
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            End If
                        End With
                    End If

                    ' Let c be the half dimension and dy the plan offset. The test |c - dy| <=
                    ' c accepts 0 <= dy <= 2c, and the cutback becomes c - dy. For example,
                    ' with depth 300, c is 150: dy 0 gives 150, dy 100 gives 50, dy 250 gives
                    ' -100, and dy 350 is rejected.
                    Dim dy As Double = Math.Abs(.StartCoordinates_mm.y - y_mm)
                    If Math.Abs(connectionCutback_mm - dy) <= connectionCutback_mm Then
                        connectionCutback_mm = connectionCutback_mm - dy
                        connectionAngle_degrees = 0
                        Exit Sub
                    End If
                End If
            End With
        Next

        Dim gablePost As GablePost
        ' Gable posts follow the same half-section rule as columns. They are reached only when
        ' no other rafter shares the exact point and no column in the same x line lies within
        ' range.
        For Each gablePost In portalTransfer.FrameGeometry.GablePostList
            With gablePost
                If .StartCoordinates_mm.x = x_mm Then
                    columnSection = _sections.UniversalColumnSections(.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(.SectionName)
                        With beamSection
                            If gablePost.ColumnOrientation_Degrees Mod 180 = 0 Then
                                connectionCutback_mm = .SectionDepth_mm / 2
                            Else
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            End If
                        End With
                    Else
                        With columnSection
                            If gablePost.ColumnOrientation_Degrees Mod 180 = 0 Then
                                connectionCutback_mm = .SectionDepth_mm / 2
                            Else
                                connectionCutback_mm = .FlangeWidth_mm / 2
                            End If
                        End With
                    End If

                    Dim dy As Double = Math.Abs(.StartCoordinates_mm.y - y_mm)
                    If Math.Abs(connectionCutback_mm - dy) <= connectionCutback_mm Then
                        connectionCutback_mm = connectionCutback_mm - dy
                        connectionAngle_degrees = 0
                        Exit Sub
                    End If
                End If
            End With
        Next
        ' This is the fallback when nothing matches: a square-cut end with no angle.
        connectionCutback_mm = 0
        connectionAngle_degrees = 0
    End Sub

    ''' <summary>
    ''' Draws the frame line at x_mm: columns, rafters with their cutbacks and purlins, gable
    ''' posts and parapets. A member is included when either end lies on x_mm, using exact
    ''' equality. Each member type has its own loop over its list, so a member is drawn at most
    ''' once per call.
    ''' </summary>
    Private Sub AddObjectsWithSelectedX(ByVal x_mm As Double, ByVal portalTransfer As PortalTransfer, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double)
        Dim beamSection As Sections.UniversalBeamSection
        Dim columnSection As Sections.UniversalColumnSection

        ' For each column if the start or end of said column is equal to the specified x_mm add it and the members it supports
        Dim column As Column
        For Each column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' Matching either end lets a member that only touches the line at one end,
                ' such as one running along the building, still be drawn.
                If .StartCoordinates_mm.x = x_mm Or .EndCoordinates_mm.x = x_mm Then
                    Dim columnGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(column.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(column.SectionName)
                        With beamSection
                            columnGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(column.StartCoordinates_mm), ToPointOnDesignView(column.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            columnGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(column.StartCoordinates_mm), ToPointOnDesignView(column.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    End If
                    ' The Tag links the graphic to its model object for the selection matching
                    ' in SetupDesignView.
                    columnGraphic.Tag = column
                    dsu.DrawingObjects.Add(columnGraphic)
                End If
            End With
        Next

        ' For each rafter if the start or end of said rafter is equal to the specified x_mm add it and the members it supports
        Dim rafter As Rafter
        For Each rafter In portalTransfer.FrameGeometry.RafterList
            With rafter
                If .StartCoordinates_mm.x = x_mm Or .EndCoordinates_mm.x = x_mm Then
                    ' The cutbacks are computed at both ends before the graphic is built,
                    ' because the beam graphic takes them in its constructor. The rafter's own
                    ' ID is passed so it cannot match itself.
                    Dim xSectionStartCutback_mm As Double = 0, xSectionStartAngle_degrees As Double = 0
                    GetConnectionDetails(rafter.StartCoordinates_mm.x, rafter.StartCoordinates_mm.y, rafter.StartCoordinates_mm.z, rafter.MemberId, portalTransfer, xSectionStartCutback_mm, xSectionStartAngle_degrees)
                    Dim xSectionEndCutback_mm As Double = 0, xSectionEndAngle_degrees As Double = 0
                    GetConnectionDetails(rafter.EndCoordinates_mm.x, rafter.EndCoordinates_mm.y, rafter.EndCoordinates_mm.z, rafter.MemberId, portalTransfer, xSectionEndCutback_mm, xSectionEndAngle_degrees)

                    Dim rafterGraphic As GraphicObject
                    ' Rafters try the beam table first and then the column table, the reverse
                    ' order of the vertical members.
                    beamSection = _sections.UniversalBeamSections(rafter.SectionName)
                    If beamSection Is Nothing Then
                        columnSection = _sections.UniversalColumnSections(rafter.SectionName)
                        With columnSection
                            rafterGraphic = New UniversalBeamAcrossGraphic(ToPointOnDesignView(rafter.StartCoordinates_mm), ToPointOnDesignView(rafter.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, xSectionStartCutback_mm, xSectionEndCutback_mm, xSectionStartAngle_degrees, xSectionEndAngle_degrees)
                        End With
                    Else
                        With beamSection
                            rafterGraphic = New UniversalBeamAcrossGraphic(ToPointOnDesignView(rafter.StartCoordinates_mm), ToPointOnDesignView(rafter.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, xSectionStartCutback_mm, xSectionEndCutback_mm, xSectionStartAngle_degrees, xSectionEndAngle_degrees)
                        End With
                    End If

                    rafterGraphic.Tag = rafter
                    dsu.DrawingObjects.Add(rafterGraphic)

                    ' Purlins are drawn only for rafters on this path, after the rafter's own
                    ' graphic.
                    AddSupportedPurlins(.MemberId, portalTransfer, viewHeight, leftMargin, bottomMargin)
                End If
            End With
        Next

        ' For each gablePost if the start or end of said gablePost is equal to the specified x_mm add it and the members it supports
        Dim gablePost As GablePost
        For Each gablePost In portalTransfer.FrameGeometry.GablePostList
            With gablePost
                If .StartCoordinates_mm.x = x_mm Or .EndCoordinates_mm.x = x_mm Then
                    Dim gablePostGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(gablePost.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(gablePost.SectionName)
                        With beamSection
                            gablePostGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(gablePost.StartCoordinates_mm), ToPointOnDesignView(gablePost.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            gablePostGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(gablePost.StartCoordinates_mm), ToPointOnDesignView(gablePost.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    End If

                    gablePostGraphic.Tag = gablePost
                    dsu.DrawingObjects.Add(gablePostGraphic)
                End If
            End With
        Next

        ' For each parapet if the start or end of said parapet is equal to the specified x_mm add it and the members it supports
        Dim parapet As Parapet
        For Each parapet In portalTransfer.FrameGeometry.ParapetList
            With parapet
                ' Parapets use the same column-along graphic and section fallback as columns
                ' and gable posts.
                If .StartCoordinates_mm.x = x_mm Or .EndCoordinates_mm.x = x_mm Then
                    Dim parapetGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(parapet.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(parapet.SectionName)
                        With beamSection
                            parapetGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(parapet.StartCoordinates_mm), ToPointOnDesignView(parapet.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            parapetGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(parapet.StartCoordinates_mm), ToPointOnDesignView(parapet.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    End If
                    parapetGraphic.Tag = parapet
                    dsu.DrawingObjects.Add(parapetGraphic)
                End If
            End With
        Next

        ' Don't add hiprakers
    End Sub

    ''' <summary>
    ''' Recursively collects every column, gable post, parapet and same-slope hip raker
    ''' reachable from the given support through shared plan (x, y) end points. Each new member
    ''' is drawn and then used as the next support. connectedObjectIDs is the shared visited
    ''' set: an ID is added before recursing, so a member is drawn once and cycles end. The
    ''' return value is the same list instance that was passed in.
    ''' </summary>
    Private Function AddConnectedObjectsWithSelectedAngle(ByVal connectedObjectIDs As ArrayList, ByVal supportPlanSlope_degrees As Double, ByVal supportStart As Point2DR, ByVal supportEnd As Point2DR, ByVal portalTransfer As PortalTransfer, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As ArrayList
        Dim beamSection As Sections.UniversalBeamSection
        Dim columnSection As Sections.UniversalColumnSection

        ' For each column if the start or end of said column is equal to either the start or end of the supplied support and said column hasn't been added previously then add it and the members it supports
        Dim column As Column
        For Each column In portalTransfer.FrameGeometry.ColumnList
            With column
                ' Only plan x and y are compared, with exact equality, so members meeting at
                ' different heights on the same plan point still connect. AndAlso skips
                ' members that have already been visited.
                If ((.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) _
                   Or (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) _
                   Or (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) _
                   Or (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y)) _
                   AndAlso connectedObjectIDs.IndexOf(.MemberId) = -1 Then
                    ' The ID is recorded before recursing so that the nested call, which scans
                    ' the same lists, does not draw this column again.
                    connectedObjectIDs.Add(.MemberId)

                    Dim columnGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(column.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(column.SectionName)
                        With beamSection
                            columnGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(column.StartCoordinates_mm), ToPointOnDesignView(column.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            columnGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(column.StartCoordinates_mm), ToPointOnDesignView(column.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, column.ColumnOrientation_Degrees)
                        End With
                    End If
                    columnGraphic.Tag = column
                    dsu.DrawingObjects.Add(columnGraphic)

                    With column
                        ' The walk continues from this column's own ends, so members attached
                        ' to it are drawn even if they do not touch the original support.
                        ' Assigning the result back keeps the same list.
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle(connectedObjectIDs, supportPlanSlope_degrees, .StartCoordinates_mm.ToPoint2DR, .EndCoordinates_mm.ToPoint2DR, portalTransfer, viewHeight, leftMargin, bottomMargin)
                    End With
                End If
            End With
        Next

        ' For each gablePost if the start or end of said gablePost is equal to either the start or end of the supplied support and said gablePost hasn't been added previously then add it and the members it supports
        Dim gablePost As GablePost
        For Each gablePost In portalTransfer.FrameGeometry.GablePostList
            With gablePost
                If ((.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) _
                Or (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) _
                Or (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) _
                Or (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y)) _
                AndAlso connectedObjectIDs.IndexOf(.MemberId) = -1 Then
                    connectedObjectIDs.Add(.MemberId)

                    Dim gablePostGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(gablePost.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(gablePost.SectionName)
                        With beamSection
                            gablePostGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(gablePost.StartCoordinates_mm), ToPointOnDesignView(gablePost.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            gablePostGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(gablePost.StartCoordinates_mm), ToPointOnDesignView(gablePost.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, gablePost.ColumnOrientation_Degrees)
                        End With
                    End If
                    gablePostGraphic.Tag = gablePost
                    dsu.DrawingObjects.Add(gablePostGraphic)

                    With gablePost
                        ' Gable posts extend the walk in the same way, so anything sharing a
                        ' plan point with them is reached as well.
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle(connectedObjectIDs, supportPlanSlope_degrees, .StartCoordinates_mm.ToPoint2DR, .EndCoordinates_mm.ToPoint2DR, portalTransfer, viewHeight, leftMargin, bottomMargin)
                    End With
                End If
            End With
        Next

        ' For each parapet if the start or end of said parapet is equal to either the start or end of the supplied support and said parapet hasn't been added previously then add it and the members it supports
        Dim parapet As Parapet
        For Each parapet In portalTransfer.FrameGeometry.ParapetList
            With parapet
                If ((.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) _
                Or (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) _
                Or (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) _
                Or (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y)) _
                AndAlso connectedObjectIDs.IndexOf(.MemberId) = -1 Then
                    connectedObjectIDs.Add(.MemberId)

                    Dim parapetGraphic As GraphicObject
                    columnSection = _sections.UniversalColumnSections(parapet.SectionName)
                    If columnSection Is Nothing Then
                        beamSection = _sections.UniversalBeamSections(parapet.SectionName)
                        With beamSection
                            parapetGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(parapet.StartCoordinates_mm), ToPointOnDesignView(parapet.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    Else
                        With columnSection
                            parapetGraphic = New UniversalColumnAlongGraphic(ToPointOnDesignView(parapet.StartCoordinates_mm), ToPointOnDesignView(parapet.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, parapet.ColumnOrientation_Degrees)
                        End With
                    End If
                    parapetGraphic.Tag = parapet
                    dsu.DrawingObjects.Add(parapetGraphic)

                    With parapet
                        ' Parapets recurse like columns, keeping the chain connected through
                        ' them.
                        connectedObjectIDs = AddConnectedObjectsWithSelectedAngle(connectedObjectIDs, supportPlanSlope_degrees, .StartCoordinates_mm.ToPoint2DR, .EndCoordinates_mm.ToPoint2DR, portalTransfer, viewHeight, leftMargin, bottomMargin)
                    End With
                End If
            End With
        Next

        ' Add Hiprakers with the same pitch as the supplied hip and either its start or end coordinat is equal to either of theh supplied coordinates
        'and they haven't been added previously then add them and the members they support.
        Dim hipRaker As HipRaker
        For Each hipRaker In portalTransfer.FrameGeometry.HipRakerList
            With hipRaker
                ' Only hip rakers with exactly the same plan slope as the selected hip are
                ' followed. A raker meeting at a shared point with another slope is not drawn,
                ' and nothing beyond it is reached through it.
                If .PlanSlope_degrees = supportPlanSlope_degrees Then
                    If ((.StartCoordinates_mm.x = supportStart.X And .StartCoordinates_mm.y = supportStart.Y) _
                    Or (.StartCoordinates_mm.x = supportEnd.X And .StartCoordinates_mm.y = supportEnd.Y) _
                    Or (.EndCoordinates_mm.x = supportStart.X And .EndCoordinates_mm.y = supportStart.Y) _
                    Or (.EndCoordinates_mm.x = supportEnd.X And .EndCoordinates_mm.y = supportEnd.Y)) _
                    AndAlso connectedObjectIDs.IndexOf(.MemberId) = -1 Then
                        ' The raker is marked as visited before its cutbacks and recursion,
                        ' for the same reason as the columns.
                        connectedObjectIDs.Add(.MemberId)

                        Dim startCutback_mm As Double = 0, startAngle_degrees As Double = 0
                        ' Both end cutbacks and angles come from GetConnectionDetails. A raker
                        ' end that meets a rafter at an exact point is therefore square-cut
                        ' along that rafter's direction.
                        GetConnectionDetails(hipRaker.StartCoordinates_mm.x, hipRaker.StartCoordinates_mm.y, hipRaker.StartCoordinates_mm.z, hipRaker.MemberId, portalTransfer, startCutback_mm, startAngle_degrees)
                        Dim endCutback_mm As Double = 0, endAngle_degrees As Double = 0
                        GetConnectionDetails(hipRaker.EndCoordinates_mm.x, hipRaker.EndCoordinates_mm.y, hipRaker.EndCoordinates_mm.z, hipRaker.MemberId, portalTransfer, endCutback_mm, endAngle_degrees)

                        Dim hipRakerGraphic As GraphicObject
                        beamSection = _sections.UniversalBeamSections(hipRaker.SectionName)
                        If beamSection Is Nothing Then
                            columnSection = _sections.UniversalColumnSections(hipRaker.SectionName)
                            With columnSection
                                hipRakerGraphic = New UniversalBeamAcrossGraphic(ToPointOnDesignView(hipRaker.StartCoordinates_mm), ToPointOnDesignView(hipRaker.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, startAngle_degrees, endAngle_degrees)
                            End With
                        Else
                            With beamSection
                                hipRakerGraphic = New UniversalBeamAcrossGraphic(ToPointOnDesignView(hipRaker.StartCoordinates_mm), ToPointOnDesignView(hipRaker.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, startCutback_mm, endCutback_mm, startAngle_degrees, endAngle_degrees)
                            End With
                        End If
                        hipRakerGraphic.Tag = hipRaker
                        dsu.DrawingObjects.Add(hipRakerGraphic)

                        ' Purlins carried by this raker are drawn before the walk moves on.
                        Call AddSupportedPurlins(.MemberId, portalTransfer, viewHeight, leftMargin, bottomMargin)

                        With hipRaker
                            connectedObjectIDs = AddConnectedObjectsWithSelectedAngle(connectedObjectIDs, supportPlanSlope_degrees, .StartCoordinates_mm.ToPoint2DR, .EndCoordinates_mm.ToPoint2DR, portalTransfer, viewHeight, leftMargin, bottomMargin)
                        End With
                    End If
                End If
            End With
        Next
        ' This returns the same shared list, which now holds every member ID visited so far.
        Return connectedObjectIDs
    End Function

    ''' <summary>
    ''' Draws the purlins that are registered under the given member ID. Only purlins with a
    ''' plan slope of 0 are drawn, each with its true multibeam section profile. Every purlin
    ''' graphic is tagged with its purlin and can be moved, unlike the frame members.
    ''' </summary>
    Private Sub AddSupportedPurlins(ByVal supportMemberID As String, ByVal portalTransfer As PortalTransfer, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double)
        ' Add all purlins with the selected rafter as their parent.
        Dim parentMemberPurlins As MemberPurlinList = portalTransfer.PurlinList.Item(supportMemberID)
        ' When no purlin list is registered under this member ID, the lookup gives Nothing and
        ' no purlins are drawn.
        If Not parentMemberPurlins Is Nothing Then
            ' The rotation is the negative of the member's along-slope angle, so that each
            ' purlin profile sits on the sloping member in the elevation. It is converted to
            ' Single for the graphic.
            Dim clockAngle As Single = -CSng(parentMemberPurlins.AlongSlope_degrees)

            Dim purlin As Purlin
            For Each purlin In parentMemberPurlins.Purlins
                With purlin
                    Dim purlinGraphic As GraphicObject
                    ' Purlins with any non-zero plan slope are skipped.
                    If .PlanSlope_degrees = 0 Then
                        ' The multibeam section is looked up by the purlin's section name and
                        ' cast to MultibeamSection. Its profile dimensions feed the elevation
                        ' graphic.
                        With DirectCast(_sections.MultibeamSections(purlin.SectionSize.SectionName), Sections.MultibeamSection)
                            ' The label shows the purlin's distance along its member to one
                            ' decimal place; for example, 1234.56 is shown as "1234.6 mm".
                            purlinGraphic = New PurlinElevationGraphic(ToPointOnDesignView(purlin.StartCoordinates_mm), ToPointOnDesignView(purlin.EndCoordinates_mm), CSng(.SectionDepth_mm), .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, purlin.BackOfWebOnLeft, True, True, String.Format("{0:0.0} mm", purlin.DistanceAlongMember_mm), False, clockAngle)
                            purlinGraphic.Tag = purlin
                            ' Purlins are the only graphics in this view that are given
                            ' AllowMove, so they are the ones a user can drag.
                            purlinGraphic.AllowMove = True
                            dsu.DrawingObjects.Add(purlinGraphic)
                        End With
                    End If
                End With
            Next
        End If
    End Sub

#Region "Coordinate Conversion"

    ''' <summary>
    ''' Converts a point on the surface back to model coordinates, using the surface height and
    ''' the left and top margins that SetupDesignView set on dsu.
    ''' </summary>
    Public Function ToPointAlong(ByVal designViewPoint As System.Drawing.Point) As Coordinates
        Dim viewHeight_mm As Double = dsu.SurfaceBounds.Height
        Dim leftMargin_mm As Double = dsu.LeftMargin
        Dim bottomMargin_mm As Double = dsu.BottomMargin
        Dim topMargin_mm As Double = dsu.TopMargin
        Return New Coordinates(designViewPoint, viewHeight_mm, leftMargin_mm, topMargin_mm)
    End Function

    ''' <summary>
    ''' Converts model coordinates to a surface point, using the surface height and the left and
    ''' top margins as they are on dsu when it is called. Every drawing method calls it, so
    ''' those values must be set first.
    ''' </summary>
    Public Function ToPointOnDesignView(ByVal alongPoint As Coordinates) As Point3DR
        Dim viewHeight_mm As Double = dsu.SurfaceBounds.Height
        Dim leftMargin_mm As Double = dsu.LeftMargin
        Dim bottomMargin_mm As Double = dsu.BottomMargin
        Dim topMargin_mm As Double = dsu.TopMargin
        Return alongPoint.ToPoint3DR_OnScreenAlong(viewHeight_mm, leftMargin_mm, topMargin_mm)
    End Function

#End Region

End Class

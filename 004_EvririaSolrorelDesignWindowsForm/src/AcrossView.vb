Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections


Partial Public Class AcrossView
    Inherits ViewFormBase


#Region " Fields "

    ''' <summary>
    ''' Scale values that PopulateView saves from the design surface and that both coordinate
    ''' mapping functions read. Until the first populate they are zero, so any mapping done before
    ''' then uses no margins and no height.
    ''' </summary>
    Private _viewHeight As Double
    Private _leftMargin As Double
    Private _topMargin As Double
    Private _bottomMargin As Double
    Private _projectExplorer As ProjectExplorer
    ''' <summary>
    ''' The bay whose cross-section is drawn. It is set through HighlightedBay so that a change
    ''' rebuilds the view.
    ''' </summary>
    Private _highlightedBay As Bay

#End Region


#Region " Properties "

    Public Property ProjectExplorer() As ProjectExplorer
        Get
            Return _projectExplorer
        End Get
        Set(ByVal value As ProjectExplorer)
            _projectExplorer = value
        End Set
    End Property


    Public Property HighlightedBay() As Bay
        Get
            Return _highlightedBay
        End Get
        Set(ByVal value As Bay)
            ' The comparison is by reference, so assigning the bay that is already shown does not
            ' rebuild or redraw anything.
            If value IsNot _highlightedBay Then
                _highlightedBay = value
                SetupView()
            End If
        End Set
    End Property

#End Region


#Region " Setup and Update "

    ''' <summary>
    ''' The parameterless override used by the base view calls the overload with False.
    ''' </summary>
    Public Overrides Sub SetupView()
        SetupView(False)
    End Sub

    Public Overloads Sub SetupView(ByVal isNewDesign As Boolean)
        ' The surface is hidden and its toolbar removed when there is no bay, when the bay has no
        ' supports, or when it is an along-the-building bay. A cross-section is drawn only for the
        ' remaining case.
        If _highlightedBay Is Nothing OrElse _highlightedBay.BaySupports.Count = 0 OrElse _highlightedBay.IsAlongTheBuildingBay Then
            With dsu
                .SurfaceVisible = False
                .Toolbar = DockStyle.None
            End With
        Else
            ' Visibility is captured before repopulating, so the fit-to-window zoom runs only when
            ' the surface is first shown. Later rebuilds keep the user's current zoom.
            Dim wasVisible As Boolean = dsu.SurfaceVisible

            ' The frame is reached by walking up the parents: bay, then Bays, then BuildingBays,
            ' then BuildingDimensionsFrame. A bay placed anywhere else in the hierarchy makes
            ' these casts throw.
            PopulateView(dsu, CType(CType(CType(_highlightedBay.Parent, Bays).Parent, BuildingBays).Parent, BuildingDimensionsFrame), _highlightedBay)

            With dsu
                ' Make it dockable to the left
                .Toolbar = DockStyle.Left

                ' Make it visible
                .SurfaceVisible = True

                ' Zoom in so that view fills space in window
                If wasVisible AndAlso Not isNewDesign Then
                    .InvalidateDesignSurface()
                Else
                    Dim surfaceSize As Rectangle = .SurfaceBounds

                    ' The ratios of surface to control are compared on each axis. For example, a
                    ' 7000 x 3000 surface in a 400 x 300 control gives 10 against 17.5, so
                    ' ZoomHeight is chosen.
                    If surfaceSize.Height / .Height < surfaceSize.Width / .Width Then
                        .ZoomHeight()
                    Else
                        .ZoomWidth()
                    End If
                End If
            End With
        End If
    End Sub

    Public Overloads Sub PopulateView(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame, ByVal bay As Bay)
        Dim project As Project = Projects.Project.SharedInstance

        ' Reset designView
        With designView
            ' Clears the graphics from any earlier populate so that rebuilds do not stack drawings
            ' on top of each other.
            .DeleteAllObjects(False)

            ' Each margin is a fixed 250 plus the matching building offset, rounded to whole units
            ' by CInt. For example, a roof offset of 120.6 gives a top margin of 371.
            .TopMargin = 250 + CInt(project.BuildingDimensions.OffsetFromRoof_mm)
            .RightMargin = 250 + CInt(project.BuildingDimensions.OffsetFromFace2_mm)
            .BottomMargin = 250
            ' The surface width adds both face offsets to the frame length plus 500. For example,
            ' a length of 6000 with offsets of 300 and 200 gives a width of 7000 and a left margin
            ' of 550.
            .LeftMargin = 250 + CInt(project.BuildingDimensions.OffsetFromFace4_mm)

            ' Resize design surface appropriately
            .SurfaceBounds = New Rectangle(0, 0, CInt(CSng(500.0F + frame.Length_mm + (project.BuildingDimensions.OffsetFromFace2_mm + project.BuildingDimensions.OffsetFromFace4_mm))), CInt(CSng(500.0F + frame.HighestDimension_mm)))

            ' Save margins for later use
            _viewHeight = .SurfaceBounds.Height
            ' These values must be stored before any graphic below is built, because every
            ' on-screen point is computed from them.
            _leftMargin = .LeftMargin
            _bottomMargin = .BottomMargin
        End With

        ' Single copies are needed for the polygon conversion of the frame outline.
        Dim viewHeight As Single = CSng(_viewHeight)
        Dim leftMargin As Single = CSng(_leftMargin)
        Dim bottomMargin As Single = CSng(_bottomMargin)

        ' Draw dashed frame
        Dim buildingDimensionsFrameGraphic As New OverlayGraphic(ToPoint3DR_OnScreenAcross(frame.Origin_mm.ToPoint3DR()), frame.AcrossToPolygon2DF.ToPolygon2DF_OnScreenPlan(viewHeight, leftMargin, bottomMargin))
        With buildingDimensionsFrameGraphic
            .Tag = project.BuildingDimensions
            .AllowSelection = False

            ' Printed output gets an opaque light blue fill. On screen the fill is blue at alpha
            ' 15 of 255, a faint tint.
            If IsPrinting Then
                .DefaultFillBrush = Brushes.LightBlue
            Else
                .DefaultFillBrush = New SolidBrush(Color.FromArgb(15, 0, 0, 255))
            End If

            ' Without a pen the frame is drawn as fill only, with no outline.
            .DefaultDrawPen = Nothing
        End With
        designView.DrawingObjects.Add(buildingDimensionsFrameGraphic)

        ' These variables are shared by every rafter in the loop. Each exit path of
        ' GetConnectionDetails assigns both outputs, so no value carries over from the previous
        ' rafter.
        Dim startConnectionAngle_degrees As Double
        Dim startConnectionCutback_mm As Double
        Dim endConnectionAngle_degrees As Double
        Dim endConnectionCutback_mm As Double

        ' Draw column supports
        Dim support As Projects.BaySupport

        For Each support In bay.BaySupports
            ' Supports whose ExcludeFrom value has the 8 bit set are left out of this view.
            If (CInt(support.ExcludeFrom) And 8) <> 8 Then
                Select Case support.SupportType
                    Case BaySupport.SupportTypes.Column, BaySupport.SupportTypes.GablePost
                        ' Add universal column to designView
                        Dim UBSection As Sections.UniversalSection = Sections.Sections.SharedInstance.UniversalSection(support.SectionName)

                        ' A section name not found in the catalogue leaves the member undrawn,
                        ' with no message.
                        If UBSection IsNot Nothing Then
                            With UBSection
                                Dim columnAcrossGraphic As New UniversalColumnAcrossGraphic(ToPoint3DR_OnScreenAcross(support.StartCoordinates_mm), ToPoint3DR_OnScreenAcross(support.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(support.Orientation_Degrees))
                                With columnAcrossGraphic
                                    .Tag = support
                                    .AllowSelection = False
                                End With
                                designView.DrawingObjects.Add(columnAcrossGraphic)
                            End With
                        End If

                    Case BaySupport.SupportTypes.Rafter, BaySupport.SupportTypes.JackRafter
                        Dim UBSection As Sections.UniversalSection = Sections.Sections.SharedInstance.UniversalSection(support.SectionName)

                        If UBSection IsNot Nothing Then
                            ' Each end of the rafter gets its own cutback and angle from whatever
                            ' member meets it there. The rafter's own ID is passed so that it
                            ' never matches itself.
                            GetConnectionDetails(bay, support.StartCoordinates_mm.X, support.StartCoordinates_mm.Y, support.StartCoordinates_mm.Z, support.GlobalMemberID, startConnectionCutback_mm, startConnectionAngle_degrees)

                            GetConnectionDetails(bay, support.EndCoordinates_mm.X, support.EndCoordinates_mm.Y, support.EndCoordinates_mm.Z, support.GlobalMemberID, endConnectionCutback_mm, endConnectionAngle_degrees)

                            With UBSection
                                Dim rafterGraphic As New UniversalBeamAcrossGraphic(ToPoint3DR_OnScreenAcross(support.StartCoordinates_mm), ToPoint3DR_OnScreenAcross(support.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, startConnectionCutback_mm, endConnectionCutback_mm, startConnectionAngle_degrees, endConnectionAngle_degrees)
                                With rafterGraphic
                                    .Tag = support
                                    .AllowSelection = False
                                End With
                                designView.DrawingObjects.Add(rafterGraphic)
                            End With
                        End If
                End Select

            End If
        Next support

        ' Draw purlins
        Dim purlin As BayPurlin
        Dim multiBeamSection As Sections.MultibeamSection
        Dim purlinGraphic As PurlinElevationGraphic

        For Each purlin In bay.BayPurlins
            multiBeamSection = Sections.Sections.SharedInstance.MultibeamSections(purlin.SelectedSectionName)

            ' An unknown section name falls back to the first catalogue entry, so every purlin is
            ' still drawn.
            If multiBeamSection Is Nothing Then multiBeamSection = Sections.Sections.SharedInstance.MultibeamSections(0)

            With multiBeamSection
                ' The label is the distance rounded to whole millimetres. For example, 1234.6
                ' becomes "1235 mm".
                purlinGraphic = New PurlinElevationGraphic(ToPoint3DR_OnScreenAcross(purlin.StartCoordinates_mm), ToPoint3DR_OnScreenAcross(purlin.EndCoordinates_mm), CSng(.SectionDepth_mm), .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, purlin.BackOfWebOnLeft, True, purlin.DimensionFromEavesOnSlope, String.Format("{0:0} mm", purlin.DistanceFrom_mm), purlin.SectionFailed, purlin.AcrossElevationRotation_degrees)
            End With

            With purlinGraphic
                .Tag = purlin
                ' Purlins are the only graphics here that can be moved; the frame and the members
                ' have selection turned off.
                .AllowMove = True
            End With

            designView.DrawingObjects.Add(purlinGraphic)
        Next purlin

    End Sub


    ''' <summary>
    ''' Only repaints the existing graphics. Geometry changes in the bay need SetupView to rebuild
    ''' them.
    ''' </summary>
    Public Overrides Sub UpdateView()
        dsu.InvalidateDesignSurface()
    End Sub

#End Region


#Region " Co-ordinate Mapping Functions "

    ''' <summary>
    ''' Maps a model point to the screen using the saved height and margins.
    ''' </summary>
    Public Function ToPoint3DR_OnScreenAcross(ByVal modelPoint As Point3DR) As Point3DR
        Return modelPoint.ToPoint3DR_OnScreenAcross(_viewHeight, _leftMargin, _bottomMargin)
    End Function


    ''' <summary>
    ''' Maps a screen point back to the model with the same saved values, so the two functions stay
    ''' inverse to each other.
    ''' </summary>
    Public Function ToPoint3DR_OnModelAcross(ByVal screenPoint As Point) As Point3DR
        Return Point3DR.FromPoint_OnScreenAcross(screenPoint, _viewHeight, _leftMargin, _bottomMargin)
    End Function

#End Region


#Region " GetConnectionDetails "

    ''' <summary>
    ''' Scans the bay's supports in order and stops at the first column or jack rafter that meets
    ''' the given joint. If none matches, both outputs are reset to zero.
    ''' </summary>
    Private Sub GetConnectionDetails(ByVal bay As Projects.Bay, ByVal x_mm As Double, ByVal y_mm As Double, ByVal z_mm As Double, ByVal connectedToGlobalMemberID As String, ByRef connectionCutback_mm As Double, ByRef connectionAngle_degrees As Double)
        Dim UBSection As Sections.UniversalSection
        Dim offsetFromCentreOfJoint_mm As Double
        Dim support As Projects.BaySupport

        For Each support In bay.BaySupports

            With support
                If .GlobalMemberID <> connectedToGlobalMemberID Then
                    Select Case .SupportType
                        Case Projects.BaySupport.SupportTypes.Column, BaySupport.SupportTypes.GablePost
                            ' A column matches on the X of its start point alone. The vertical
                            ' distance is checked below.
                            If .StartCoordinates_mm.X = x_mm Then

                                UBSection = Sections.Sections.SharedInstance.UniversalSection(.SectionName)

                                If UBSection IsNot Nothing Then
                                    ' An orientation that is a multiple of 180 gives half the
                                    ' flange width; any other orientation gives half the depth.
                                    ' For example, a 300 deep section with a 150 flange gives 75
                                    ' at 0 degrees and 150 at 90 degrees.
                                    If .Orientation_Degrees Mod 180 = 0 Then
                                        connectionCutback_mm = UBSection.FlangeWidth_mm / 2
                                    Else
                                        connectionCutback_mm = UBSection.SectionDepth_mm / 2
                                    End If
                                Else
                                    connectionCutback_mm = 0
                                End If

                                ' Adjust cutback
                                offsetFromCentreOfJoint_mm = System.Math.Abs(.StartCoordinates_mm.Y - y_mm)

                                ' The test holds only when the joint lies between 0 and twice the
                                ' cutback from the column's start Y. For example, with a cutback
                                ' of 150 and a joint 100 away, the cutback becomes 50. A joint 400
                                ' away fails the test and the search moves to the next support.
                                If System.Math.Abs(connectionCutback_mm - offsetFromCentreOfJoint_mm) <= connectionCutback_mm Then
                                    connectionCutback_mm -= offsetFromCentreOfJoint_mm
                                    connectionAngle_degrees = 0
                                    Exit Sub
                                End If
                            End If

                        Case BaySupport.SupportTypes.JackRafter
                            ' And binds tighter than Or, so this matches when either end equals
                            ' the joint exactly in all three coordinates. The comparison is exact
                            ' floating-point equality.
                            If .StartCoordinates_mm.X = x_mm And .StartCoordinates_mm.Y = y_mm And .StartCoordinates_mm.Z = z_mm Or .EndCoordinates_mm.X = x_mm And .EndCoordinates_mm.Y = y_mm And .EndCoordinates_mm.Z = z_mm Then
                                connectionCutback_mm = 0
                                ' The angle comes from the jack rafter's screen-space endpoints,
                                ' so it is measured in screen orientation.
                                connectionAngle_degrees = Line2DF.AngleF(ToPoint3DR_OnScreenAcross(.StartCoordinates_mm).ToPointF, ToPoint3DR_OnScreenAcross(.EndCoordinates_mm).ToPointF)
                                Exit Sub
                            End If
                    End Select
                End If
            End With

        Next support

        ' With no column or jack rafter at the joint, the end is drawn square with no cutback.
        connectionCutback_mm = 0
        connectionAngle_degrees = 0
    End Sub

#End Region


End Class

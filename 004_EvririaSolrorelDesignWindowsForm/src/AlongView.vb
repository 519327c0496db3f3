Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Sections

Public Class AlongView

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Private _viewHeight As Double
	Private _leftMargin As Double
	Private _topMargin As Double		' Not used
	Private _bottomMargin As Double


#Region " Properties "

	Private _projectExplorer As ProjectExplorer
	Public Property ProjectExplorer() As ProjectExplorer
		Get
			Return _projectExplorer
		End Get
		Set(ByVal Value As ProjectExplorer)
			_projectExplorer = Value
		End Set
	End Property

	Private _highlightedBay As Bay
	Public Property HighlightedBay() As Bay
		Get
			Return _highlightedBay
		End Get
		Set(ByVal Value As Bay)
			' Setting the same bay again does nothing; any other value rebuilds the view.
			If Value Is _highlightedBay Then Exit Property
			_highlightedBay = Value
			SetupView()
		End Set
	End Property

#End Region

#Region " Methods "

	Public Overrides Sub SetupView()
		SetupView(False)
	End Sub

	Public Overloads Sub SetupView(ByVal isNewDesign As Boolean)
		' With no bay, no supports, or a bay running across the building, there is nothing to show
		' along the building, so the surface and toolbar are hidden.
		If _highlightedBay Is Nothing OrElse Me._highlightedBay.BaySupports.Count = 0 OrElse Me._highlightedBay.IsAcrossTheBuildingBay Then
			With Me.dsu
				.SurfaceVisible = False
				.Toolbar = DockStyle.None
			End With
			Return
		End If

		' The visibility is read before the rebuild, because a surface that was already showing
		' keeps its current zoom.
		Dim surfaceVisible As Boolean = dsu.SurfaceVisible
		' Walks up the parents from the bay's collection to the frame; the bay must sit in that
		' exact chain, or the casts fail.
		PopulateView(Me.dsu, DirectCast(DirectCast(DirectCast(_highlightedBay.Parent, Projects.Bays).Parent, Projects.BuildingBays).Parent, Projects.BuildingDimensionsFrame), Me._highlightedBay)
		With Me.dsu
			.Toolbar = DockStyle.Left
			.SurfaceVisible = True

			If Not isNewDesign AndAlso surfaceVisible Then
				.InvalidateDesignSurface()
			Else
				Dim rct As Rectangle = .SurfaceBounds
				' For example, a surface of 10000 by 5000 on a 1000 by 1000 control gives 5
				' against 10, so ZoomHeight is used; equal ratios fall to ZoomWidth.
				If (rct.Height / .Height) < (rct.Width / .Width) Then
					.ZoomHeight()
				Else
					.ZoomWidth()
				End If
			End If
		End With
	End Sub

	Public Sub PopulateView(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame, ByVal bay As Bay)
		Dim currentProject As Project = Project.SharedInstance

        Dim connectionCutback1_mm As Double
        Dim connectionAngle1_Degrees As Double
        Dim connectionCutback2_mm As Double
        Dim connectionAngle2_Degrees As Double

		With designView
			.DeleteAllObjects(False)

			' Each margin is a 250 mm border plus the building's offset on that side, in model
			' millimetres.
			.TopMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromRoof_mm)
			.RightMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace1_mm)
			.BottomMargin = 250
			' The frame origin's Y is subtracted, so a frame starting at Y = -1000 moves the
			' drawing 1000 mm to the right and stays inside the surface.
			.LeftMargin = CInt(250 + currentProject.BuildingDimensions.OffsetFromFace3_mm + -frame.Origin_mm.Y)

			' The 500 covers the two 250 mm borders; for example, a 20000 mm frame with face
			' offsets of 300 and 200 gives a surface 21000 wide.
			.SurfaceBounds = New Rectangle(0, 0, _
			 CInt(500 + frame.Width_mm + (currentProject.BuildingDimensions.OffsetFromFace3_mm + currentProject.BuildingDimensions.OffsetFromFace1_mm)), _
			 CInt(500 + frame.HighestDimension_mm))
			' These cached values feed ToPoint3DR_OnScreenAlong and ToPoint3DR_OnModelAlong, so
			' they must be set before any point is converted below.
			_viewHeight = .SurfaceBounds.Height
			_leftMargin = .LeftMargin
			_bottomMargin = .BottomMargin
		End With

        Dim localViewHeight As Single = CType(_viewHeight, Single)
        Dim localLeftMargin As Single = CType(_leftMargin, Single)
        Dim localBottomMargin As Single = CType(_bottomMargin, Single)
        ' A filled outline of the frame goes behind the members so the building's extent shows; it
        ' cannot be selected.
        Dim overlay As New OverlayGraphic(Me.ToPoint3DR_OnScreenAlong(frame.Origin_mm.ToPoint3DR), frame.AlongToPolygon2DF.ToPolygon2DF_OnScreenPlan(localViewHeight, localLeftMargin, localBottomMargin))
        With overlay
            .Tag = currentProject.BuildingDimensions
            .AllowSelection = False
            ' A print gets opaque light blue, while the screen gets blue at alpha 15 so the
            ' members drawn over it stay readable.
            If IsPrinting Then
                .DefaultFillBrush = Brushes.LightBlue
            Else
                .DefaultFillBrush = New SolidBrush(Color.FromArgb(15, 0, 0, 255))
            End If
            .DefaultDrawPen = Nothing
        End With
        designView.DrawingObjects.Add(overlay)

        Dim support As BaySupport
        With bay
            For Each support In .BaySupports

                With support
                    ' The support is skipped when its ExcludeFrom flags include the Along bit,
                    ' even if other bits are also set.
                    If (.ExcludeFrom And BaySupport.ExcludeFromTypes.AlongView) = BaySupport.ExcludeFromTypes.AlongView Then
                        Continue For
                    End If
                    Select Case .SupportType
                        Case BaySupport.SupportTypes.Column
                            Dim columnSection As UniversalSection = Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                            ' A column whose section name is not in the shared section table is
                            ' not drawn.
                            If columnSection Is Nothing Then Continue For

                            With columnSection
                                Dim universalColumn As New UniversalColumnAlongGraphic(Me.ToPoint3DR_OnScreenAlong(support.StartCoordinates_mm), _
                                 Me.ToPoint3DR_OnScreenAlong(support.EndCoordinates_mm), _
                                 CSng(.SectionDepth_mm), _
                                 CSng(.FlangeWidth_mm), _
                                 CSng(.FlangeThickness_mm), _
                                 CSng(.WebThickness_mm), _
                                 CSng(.RootRadius_mm), _
                                 CSng(support.Orientation_Degrees))
                                With universalColumn
                                    .Tag = support
                                    .AllowSelection = False
                                    designView.DrawingObjects.Add(universalColumn)
                                End With
                            End With

                        ' Rafters and hip rakers share the same graphic; each end is given its own
                        ' cutback and angle from whatever member it meets.
                        Case BaySupport.SupportTypes.Rafter, BaySupport.SupportTypes.HipRaker
                            Dim beamSection As UniversalSection = Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                            If beamSection IsNot Nothing Then
                                Me.GetConnectionDetails(bay, support.StartCoordinates_mm.X, support.StartCoordinates_mm.Y, support.StartCoordinates_mm.Z, support.GlobalMemberID, connectionCutback1_mm, connectionAngle1_Degrees)
                                Me.GetConnectionDetails(bay, support.EndCoordinates_mm.X, support.EndCoordinates_mm.Y, support.EndCoordinates_mm.Z, support.GlobalMemberID, connectionCutback2_mm, connectionAngle2_Degrees)

                                With beamSection
                                    Dim universalBeam As New UniversalBeamAcrossGraphic(Me.ToPoint3DR_OnScreenAlong(support.StartCoordinates_mm), _
                                     Me.ToPoint3DR_OnScreenAlong(support.EndCoordinates_mm), _
                                     CSng(.SectionDepth_mm), CSng(.FlangeWidth_mm), CSng(.FlangeThickness_mm), CSng(.WebThickness_mm), CSng(.RootRadius_mm), connectionCutback1_mm, connectionCutback2_mm, connectionAngle1_Degrees, connectionAngle2_Degrees)
                                    With universalBeam
                                        .Tag = support
                                        .AllowSelection = False
                                        designView.DrawingObjects.Add(universalBeam)
                                    End With
                                End With
                            End If
                    End Select

                End With
            Next support
        End With

		''' *** PURLIN DRAWING
		Dim purlin As Projects.BayPurlin
        Dim section As MultibeamSection
		With bay
			For Each purlin In .BayPurlins

				' When a purlin's selected section is not found, the first multibeam section is
				' used so the purlin still appears.
				section = Sections.Sections.SharedInstance.MultibeamSections(purlin.SelectedSectionName)
				If section Is Nothing Then
					section = Sections.Sections.SharedInstance.MultibeamSections(0)
				End If
				With section
					' The label rounds the distance to whole millimetres, so 1234.6 shows as "1235
					' mm"; SectionFailed is passed so a failed purlin is drawn differently.
					Dim purlinElevation As New PurlinElevationGraphic(Me.ToPoint3DR_OnScreenAlong(purlin.StartCoordinates_mm), Me.ToPoint3DR_OnScreenAlong(purlin.EndCoordinates_mm), CSng(.SectionDepth_mm), .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, purlin.BackOfWebOnLeft, True, purlin.DimensionFromEavesOnSlope, String.Format("{0:0} mm", purlin.DistanceFrom_mm), purlin.SectionFailed, purlin.AlongElevationRotation_degrees)
					With purlinElevation
						.Tag = purlin
						' Purlins are the only objects here that may be moved; supports and the
						' overlay are fixed.
						.AllowMove = True
						designView.DrawingObjects.Add(purlinElevation)
					End With
				End With

			Next purlin
		End With

	End Sub


	''' <summary>
	''' This only repaints the existing drawing objects; the model is read again only through
	''' SetupView.
	''' </summary>
	Public Overrides Sub UpdateView()
		dsu.InvalidateDesignSurface()
	End Sub


	''' <summary>
	''' Valid only after PopulateView has cached the view height and margins;
	''' ToPoint3DR_OnModelAlong reverses this with the same values.
	''' </summary>
	Public Function ToPoint3DR_OnScreenAlong(ByVal modelPoint As Point3DR) As Point3DR
		Return modelPoint.ToPoint3DR_OnScreenAlong(_viewHeight, _leftMargin, _bottomMargin)
	End Function

    Public Function ToPoint3DR_OnModelAlong(ByVal screenPoint As Point) As Point3DR
        Return Point3DR.FromPoint_OnScreenAlong(screenPoint, _viewHeight, _leftMargin, _bottomMargin)
    End Function


	''' <summary>
	''' Finds the member that the beam end at (x, y, z) meets, skipping the beam itself, and returns
	''' through the ByRef parameters how far to cut the end back and at what angle.
	''' </summary>
	Private Sub GetConnectionDetails(ByVal bay As Bay, ByVal x_mm As Double, ByVal y_mm As Double, ByVal z_mm As Double, ByVal connectedToGlobalMemberID As String, ByRef connectionCutback_mm As Double, ByRef connectionAngle_degrees As Double)
        Dim columnSection As UniversalSection
		Dim connectionCutback2_mm As Double
		Dim support As BaySupport

		For Each support In bay.BaySupports
			With support
				If .GlobalMemberID <> connectedToGlobalMemberID Then
					Select Case .SupportType
						Case BaySupport.SupportTypes.Column
							' A column is matched on X alone.
							If .StartCoordinates_mm.X = x_mm Then
								columnSection = Sections.Sections.SharedInstance.UniversalSection(.SectionName)
								If columnSection IsNot Nothing Then
									' Orientation 0 or 180 uses half the depth; 90, for example,
									' uses half the flange width.
									If .Orientation_Degrees Mod 180 = 0 Then
										connectionCutback_mm = columnSection.SectionDepth_mm / 2
									Else
										connectionCutback_mm = columnSection.FlangeWidth_mm / 2
									End If
								Else
									connectionCutback_mm = 0
								End If
								connectionCutback2_mm = Math.Abs(.StartCoordinates_mm.Y - y_mm)
								' This holds only when the end's Y offset from the column lies
								' between 0 and twice the half width. For example, a half depth of
								' 150 with an offset of 50 gives a cutback of 100.
								If Math.Abs(connectionCutback_mm - connectionCutback2_mm) <= connectionCutback_mm Then
									connectionCutback_mm = connectionCutback_mm - connectionCutback2_mm
									connectionAngle_degrees = 0
									Exit Sub
								End If
							End If
						Case BaySupport.SupportTypes.Rafter
							' Needs exact equality of all three coordinates at either end of the
							' other beam; the angle is then measured between that beam's
							' screen-space end points.
							If (.StartCoordinates_mm.X = x_mm And .StartCoordinates_mm.Y = y_mm And .StartCoordinates_mm.Z = z_mm) _
							 Or (.EndCoordinates_mm.X = x_mm And .EndCoordinates_mm.Y = y_mm And .EndCoordinates_mm.Z = z_mm) Then

								connectionCutback_mm = 0
								connectionAngle_degrees = Evriria.Drawing.Line2DF.AngleF(Me.ToPoint3DR_OnScreenAlong(.StartCoordinates_mm).ToPointF, Me.ToPoint3DR_OnScreenAlong(.EndCoordinates_mm).ToPointF)
								Exit Sub
							End If
					End Select
				End If
			End With
		Next support

		' No meeting member gives a square, uncut end.
		connectionCutback_mm = 0
		connectionAngle_degrees = 0

	End Sub

#End Region

End Class

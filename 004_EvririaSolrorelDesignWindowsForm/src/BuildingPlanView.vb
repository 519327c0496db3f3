Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Links.Fastrak
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections


Public Class BuildingPlanView

#Region " Member Variables "

	''' <summary>
	''' Section lookup tables keyed by section name. The constructor takes them from the shared
	''' instance, so every view reads the same tables.
	''' </summary>
	Private _sections As Sections.Sections

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		_sections = Sections.Sections.SharedInstance
	End Sub

#End Region


#Region " Methods "

	''' <summary>
	''' Rebuilds the whole plan from portalTransfer. It clears the surface and sizes it to the
	''' frame's coordinate extents. It then adds one graphic per member, storing the member
	''' itself in Tag. Finally it reselects the graphics whose tags match selectedObjects and
	''' zooms to fit.
	''' </summary>
	Public Overrides Sub SetupDesignView(ByVal portalTransfer As PortalTransfer, ByVal selectedObjects() As Object)

		' clear the design view
		dsu.DeleteAllObjects(False)

		' The margins put the smallest plan coordinate 250 units in from the edge. For
		' example, with a minimum X of 1000 mm the left margin is -750, so X 1000 lands at
		' 250.
		dsu.LeftMargin = 250 - CInt(portalTransfer.MinimumXCoordinate_mm)
		dsu.TopMargin = 250 - CInt(portalTransfer.MinimumYCoordinate_mm)
		' The surface is the plan extent plus 250 on each side. For example, X from 0 to 20000
		' mm and Y from 0 to 10000 mm gives a 20500 by 10500 surface.
		dsu.SurfaceBounds = New Rectangle(0, 0, 500 + CInt(portalTransfer.MaximumXCoordinate_mm - portalTransfer.MinimumXCoordinate_mm), 500 + CInt(portalTransfer.MaximumYCoordinate_mm - portalTransfer.MinimumYCoordinate_mm))

		'get some metrics
		Dim surfaceHeight As Double = dsu.SurfaceBounds.Height
		' These values are read back from the surface just after being assigned above, and
		' every member's start and end points are converted with them. The reads must
		' therefore stay after the margin and bounds assignments.
		Dim leftMargin As Double = dsu.LeftMargin
		Dim bottomMargin As Double = dsu.BottomMargin
		Dim topMargin As Double = dsu.TopMargin

		' get the framegeometry
		With portalTransfer.FrameGeometry

			Dim column As Column
			Dim rafter As Rafter
			Dim gablePost As GablePost
			Dim parapet As Parapet
			Dim hipRafter As HipRaker
			Dim jackRafter As JackRafter

			' plot each column
			For Each column In .ColumnList

				Dim g As GraphicObject

				' Columns are looked up in the column table first and, when absent, in the
				' beam table under the same name. Either way they are drawn with the column
				' plan graphic, which also takes the column's orientation angle.
				Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(column.SectionName)

				If sect Is Nothing Then
					Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(column.SectionName)
					If beamSect Is Nothing Then Continue For
					With beamSect
						g = New UniversalColumnPlanGraphic(column.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 column.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(column.ColumnOrientation_Degrees))
					End With
				Else
					With sect
						g = New UniversalColumnPlanGraphic(column.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 column.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(column.ColumnOrientation_Degrees))
					End With
				End If
				' Tag links the graphic back to its member, which is how
				' FindVisibleObjectsWithTags at the end restores the selection.
				g.Tag = column
				Me.dsu.DrawingObjects.Add(g)
			Next


			' plot each rafter
			For Each rafter In .RafterList

				Dim g As GraphicObject

				' Rafters use the opposite lookup order, beam table first and column table
				' second. They are drawn as beam plan graphics with no orientation angle.
				Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(rafter.SectionName)
				If beamSect Is Nothing Then
					Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(rafter.SectionName)
					With sect
						g = New UniversalBeamPlanGraphic(rafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 rafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				Else
					With beamSect
						g = New UniversalBeamPlanGraphic(rafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 rafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				End If
				g.Tag = rafter
				Me.dsu.DrawingObjects.Add(g)
			Next


			' plot each gablePost
			For Each gablePost In .GablePostList

				Dim g As GraphicObject

				' Gable posts follow the column path: column table first, beam table second,
				' and the column plan graphic with their own orientation angle.
				Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(gablePost.SectionName)

				If sect Is Nothing Then
					Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(gablePost.SectionName)
					With beamSect
						g = New UniversalColumnPlanGraphic(gablePost.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 gablePost.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(gablePost.ColumnOrientation_Degrees))
					End With
				Else
					With sect
						g = New UniversalColumnPlanGraphic(gablePost.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 gablePost.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(gablePost.ColumnOrientation_Degrees))
					End With
				End If
				g.Tag = gablePost
				Me.dsu.DrawingObjects.Add(g)
			Next

			' Plot the parapet beams 27/05/2012
			For Each parapet In .ParapetList
				Dim g As GraphicObject

				' Parapets are also drawn as columns, with the same lookup order and their own
				' orientation angle.
				Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(parapet.SectionName)

				If sect Is Nothing Then
					Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(parapet.SectionName)
					With beamSect
						g = New UniversalColumnPlanGraphic(parapet.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 parapet.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(parapet.ColumnOrientation_Degrees))
					End With
				Else
					With sect
						g = New UniversalColumnPlanGraphic(parapet.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 parapet.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, CSng(parapet.ColumnOrientation_Degrees))
					End With
				End If
				g.Tag = parapet
				Me.dsu.DrawingObjects.Add(g)
			Next

			' Hip rafters, held as HipRaker objects, follow the rafter path: beam table first,
			' column table second, and the beam plan graphic.
			For Each hipRafter In .HipRakerList

				Dim g As GraphicObject
				Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(hipRafter.SectionName)
				If beamSect Is Nothing Then
					Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(hipRafter.SectionName)
					With sect
						g = New UniversalBeamPlanGraphic(hipRafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 hipRafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				Else
					With beamSect
						g = New UniversalBeamPlanGraphic(hipRafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 hipRafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				End If
				g.Tag = hipRafter
				Me.dsu.DrawingObjects.Add(g)
			Next


			' Jack rafters likewise follow the rafter path, with beam table first and the beam
			' plan graphic without an angle.
			For Each jackRafter In .JackRafterList

				Dim g As GraphicObject

				Dim beamSect As Sections.UniversalBeamSection = _sections.UniversalBeamSections(jackRafter.SectionName)
				If beamSect Is Nothing Then
					Dim sect As Sections.UniversalColumnSection = _sections.UniversalColumnSections(jackRafter.SectionName)
					With sect
						g = New UniversalBeamPlanGraphic(jackRafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 jackRafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				Else
					With beamSect
						g = New UniversalBeamPlanGraphic(jackRafter.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 jackRafter.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)
					End With
				End If
				g.Tag = jackRafter
				Me.dsu.DrawingObjects.Add(g)
			Next

			' finally plot the purlins
			Dim l As MemberPurlinList
			' Purlins arrive grouped in per-member lists. Each purlin's section is looked up
			' by name in the multibeam table, and its profile dimensions are passed to the
			' plan graphic.
			For Each l In portalTransfer.PurlinList
				Dim p As Purlin
				For Each p In l.Purlins
					Dim multiBeam As MultibeamSection = _sections.MultibeamSections(p.SectionSize.SectionName)
					If multiBeam Is Nothing Then Continue For
					With multiBeam
						' The label shows the purlin's distance along its member, so a
						' distance of 1500 gives "1500 mm".
						Dim prc As New PurlinPlanGraphic(p.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 p.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 .SectionDepth_mm, .FlangeWidth_mm, _
						 .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, _
						 .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, _
						 .WebIndent_mm, .OuterWebHeight_mm, p.BackOfWebOnLeft, True, True, String.Format("{0} mm", p.DistanceAlongMember_mm), _
						 False, Nothing, False, False, False, 0, 0, Nothing, 0, p.SectionSize.SectionName, Color.Black, 0, 0, "", 0)

						prc.Tag = p
						' Purlins are the only graphics in this method marked as movable.
						prc.AllowMove = True
						Me.dsu.DrawingObjects.Add(prc)
					End With
				Next
			Next

			' finally plot the rails
			Dim m As MemberRailList
			For Each m In portalTransfer.RailList
				Dim r As Rail
				For Each r In m.Rails
					Dim multiBeam As MultibeamSection = _sections.MultibeamSections(r.SectionSize.SectionName)
					With multiBeam
						' Rails use the same multibeam table and profile dimensions as
						' purlins, but they get no label and are not marked movable.
						Dim prc As New RailPlanGraphic(r.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
						 r.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), .SectionDepth_mm, .FlangeWidth_mm, _
						 .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, _
						 .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, .FlangeArcRadiusOuter_mm, _
						 .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm)
						prc.Tag = r
						Me.dsu.DrawingObjects.Add(prc)
					End With
				Next
			Next


			' plot the eaves beams
			Dim k As MemberBeamList
			For Each k In portalTransfer.EavesBeamList
				Dim b As EavesBeam
				For Each b In k.EavesBeams

					' Spaces are removed from the section name before the lookup, so a name
					' written as "AB 12" is searched as "AB12".
					Dim multiBeam As Sections.EavesBeamSection = _sections.EavesBeamSections(b.SectionSize.SectionName.Replace(" ", ""))
					' An eaves beam whose section is not found gets no graphic and raises no
					' message, so it is simply absent from the plan.
					If multiBeam Is Nothing Then
						'Can't find section e.g. USP USP140-75 15 no mod ??
					Else
						With multiBeam
							' The eaves beam graphic also takes the section's slope, converted
							' to Single, along with the top and bottom flange and web
							' dimensions.
							Dim prc As New EavesBeamPlanGraphic(b.StartCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
							 b.EndCoordinates_mm.ToPoint3DR_OnScreenPlan(surfaceHeight, leftMargin, topMargin), _
							 .SectionDepth_mm, .Thickness_mm, .TopFlangeWidth_mm, _
							 .TopFlangeLipHeight_mm, .BottomFlangeWidth_mm, .BottomFlangeLipHeight_mm, _
							 .WebHeight_mm, .WebCentre_mm, .BottomOuterWebHeight_mm, _
							 .ArcRadiusOuter_mm, .ArcRadiusInner_mm, CSng(b.SectionSize.Slope), .WebIndent_mm, .TopOuterWebHeight_mm, .WebIndentHeight_mm)

							prc.Tag = b
							Me.dsu.DrawingObjects.Add(prc)
						End With
					End If
				Next
			Next
		End With


		' set the passed selected items
		With dsu
			' Selection is restored only when the array has a first element that is not
			' Nothing. Otherwise this call selects nothing.
			If Not selectedObjects Is Nothing AndAlso selectedObjects.Length <> 0 AndAlso Not selectedObjects(0) Is Nothing Then .SelectedObjects = .FindVisibleObjectsWithTags(selectedObjects)


			.Toolbar = DockStyle.Left
			.SurfaceVisible = True
			' ZoomAll runs last, after every graphic has been added, so the view fits the
			' finished drawing.
			.ZoomAll()
		End With

	End Sub

	''' <summary>
	''' Converts a point on the design view to plan coordinates. It uses the surface height and
	''' margins last set by SetupDesignView, so it should follow that call.
	''' </summary>
	Public Function ToPointOnPlan(ByVal designViewPoint As System.Drawing.Point) As Coordinates

		Dim surfaceHeight As Double = Me.dsu.SurfaceBounds.Height
		Dim leftMargin As Double = Me.dsu.LeftMargin
		Dim bottomMargin As Double = Me.dsu.BottomMargin
		Dim topMargin As Double = Me.dsu.TopMargin

		Return New Coordinates(designViewPoint, surfaceHeight, leftMargin, topMargin)
	End Function


	''' <summary>
	''' Works the other way: it adds the left margin to X and flips Y, since screen Y grows
	''' downward. With a surface height of 10500 and a top margin of 250, plan Y 10000 maps to
	''' 250 and plan Y 0 maps to 10250. Z passes through unchanged.
	''' </summary>
	Public Function ToPointOnDesignView(ByVal planPoint As Coordinates) As Point3DR

		Dim surfaceHeight As Double = Me.dsu.SurfaceBounds.Height
		Dim leftMargin As Double = Me.dsu.LeftMargin
		Dim bottomMargin As Double = Me.dsu.BottomMargin
		Dim topMargin As Double = Me.dsu.TopMargin


		Dim pnt As New Point3DR(planPoint.x + leftMargin, surfaceHeight - topMargin - planPoint.y, planPoint.z)
		Return pnt
	End Function
#End Region

End Class

Imports System.Data.SqlClient

Imports Evriria.Configuration

Imports Evriria.Attributes
Imports Evriria.Drawing
Imports Evriria.Drawing.Graphics
Imports Evriria.Solrorel.Sections
Imports Evriria.Common
Imports Evriria.Solrorel.Design.Common
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Reports
Imports Evriria.Solrorel.Design.Controls.GraphicObject
Imports Evriria.Solrorel.Design.Controls.GraphicObjects
Imports Evriria.Solrorel.Design.Properties

Partial Public Class PlanView
    Inherits ViewFormBase

#Region "Inner Classes"
    ''' <summary>
    ''' Selects which dimension of SurfaceBounds ExtendDesignView and ShrinkDesignView change:
    ''' Height alters the rectangle's Height and Width alters its Width. X and Y are never
    ''' touched.
    ''' </summary>
    Private Enum DirectionMode
        Height
        Width
    End Enum
#End Region

#Region "Private Attributes"
    ''' <summary>
    ''' Surface height copied from SurfaceBounds in PopulateView. Every model-to-screen
    ''' conversion in this class passes it on, so it must be set before any graphic is
    ''' positioned.
    ''' </summary>
    Private _viewHeight As Double
    ''' <summary>
    ''' Single copy of _viewHeight, set in the same step, for the polygon conversions, which are
    ''' called with Single values.
    ''' </summary>
    Private _viewHeightF As Single

    ''' <summary>
    ''' Left margin of the design view, captured in PopulateView and passed to every point and
    ''' polygon conversion.
    ''' </summary>
    Private _leftMargin As Double
    ''' <summary>
    ''' Single copy of _leftMargin, set together with it in PopulateView.
    ''' </summary>
    Private _leftMarginF As Single

    ''' <summary>
    ''' Bottom margin of the design view, captured in PopulateView. In the single-frame case it
    ''' includes the frame's origin Y.
    ''' </summary>
    Private _bottomMargin As Double
    ''' <summary>
    ''' Single copy of _bottomMargin, set together with it in PopulateView.
    ''' </summary>
    Private _bottomMarginF As Single

    Private _projectExplorer As ProjectExplorer

    ''' <summary>
    ''' Frame whose overlay is drawn highlighted. It is compared by reference both in the setter
    ''' and in AddFrameOverlay, so the highlight is reapplied when PopulateView rebuilds the
    ''' overlays.
    ''' </summary>
    Private _highlightedFrame As BuildingDimensionsFrame
    ''' <summary>
    ''' Bay whose overlay is drawn highlighted. It is compared by reference in the setter and in
    ''' AddFrameBayOverlays, so the highlight survives a rebuild.
    ''' </summary>
    Private _highlightedBay As Bay

    ''' <summary>
    ''' Visibility of the whole-building overlay, read when PopulateView creates it and pushed
    ''' to the existing overlay by the property setter.
    ''' </summary>
    Private _viewOverallBuildingDimensionsOverlay As Boolean = True
    ''' <summary>
    ''' Visibility of the per-frame overlays, read by AddFrameOverlay and pushed to existing
    ''' overlays by ViewFrameOverlay.
    ''' </summary>
    Private _viewFrameOverlay As Boolean = True

    ''' <summary>
    ''' Per-face wind zone visibility. AddFrameOverlay picks one of these four by face when it
    ''' creates each zone overlay, so all zones start hidden.
    ''' </summary>
    Private _viewWindZonesForFace1 As Boolean = False
    Private _viewWindZonesForFace2 As Boolean = False
    Private _viewWindZonesForFace3 As Boolean = False
    Private _viewWindZonesForFace4 As Boolean = False


    ''' <summary>
    ''' When set, frame dimension graphics are shown and the surface is widened by the widest
    ''' one. SetupView clears and restores this flag around a rebuild.
    ''' </summary>
    Private _viewFrameDimensions As Boolean = False
    ''' <summary>
    ''' When set, bay dimension graphics are shown and the surface is made taller by the tallest
    ''' one.
    ''' </summary>
    Private _viewBayDimensions As Boolean = False

    Private _viewPurlinFailureHighlights As Boolean = True

    Private _viewPurlinDistances As Boolean = False

    ''' <summary>
    ''' When set, snow drift graphics can be selected and moved and are forced visible. It
    ''' overrides _viewSnowLoadZones whenever a drift is created or re-enabled.
    ''' </summary>
    Private _enableSnowLoadZones As Boolean = False
    ''' <summary>
    ''' Visibility of the snow drifts whenever editing is not enabled.
    ''' </summary>
    Private _viewSnowLoadZones As Boolean = True
    ''' <summary>
    ''' These purlin flags are copied onto every new PurlinPlanGraphic in AddFrameBayPurlins.
    ''' Their setters push them onto the existing graphics.
    ''' </summary>
    Private _viewPurlinCoverZone As Boolean = True
    Private _viewPurlinConnections As Boolean = False
    Private _viewPurlinStays As Boolean = False
    Private _viewPurlinRestraints As Boolean = False
    ''' <summary>
    ''' Controls purlin labels on each purlin graphic and the visibility of the key table.
    ''' Because it also resizes the surface, SetupView clears and restores it around a rebuild.
    ''' </summary>
    Private _viewPurlinLabelsAndKey As Boolean = False

    ''' <summary>
    ''' Read by AddFrameBayPurlins to decide whether purlins are drawn in their section colour
    ''' or in black.
    ''' </summary>
    Private _supportsColor As Boolean = True

#End Region

#Region "Constructors"
    ''' <summary>
    ''' InitializeComponent only sets the dsu colour and the client size. Nothing is drawn until
    ''' SetupView runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Surface height as captured by PopulateView. Later ExtendDesignView or ShrinkDesignView
    ''' calls change SurfaceBounds but not this value, so it reflects the unextended bounds.
    ''' </summary>
    Public ReadOnly Property ViewHeight() As Double
        Get
            Return _viewHeight
        End Get
    End Property

    Public ReadOnly Property ViewHeightF() As Single
        Get
            Return _viewHeightF
        End Get
    End Property

    ''' <summary>
    ''' Left margin as last set by PopulateView.
    ''' </summary>
    Public ReadOnly Property LeftMargin() As Double
        Get
            Return _leftMargin
        End Get
    End Property

    Public ReadOnly Property LeftMarginF() As Single
        Get
            Return _leftMarginF
        End Get
    End Property

    ''' <summary>
    ''' Bottom margin as last set by PopulateView, including the frame origin offset when a
    ''' single frame was drawn.
    ''' </summary>
    Public ReadOnly Property BottomMargin() As Double
        Get
            Return _bottomMargin
        End Get
    End Property

    Public ReadOnly Property BottomMarginF() As Single
        Get
            Return _bottomMarginF
        End Get
    End Property

    Public Property ProjectExplorer() As ProjectExplorer
        Get
            Return _projectExplorer
        End Get
        Set(ByVal value As ProjectExplorer)
            _projectExplorer = value
        End Set
    End Property

    ''' <summary>
    ''' Highlights one frame overlay. Assigning Nothing clears every frame highlight, because no
    ''' frame Is Nothing.
    ''' </summary>
    Public Property HighlightedFrame() As BuildingDimensionsFrame
        Get
            Return _highlightedFrame
        End Get
        Set(ByVal value As BuildingDimensionsFrame)
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim dimensionsFrame As BuildingDimensionsFrame

            ' Reference comparison: assigning the frame that is already highlighted returns at
            ' once, without a loop or a redraw.
            If (value Is _highlightedFrame = False) Then
                _highlightedFrame = value
                ' Every frame of the shared project is visited. The new frame's overlay is
                ' switched on and all others are switched off, so the previous highlight is
                ' cleared in the same pass.
                For Each dimensionsFrame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    graphic = FindVisibleObjectWithTag(dimensionsFrame)
                    If (graphic Is Nothing = False) Then
                        ' The cast relies on the graphic tagged with a frame being the overlay
                        ' from AddFrameOverlay. AddFrame gives the frame dimension graphic no
                        ' tag, so that graphic is never the one matched.
                        overlay = CType(graphic, OverlayGraphic)
                        If (dimensionsFrame Is _highlightedFrame) Then
                            overlay.Highlighted = True
                        Else
                            overlay.Highlighted = False
                        End If
                    End If
                Next
                ' Redraw so the changed Highlighted flags appear.
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Highlights one bay. Both the along-the-building and the across-the-building lists of
    ''' every frame are scanned, so a bay in any frame can be chosen and every other bay overlay
    ''' is cleared in the same pass.
    ''' </summary>
    Public Property HighlightedBay() As Bay
        Get
            Return _highlightedBay
        End Get
        Set(ByVal value As Bay)
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim dimensionsFrame As BuildingDimensionsFrame
            Dim alongTheBuildingBay As Bay
            Dim acrossTheBuildingBay As Bay

            ' Same reference short-circuit as HighlightedFrame. Nothing clears every bay
            ' highlight.
            If (value Is _highlightedBay = False) Then
                _highlightedBay = value
                For Each dimensionsFrame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    For Each alongTheBuildingBay In dimensionsFrame.BuildingBays.AlongTheBuildingBays
                        graphic = FindVisibleObjectWithTag(alongTheBuildingBay)
                        If (graphic Is Nothing = False) Then
                            overlay = CType(graphic, OverlayGraphic)
                            If (alongTheBuildingBay Is _highlightedBay) Then
                                overlay.Highlighted = True
                            Else
                                overlay.Highlighted = False
                            End If
                        End If
                    Next
                    For Each acrossTheBuildingBay In dimensionsFrame.BuildingBays.AcrossTheBuildingBays
                        graphic = FindVisibleObjectWithTag(acrossTheBuildingBay)
                        If (graphic Is Nothing = False) Then
                            overlay = CType(graphic, OverlayGraphic)
                            If (acrossTheBuildingBay Is _highlightedBay) Then
                                overlay.Highlighted = True
                            Else
                                overlay.Highlighted = False
                            End If
                        End If
                    Next
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the whole-building overlay. The filter needs an OverlayGraphic tagged
    ''' with BuildingDimensions, because the purlin key table carries the same tag but is a
    ''' TableGraphic and must not be touched here.
    ''' </summary>
    Public Property ViewOverallBuildingDimensionsOverlay() As Boolean
        Get
            Return _viewOverallBuildingDimensionsOverlay
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewOverallBuildingDimensionsOverlay) Then
                _viewOverallBuildingDimensionsOverlay = value
                Dim graphic As GraphicObject
                Dim tagObject As Object
                ' The search covers the live drawing list, so only graphics created by the
                ' last PopulateView are affected. Later rebuilds read the field instead.
                For Each graphic In Me.dsu.DrawingObjects
                    If (TypeOf graphic Is OverlayGraphic) Then
                        tagObject = graphic.Tag
                        If (tagObject Is Nothing = False) AndAlso (TypeOf tagObject Is BuildingDimensions) Then
                            graphic.Visible = value
                        End If
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides every frame overlay, matched by a BuildingDimensionsFrame tag. Wind zone
    ''' overlays are tagged with ZoneArea and bay overlays with Bay, so neither is affected.
    ''' </summary>
    Public Property ViewFrameOverlay() As Boolean
        Get
            Return _viewFrameOverlay
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewFrameOverlay) Then
                _viewFrameOverlay = value
                Dim graphic As GraphicObject
                Dim tagObject As Object
                For Each graphic In Me.dsu.DrawingObjects
                    If (TypeOf graphic Is OverlayGraphic) Then
                        tagObject = graphic.Tag
                        If (tagObject Is Nothing = False) AndAlso (TypeOf tagObject Is BuildingDimensionsFrame) Then
                            graphic.Visible = value
                        End If
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the face 1 wind zone overlays of every frame. It walks the same
    ''' frame.Index and face path that AddFrameOverlay used to create them, and finds each
    ''' overlay by its ZoneArea tag. The other three face setters differ only in face and field.
    ''' </summary>
    Public Property ViewWindZonesForFace1() As Boolean
        Get
            Return _viewWindZonesForFace1
        End Get
        Set(ByVal value As Boolean)
            Dim face As Project.Faces
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim frame As BuildingDimensionsFrame
            Dim zone As ExternalPressureCoefficientZone
            Dim area As ZoneArea

            If (value <> _viewWindZonesForFace1) Then
                _viewWindZonesForFace1 = value
                face = Project.Faces.Face1
                For Each frame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    If HasWindZoneFace(frame, face) Then
                        For Each zone In Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Item(frame.Index).ExternalPressureCoefficientFaces.Item(face).ExternalPressureCoefficientZones
                            For Each area In zone.ZoneDimensions.ZoneAreas
                                ' FindAnyObjectWithTag is used here, where the highlight setters
                                ' use FindVisibleObjectWithTag, because these overlays are hidden
                                ' whenever the flag is off and still have to be found.
                                graphic = FindAnyObjectWithTag(area)
                                If (graphic Is Nothing = False) Then
                                    overlay = CType(graphic, OverlayGraphic)
                                    overlay.Visible = value
                                End If
                            Next
                        Next
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as ViewWindZonesForFace1, for Face2 and _viewWindZonesForFace2.
    ''' </summary>
    Public Property ViewWindZonesForFace2() As Boolean
        Get
            Return _viewWindZonesForFace2
        End Get
        Set(ByVal value As Boolean)
            Dim face As Project.Faces
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim frame As BuildingDimensionsFrame
            Dim zone As ExternalPressureCoefficientZone
            Dim area As ZoneArea

            If (value <> _viewWindZonesForFace2) Then
                _viewWindZonesForFace2 = value
                face = Project.Faces.Face2
                For Each frame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    If HasWindZoneFace(frame, face) Then
                        For Each zone In Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Item(frame.Index).ExternalPressureCoefficientFaces.Item(face).ExternalPressureCoefficientZones
                            For Each area In zone.ZoneDimensions.ZoneAreas
                                graphic = FindAnyObjectWithTag(area)
                                If (graphic Is Nothing = False) Then
                                    overlay = CType(graphic, OverlayGraphic)
                                    overlay.Visible = value
                                End If
                            Next
                        Next
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as ViewWindZonesForFace1, for Face3 and _viewWindZonesForFace3.
    ''' </summary>
    Public Property ViewWindZonesForFace3() As Boolean
        Get
            Return _viewWindZonesForFace3
        End Get
        Set(ByVal value As Boolean)
            Dim face As Project.Faces
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim frame As BuildingDimensionsFrame
            Dim zone As ExternalPressureCoefficientZone
            Dim area As ZoneArea

            If (value <> _viewWindZonesForFace3) Then
                _viewWindZonesForFace3 = value
                face = Project.Faces.Face3
                For Each frame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    If HasWindZoneFace(frame, face) Then
                        For Each zone In Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Item(frame.Index).ExternalPressureCoefficientFaces.Item(face).ExternalPressureCoefficientZones
                            For Each area In zone.ZoneDimensions.ZoneAreas
                                graphic = FindAnyObjectWithTag(area)
                                If (graphic Is Nothing = False) Then
                                    overlay = CType(graphic, OverlayGraphic)
                                    overlay.Visible = value
                                End If
                            Next
                        Next
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as ViewWindZonesForFace1, for Face4 and _viewWindZonesForFace4.
    ''' </summary>
    Public Property ViewWindZonesForFace4() As Boolean
        Get
            Return _viewWindZonesForFace4
        End Get
        Set(ByVal value As Boolean)
            Dim face As Project.Faces
            Dim graphic As GraphicObject
            Dim overlay As OverlayGraphic
            Dim frame As BuildingDimensionsFrame
            Dim zone As ExternalPressureCoefficientZone
            Dim area As ZoneArea

            If (value <> _viewWindZonesForFace4) Then
                _viewWindZonesForFace4 = value
                face = Project.Faces.Face4
                For Each frame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                    If HasWindZoneFace(frame, face) Then
                        For Each zone In Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Item(frame.Index).ExternalPressureCoefficientFaces.Item(face).ExternalPressureCoefficientZones
                            For Each area In zone.ZoneDimensions.ZoneAreas
                                graphic = FindAnyObjectWithTag(area)
                                If (graphic Is Nothing = False) Then
                                    overlay = CType(graphic, OverlayGraphic)
                                    overlay.Visible = value
                                End If
                            Next
                        Next
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides every FrameDimensionGraphic and widens or narrows the surface by the
    ''' widest one. For example, graphics of width 900 and 1000 change SurfaceBounds.Width by
    ''' 1000. Extend and shrink both measure the graphics present at that moment, so they only
    ''' cancel out when both see the same graphics.
    ''' </summary>
    Public Property ViewFrameDimensions() As Boolean
        Get
            Return _viewFrameDimensions
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewFrameDimensions) Then
                _viewFrameDimensions = value
                ' Holds the largest graphic Width despite its name. It stays 0 when there are
                ' no frame dimension graphics, leaving the bounds unchanged.
                Dim maxHeight As Integer = 0
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    If (TypeOf graphic Is FrameDimensionGraphic) Then
                        graphic.Visible = _viewFrameDimensions

                        If (graphic.Width > maxHeight) Then
                            maxHeight = graphic.Width
                        End If
                    End If
                Next

                ' Turning the flag on adds the width on the right of the bounds, and turning
                ' it off removes the same amount.
                If _viewFrameDimensions Then
                    ExtendDesignView(Me.DesignView, maxHeight, DirectionMode.Width)
                Else
                    ShrinkDesignView(Me.DesignView, maxHeight, DirectionMode.Width)
                End If

                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides every BayDimensionGraphic and changes the surface height by the tallest
    ''' one. For example, a tallest height of 800 turns bounds of height 12500 into 13300 when
    ''' switched on.
    ''' </summary>
    Public Property ViewBayDimensions() As Boolean
        Get
            Return _viewBayDimensions
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewBayDimensions) Then
                _viewBayDimensions = value
                Dim maxHeight As Integer = 0
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    If (TypeOf graphic Is BayDimensionGraphic) Then
                        graphic.Visible = _viewBayDimensions
                        If (graphic.Height > maxHeight) Then
                            maxHeight = graphic.Height
                        End If
                    End If
                Next
                ' Extend when switching on and shrink when switching off, both by the tallest
                ' bay dimension height measured above.
                If _viewBayDimensions Then
                    ExtendDesignView(Me.DesignView, maxHeight, DirectionMode.Height)
                Else
                    ShrinkDesignView(Me.DesignView, maxHeight, DirectionMode.Height)
                End If
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grows SurfaceBounds by amount along one axis. A new Rectangle is assigned because
    ''' SurfaceBounds returns a copy of the structure, so changing a field of that copy would
    ''' not reach the view. For example, (0,0,30500,12500) with amount 800 and Height becomes
    ''' (0,0,30500,13300).
    ''' </summary>
    Private Sub ExtendDesignView(ByVal view As DesignView, ByVal amount As Integer, ByVal direction As DirectionMode)
        Select Case direction
            Case DirectionMode.Height
                With view.SurfaceBounds
                    view.SurfaceBounds = New Rectangle(.X, .Y, .Width, .Height + amount)
                End With
            Case DirectionMode.Width
                With view.SurfaceBounds
                    view.SurfaceBounds = New Rectangle(.X, .Y, .Width + amount, .Height)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Reverses ExtendDesignView: the same amount and direction give back the earlier bounds.
    ''' For example, (0,0,31500,12500) shrunk by 1000 in Width becomes (0,0,30500,12500).
    ''' </summary>
    Private Sub ShrinkDesignView(ByVal view As DesignView, ByVal amount As Integer, ByVal direction As DirectionMode)
        Select Case direction
            Case DirectionMode.Height
                With view.SurfaceBounds
                    view.SurfaceBounds = New Rectangle(.X, .Y, .Width, .Height - amount)
                End With
            Case DirectionMode.Width
                With view.SurfaceBounds
                    view.SurfaceBounds = New Rectangle(.X, .Y, .Width - amount, .Height)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' True when the pressure coefficient data reaches this frame's Index and the given face,
    ''' the same counts AddFrameOverlay checks before creating wind zone overlays.
    ''' </summary>
    Private Function HasWindZoneFace(ByVal frame As BuildingDimensionsFrame, ByVal face As Project.Faces) As Boolean
        Dim pressureFrames As ExternalPressureCoefficientFrames = Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames
        Return (pressureFrames.Count > frame.Index) AndAlso (pressureFrames.Item(frame.Index).ExternalPressureCoefficientFaces.Count > face)
    End Function

    Public Property ViewPurlinFailureHighlights() As Boolean
        Get
            Return _viewPurlinFailureHighlights
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinFailureHighlights = value
        End Set
    End Property

    Public Property ViewPurlinDistances() As Boolean
        Get
            Return _viewPurlinDistances
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinDistances = value
        End Set
    End Property

    ''' <summary>
    ''' Turns snow drift editing on or off. Drift graphics are matched by the full type name of
    ''' their tag, so only tags whose runtime type is exactly SnowLoadCase count, not
    ''' subclasses. Both drifts of a load case share the tag, so both change together.
    ''' </summary>
    Public Property EnableSnowLoadZones() As Boolean
        Get
            Return _enableSnowLoadZones
        End Get
        Set(ByVal value As Boolean)
            If (value <> _enableSnowLoadZones) Then
                _enableSnowLoadZones = value
                Dim obj As Object
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.SnowLoadCase") Then
                        ' While enabled, the drifts can be selected and moved. When disabled,
                        ' both are blocked again.
                        graphic.AllowSelection = _enableSnowLoadZones
                        graphic.AllowMove = _enableSnowLoadZones
                        ' Enabling forces the drifts visible whatever _viewSnowLoadZones
                        ' holds. Disabling returns their visibility to that flag.
                        If _enableSnowLoadZones = True Then
                            graphic.Visible = True
                        Else
                            graphic.Visible = _viewSnowLoadZones
                        End If
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets drift visibility directly and ignores _enableSnowLoadZones, so this setter can hide
    ''' drifts even while editing is enabled. Only drift creation and the enable setter give the
    ''' enable flag precedence.
    ''' </summary>
    Public Property ViewSnowLoadZones() As Boolean
        Get
            Return _viewSnowLoadZones
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewSnowLoadZones) Then
                _viewSnowLoadZones = value
                Dim obj As Object
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.SnowLoadCase") Then
                        graphic.Visible = _viewSnowLoadZones
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the cover zone flag onto every purlin graphic. Purlins are matched by the tag's
    ''' type name being BayPurlin, and AddFrameBayPurlins gives that tag only to
    ''' PurlinPlanGraphic instances, so the double cast holds for the graphics it creates.
    ''' </summary>
    Public Property ViewPurlinCoverZone() As Boolean
        Get
            Return _viewPurlinCoverZone
        End Get
        Set(ByVal value As Boolean)
            Dim obj As Object
            If (value <> _viewPurlinCoverZone) Then
                _viewPurlinCoverZone = value
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.BayPurlin") Then
                        CType(CType(graphic, PurlinPlanGraphic), MultibeamGraphic).ViewPurlinCoverZone = _viewPurlinCoverZone
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the connections flag onto every BayPurlin-tagged purlin graphic.
    ''' Me.ViewPurlinConnections reads back the field just assigned, so each graphic receives
    ''' the new value.
    ''' </summary>
    Public Property ViewPurlinConnections() As Boolean
        Get
            Return _viewPurlinConnections
        End Get
        Set(ByVal value As Boolean)
            Dim obj As Object
            If (value <> _viewPurlinConnections) Then
                _viewPurlinConnections = value
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.BayPurlin") Then
                        CType(CType(graphic, PurlinPlanGraphic), MultibeamGraphic).ViewPurlinConnections = Me.ViewPurlinConnections
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the stays flag onto every purlin graphic in the same way as
    ''' ViewPurlinConnections.
    ''' </summary>
    Public Property ViewPurlinStays() As Boolean
        Get
            Return _viewPurlinStays
        End Get
        Set(ByVal value As Boolean)
            Dim obj As Object
            If (value <> _viewPurlinStays) Then
                _viewPurlinStays = value
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.BayPurlin") Then
                        CType(CType(graphic, PurlinPlanGraphic), MultibeamGraphic).ViewPurlinStays = Me.ViewPurlinStays
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the restraints flag onto every purlin graphic in the same way as
    ''' ViewPurlinConnections.
    ''' </summary>
    Public Property ViewPurlinRestraints() As Boolean
        Get
            Return _viewPurlinRestraints
        End Get
        Set(ByVal value As Boolean)
            Dim obj As Object
            If (value <> _viewPurlinRestraints) Then
                _viewPurlinRestraints = value
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    obj = graphic.Tag
                    If (obj Is Nothing = False) AndAlso (obj.GetType.ToString = "Evriria.Solrorel.Design.Projects.BayPurlin") Then
                        CType(CType(graphic, PurlinPlanGraphic), MultibeamGraphic).ViewPurlinRestraints = Me.ViewPurlinRestraints
                    End If
                Next
                UpdateView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Switches purlin labels and the key table together and resizes the surface height by the
    ''' tallest table plus the tallest bay dimension graphic. For example, a table 3500 high and
    ''' a bay dimension 800 high change the height by 4300. Bay dimension heights are counted
    ''' whether or not ViewBayDimensions is on.
    ''' </summary>
    Public Property ViewPurlinLabelsAndKey() As Boolean
        Get
            Return _viewPurlinLabelsAndKey
        End Get
        Set(ByVal value As Boolean)
            If (value <> _viewPurlinLabelsAndKey) Then
                _viewPurlinLabelsAndKey = value

                Dim maxHeight As Integer = 0
                Dim maxBayHeight As Integer = 0
                For Each graphic As GraphicObject In Me.dsu.DrawingObjects
                    ' Matches the exact runtime type name, so subclasses of these graphic
                    ' types fall through and are neither toggled nor measured.
                    Select Case graphic.GetType.Name
                        Case "PurlinPlanGraphic"
                            CType(CType(graphic, PurlinPlanGraphic), MultibeamGraphic).ViewPurlinLabelsAndKey = _viewPurlinLabelsAndKey
                        Case "TableGraphic"
                            ' The key table is added by AddPurlinKey, so this finds one table
                            ' per PopulateView.
                            CType(graphic, TableGraphic).Visible = _viewPurlinLabelsAndKey
                            If graphic.Height > maxHeight Then
                                maxHeight = graphic.Height
                            End If
                        Case "BayDimensionGraphic"
                            If graphic.Height > maxBayHeight Then
                                maxBayHeight = graphic.Height
                            End If
                    End Select
                Next

                ' The combined height is added when switching on and removed when switching
                ' off, so both calls must measure the same graphics.
                If _viewPurlinLabelsAndKey Then
                    ExtendDesignView(Me.DesignView, maxHeight + maxBayHeight, DirectionMode.Height)
                Else
                    ShrinkDesignView(Me.DesignView, maxHeight + maxBayHeight, DirectionMode.Height)
                End If

                UpdateView()

            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Read only while purlin graphics are built, so a change shows after the next PopulateView
    ''' and not at once.
    ''' </summary>
    Public Property SupportsCOlor() As Boolean
        Get
            Return _supportsColor
        End Get
        Set(ByVal value As Boolean)
            _supportsColor = value
        End Set
    End Property
#Region "Public Methods"

    ''' <summary>
    ''' Rebuilds an existing design with snow drift editing off.
    ''' </summary>
    Public Overrides Sub SetupView()
        SetupView(False, False)
    End Sub

    ''' <summary>
    ''' Rebuilds with snow drift editing off. isNewDesign decides between zooming to fit and
    ''' keeping the current zoom.
    ''' </summary>
    Public Overloads Sub SetupView(ByVal isNewDesign As Boolean)
        SetupView(isNewDesign, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole plan from the shared project. The three flags that resize the surface
    ''' are saved and cleared first. After PopulateView has replaced SurfaceBounds, setting them
    ''' back then counts as a change, so each setter extends the fresh bounds by the new
    ''' graphics' sizes. Without the clearing, the restore would be a no-op and the new bounds
    ''' would lack that extra room.
    ''' </summary>
    Public Overloads Sub SetupView(ByVal isNewDesign As Boolean, ByVal enableSnowLoadZones As Boolean)
        Dim currentProject As Project
        Dim surfaceVisible As Boolean
        Dim frameDimensions As Boolean = _viewFrameDimensions
        ViewFrameDimensions = False
        Dim bayDimesni As Boolean = _viewBayDimensions
        ViewBayDimensions = False
        Dim viewMemberLabel As Boolean = _viewPurlinLabelsAndKey
        ViewPurlinLabelsAndKey = False
        ' Written to the field, bypassing the EnableSnowLoadZones setter, because the drift
        ' graphics that setter would update are about to be replaced. AddSnowDriftZones reads
        ' this field when it creates the new drifts.
        _enableSnowLoadZones = enableSnowLoadZones
        currentProject = Project.SharedInstance
        ' A zero overall length or width leaves nothing to draw. The surface and toolbar are
        ' hidden, PopulateView is skipped and the previous drawing objects stay in the list.
        If (currentProject.BuildingDimensions.OverallLength_mm = 0 _
        OrElse currentProject.BuildingDimensions.OverallWidth_mm = 0) Then
            With Me.dsu
                .SurfaceVisible = False
                .Toolbar = DockStyle.None
            End With
        Else
            ' Captured before the rebuild to tell whether the surface was already on screen.
            surfaceVisible = Me.dsu.SurfaceVisible
            PopulateView(Me.dsu, Nothing)
            With Me.dsu
                .Toolbar = DockStyle.Left
                .SurfaceVisible = True
                ' An existing design that was already visible keeps its zoom and is only
                ' repainted. A new design, or a surface that was hidden, is zoomed to fit.
                If (Not isNewDesign AndAlso surfaceVisible) Then
                    .InvalidateDesignSurface()
                Else
                    .ZoomAll()
                End If
            End With
        End If
        ' Restoring after the rebuild triggers each setter's extend step against the new
        ' bounds and graphics, as described above.
        ViewFrameDimensions = frameDimensions
        ViewBayDimensions = bayDimesni
        ViewPurlinLabelsAndKey = viewMemberLabel
    End Sub

    ''' <summary>
    ''' Clears the view and rebuilds every graphic. With frame Nothing it draws the whole
    ''' building, its overall overlay and all frames. With a frame it draws only that frame, in
    ''' bounds sized to it. Bounds and margins come first and are cached, because every
    ''' conversion below reads the cached values. After that come the overall overlay, the
    ''' frames, the key table and the snow drifts, in that order.
    ''' </summary>
    Public Sub PopulateView(ByVal designView As DesignView, _
    ByVal frame As BuildingDimensionsFrame)
        Dim currentProject As Project = Project.SharedInstance

        Dim bayDimensionRectangle As Rectangle
        Dim dimensionFont As Font
        Dim gfx As System.Drawing.Graphics
        Dim overlay As OverlayGraphic
        Dim dimensionsFrame As BuildingDimensionsFrame

        With designView
            .DeleteAllObjects(False)
            ' Each margin is 250 plus the offset of its face: Face1 top, Face2 right, Face3
            ' bottom, Face4 left. The bounds add 500 to the overall size. For example, a 30000
            ' by 12000 building gives 30500 by 12500.
            If (frame Is Nothing) Then
                .TopMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace1_mm)
                .RightMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace2_mm)
                .BottomMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace3_mm)
                .LeftMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace4_mm)
                .SurfaceBounds = New Rectangle(0, 0, 500 + currentProject.BuildingDimensions.OverallLength_mm, 500 + currentProject.BuildingDimensions.OverallWidth_mm)
            Else
                .TopMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace1_mm)
                .RightMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace2_mm)
                ' The frame's origin Y is subtracted from the bottom margin. For example, a
                ' Face3 offset of 0 and a frame origin Y of 6000 give 250 - 6000 = -5750.
                .BottomMargin = 250 + currentProject.BuildingDimensions.OffsetFromFace3_mm + -frame.Origin_mm.Y
                .LeftMargin = 250 + CInt(currentProject.BuildingDimensions.OffsetFromFace4_mm)
                ' In the single-frame case the bounds add all four face offsets to the frame
                ' size. For example, a 20000 long frame with offsets of 1000 on faces 4 and 2
                ' gives a width of 500 + 20000 + 2000 = 22500.
                .SurfaceBounds = New Rectangle(0, 0, 500 + frame.Length_mm + _
                (currentProject.BuildingDimensions.OffsetFromFace4_mm + currentProject.BuildingDimensions.OffsetFromFace2_mm), _
                500 + frame.Width_mm + _
                (currentProject.BuildingDimensions.OffsetFromFace3_mm + currentProject.BuildingDimensions.OffsetFromFace1_mm))
            End If
            ' Captured here, before any dimension or key-table extension changes
            ' SurfaceBounds.
            _viewHeight = .SurfaceBounds.Height
            _leftMargin = .LeftMargin
            _bottomMargin = .BottomMargin
        End With
        ' Single copies for the polygon conversions. They must be refreshed together with the
        ' Double values above.
        _viewHeightF = CType(Me._viewHeight, Single)
        _leftMarginF = CType(Me._leftMargin, Single)
        _bottomMarginF = CType(Me._bottomMargin, Single)

        With currentProject.BuildingDimensions
            If (frame Is Nothing) Then
                ' The overall overlay exists only in the whole-building case. It is tagged
                ' with BuildingDimensions so ViewOverallBuildingDimensionsOverlay can find it.
                ' When printing it is filled solid light blue, and on screen it is a faint
                ' translucent blue (alpha 15). It has no outline pen.
                overlay = New OverlayGraphic(ToPoint3DR_OnScreenPlan(.OverallOrigin_mm.ToPoint3DR), .PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF))
                With overlay
                    .Tag = currentProject.BuildingDimensions
                    .AllowSelection = False
                    .AllowHighlight = True
                    If IsPrinting Then
                        CType(overlay, ShapeGraphic).DefaultFillBrush = Brushes.LightBlue
                    Else
                        CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(15, 0, 0, 255))
                    End If
                    CType(overlay, ShapeGraphic).DefaultDrawPen = Nothing
                    .Visible = _viewOverallBuildingDimensionsOverlay
                End With
                designView.DrawingObjects.Add(overlay)
            End If

            ' Empty tells AddFrame that bay dimensions have not yet been added. AddFrame
            ' receives the rectangle ByRef, so whatever it stores there is seen by later
            ' frames and by AddPurlinKey.
            bayDimensionRectangle = Rectangle.Empty
            ' A screen Graphics used only for measuring text in AddFrame. It is disposed once
            ' all frames are added.
            gfx = Me.CreateGraphics
            ' One dimension font at size 270, shared by the dimension graphics of every frame.
            dimensionFont = New Font("Arial", 270)

            If (frame Is Nothing) Then
                For Each dimensionsFrame In .BuildingDimensionsFrames
                    AddFrame(designView, _
                             dimensionsFrame, _
                             gfx, _
                             dimensionFont, _
                             bayDimensionRectangle)
                Next
            Else
                AddFrame(designView, _
                             frame, _
                             gfx, _
                             dimensionFont, _
                             bayDimensionRectangle)
            End If


            gfx.Dispose()
            ' Placed after the frames because the table is positioned below the rectangle they
            ' fill.
            AddPurlinKey(designView, bayDimensionRectangle)
        End With
        ' Drifts are always taken from the project's full set of snow load cases, even when
        ' only one frame is drawn.
        AddSnowDriftZones(designView, currentProject.SnowLoadCases)

    End Sub

    ''' <summary>
    ''' Adds the purlin key table built from the project's purlin summary data set. Its height
    ''' is (row count + 1) × 500, so 6 rows give 3500, and its width is fixed at 20000. It sits
    ''' 200 below the bottom edge of bayDimensionRectangle, and an empty rectangle puts it at
    ''' (0, 200).
    ''' </summary>
    Public Sub AddPurlinKey(ByVal designView As DesignView, ByVal bayDimensionRectangle As Rectangle)
        Dim location As Point
        Dim tableRowHeight_Mm As Integer
        Dim designHeight_Mm As Integer
        Dim tableSize As Size
        Dim keyTable As TableGraphic
        Dim ds As DataSet
        Dim numberOfBays As Integer
        Dim dimensions As BuildingDimensions

        dimensions = Project.SharedInstance.BuildingDimensions
        ds = dimensions.CreatePurlinSummaryDataSet()
        ' Only the first table of the data set is counted, and one extra row is added to its
        ' row count.
        numberOfBays = ds.Tables.Item(0).Rows.Count + 1
        tableRowHeight_Mm = 500
        designHeight_Mm = numberOfBays * tableRowHeight_Mm

        location.X = bayDimensionRectangle.X
        location.Y = bayDimensionRectangle.Y + bayDimensionRectangle.Height + 200

        tableSize = New Size(20000, designHeight_Mm)

        keyTable = New TableGraphic(location, tableSize) With {.DataSet = ds, .RowHeight = tableRowHeight_Mm}
        ' Shares the BuildingDimensions tag with the overall overlay. The overlay toggle
        ' filters on OverlayGraphic, so it leaves this table alone.
        keyTable.Tag = dimensions
        keyTable.AllowSelection = False
        ' The table starts with the current label flag. ViewPurlinLabelsAndKey finds it later
        ' by its TableGraphic type name.
        keyTable.Visible = _viewPurlinLabelsAndKey
        designView.DrawingObjects.Add(keyTable)
        ' Assigns the value the flag already holds, so the setter's change check makes this do
        ' nothing. The table's later visibility and the surface growth come from real flag
        ' changes, including SetupView's restore.
        ViewPurlinLabelsAndKey = keyTable.Visible
    End Sub

    ''' <summary>
    ''' Adds one frame's graphics in a fixed order: overlay and wind zones, supports, bay
    ''' overlays, purlins, then the frame width dimension. Bay dimension graphics are added only
    ''' while bayDimensionRectangle is still empty, so across a PopulateView only the first
    ''' frame that fills it gets them.
    ''' </summary>
    Public Sub AddFrame(ByVal designView As DesignView, _
                        ByVal frame As BuildingDimensionsFrame, _
                        ByVal gfx As System.Drawing.Graphics, _
                        ByVal dimensionFont As Font, _
                        ByRef bayDimensionRectangle As Rectangle)
        Dim textSize As SizeF

        textSize = gfx.MeasureString(frame.Width_mm.ToString, dimensionFont)
        ' The label is the frame width. The graphic is placed at the frame's screen origin
        ' moved by the frame length in X and by minus the frame width in Y, and the frame
        ' width is also passed as one of its size arguments.
        Dim frameDimension As FrameDimensionGraphic = New FrameDimensionGraphic(frame.Width_mm.ToString, dimensionFont, Color.Black, Me.ToPoint3DR_OnScreenPlan(frame.Origin_mm.ToPoint3DR).X + frame.Length_mm, Me.ToPoint3DR_OnScreenPlan(frame.Origin_mm.ToPoint3DR).Y - frame.Width_mm, 1000, CInt(frame.Width_mm), 0)
        ' Starts in the current flag state. ViewFrameDimensions later toggles it and widens
        ' the surface by its width.
        frameDimension.Visible = _viewFrameDimensions

        AddFrameOverlay(designView, frame)
        AddFrameBaySupports(designView, frame)
        AddFrameBayOverlays(designView, frame)
        AddFrameBayPurlins(designView, frame)

        ' Added after the purlins, so it follows them in DrawingObjects.
        designView.DrawingObjects.Add(frameDimension)

        ' After the first fill the rectangle is no longer empty, so later frames skip their
        ' bay dimension graphics.
        If bayDimensionRectangle.IsEmpty Then
            AddDimensionGraphics(designView, frame, gfx, bayDimensionRectangle)
        End If
    End Sub

    ''' <summary>
    ''' Adds one BayDimensionGraphic under each along-the-building bay of the frame: it spans the
    ''' bay on screen from the bay origin and is captioned with the bay size, measured with gfx
    ''' in a size 270 font. The graphics start in the current ViewBayDimensions state, which
    ''' later toggles them. bayDimensionRectangle receives the screen rectangle they fill
    ''' together, so the key table goes below it.
    ''' </summary>
    Public Sub AddDimensionGraphics(ByVal designView As DesignView, _
                                    ByVal frame As BuildingDimensionsFrame, _
                                    ByVal gfx As System.Drawing.Graphics, _
                                    ByRef bayDimensionRectangle As Rectangle)
        Dim dimensionFont As Font = New Font("Arial", 270)
        Dim bayOrigin As Point3DR
        Dim bayDimension As BayDimensionGraphic
        Dim bayRectangle As Rectangle

        For Each alongTheBuildingBay As Bay In frame.BuildingBays.AlongTheBuildingBays
            bayOrigin = Me.ToPoint3DR_OnScreenPlan(alongTheBuildingBay.BayOrigin_mm.ToPoint3DR)
            bayDimension = New BayDimensionGraphic(alongTheBuildingBay.BaySize_mm.ToString, dimensionFont, Color.Black, _
                                                   gfx.MeasureString(alongTheBuildingBay.BaySize_mm.ToString, dimensionFont), _
                                                   1000, CInt(alongTheBuildingBay.BaySize_mm), CInt(bayOrigin.X), CInt(bayOrigin.Y), 0)
            bayDimension.AllowSelection = False
            bayDimension.Visible = _viewBayDimensions
            designView.DrawingObjects.Add(bayDimension)

            bayRectangle = New Rectangle(bayDimension.Position, bayDimension.Size)
            If bayDimensionRectangle.IsEmpty Then
                bayDimensionRectangle = bayRectangle
            Else
                bayDimensionRectangle = Rectangle.Union(bayDimensionRectangle, bayRectangle)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a frame's translucent overlay and then one overlay per wind zone area for each face
    ''' that has pressure coefficient data for this frame.
    ''' </summary>
    Public Sub AddFrameOverlay(ByVal designView As DesignView, _
                               ByVal frame As BuildingDimensionsFrame)
        Dim pressureFrames As ExternalPressureCoefficientFrames
        Dim overlay As OverlayGraphic
        Dim face As Project.Faces
        Dim pressureFaces As ExternalPressureCoefficientFaces
        Dim zone As ExternalPressureCoefficientZone
        Dim area As ZoneArea

        With Me
            overlay = New OverlayGraphic(.ToPoint3DR_OnScreenPlan(frame.Origin_mm.ToPoint3DR), frame.PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF))
            With overlay
                .Tag = frame
                .AllowSelection = False
                .AllowHighlight = True
                ' Reapplies a highlight set before the rebuild, because the setter only
                ' reaches graphics that already exist.
                If (Object.ReferenceEquals(frame, _highlightedFrame)) Then
                    .Highlighted = True
                End If
                ' Even and odd frame numbers get different translucency on screen: frame 2
                ' gets alpha 25 and frame 3 gets alpha 35. When printing both are solid light
                ' blue.
                If (frame.FrameNumber Mod 2 = 0) Then
                    If IsPrinting Then
                        CType(overlay, ShapeGraphic).DefaultFillBrush = Brushes.LightBlue
                    Else
                        CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(25, 0, 0, 255))
                    End If
                Else
                    If IsPrinting Then
                        CType(overlay, ShapeGraphic).DefaultFillBrush = Brushes.LightBlue
                    Else
                        CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(35, 0, 0, 255))
                    End If
                End If
                CType(overlay, ShapeGraphic).DefaultDrawPen = Nothing
                ' Starts in the current flag state, which ViewFrameOverlay changes later.
                .Visible = _viewFrameOverlay
            End With
            designView.DrawingObjects.Add(overlay)

            'Wind zones
            pressureFrames = Project.SharedInstance.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames

            ' Wind zones are added only when the pressure frames reach this frame's Index. For
            ' example, with a Count of 3 a frame with Index 3 gets none.
            If (pressureFrames.Count > frame.Index) Then
                face = Project.Faces.Face1
                ' Steps face from Face1 upward while it is at most 3. The face value also
                ' indexes the faces collection, and faces at or beyond its Count are skipped.
                Do
                    pressureFaces = pressureFrames.Item(frame.Index).ExternalPressureCoefficientFaces

                    If (pressureFaces.Count > face) Then
                        For Each zone In pressureFaces.Item(face).ExternalPressureCoefficientZones
                            For Each area In zone.ZoneDimensions.ZoneAreas
                                ' Each zone area gets its own overlay, anchored at the frame
                                ' origin and shaped by the area polygon. Its ZoneArea tag is
                                ' how the ViewWindZonesForFace setters find it.
                                overlay = New OverlayGraphic(.ToPoint3DR_OnScreenPlan(frame.Origin_mm.ToPoint3DR), area.PlanPolygon.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF))
                                With overlay
                                    .Tag = area
                                    .AllowSelection = False
                                    ' Visibility comes from the flag for the face being
                                    ' processed, so all four face flags take part during
                                    ' creation.
                                    Select Case face
                                        Case Project.Faces.Face1
                                            .Visible = _viewWindZonesForFace1
                                        Case Project.Faces.Face2
                                            .Visible = _viewWindZonesForFace2
                                        Case Project.Faces.Face3
                                            .Visible = _viewWindZonesForFace3
                                        Case Project.Faces.Face4
                                            .Visible = _viewWindZonesForFace4
                                    End Select

                                    ' The fill depends on the zone string, and every fill uses
                                    ' alpha 100. A, AU and AL share one colour. Any other
                                    ' string matches no case and gets no fill assigned here.
                                    Select Case zone.ZoneString_Original
                                        Case "A", "AU", "AL"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 255, 192, 192))
                                        Case "B"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 255, 255, 192))
                                        Case "C"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 192, 255, 192))
                                        Case "D"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 192, 255, 255))
                                        Case "E"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 192, 192, 255))
                                        Case "F"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 255, 192, 255))
                                        Case "G"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 255, 64, 64))
                                        Case "H"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 255, 255, 64))
                                        Case "I"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 64, 255, 64))
                                        Case "J"
                                            CType(overlay, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(100, 64, 255, 255))
                                    End Select
                                End With
                                designView.DrawingObjects.Add(overlay)
                            Next
                        Next
                    End If
                    face += 1
                Loop While face <= 3
            End If


        End With
    End Sub

    ''' <summary>
    ''' Draws the supports of both bay lists, skipping any support excluded from the view and
    ''' any whose section name is not found in the shared Sections. Along the building, Column
    ''' gives a column graphic and Rafter or HipRaker give a beam graphic.
    ''' Across the building, Column and GablePost give a column graphic and JackRafter gives a
    ''' beam graphic. Other support types are not drawn.
    ''' </summary>
    Public Sub AddFrameBaySupports(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame)
        Dim universalBeamGraphic As UniversalBeamPlanGraphic
        Dim universalColumnGraphic As UniversalColumnPlanGraphic
        Dim section As UniversalSection
        Dim bays As BuildingBays = frame.BuildingBays
        Dim alongTheBuildingBay As Bay
        Dim acrossTheBuildingBay As Bay

        For Each alongTheBuildingBay In bays.AlongTheBuildingBays
            Dim buildingFrameAlongtheBuildingBaySupports As BaySupports = alongTheBuildingBay.BaySupports
            Dim buildingFrameAlongtheBuildingBaySupport As BaySupport

            For Each buildingFrameAlongtheBuildingBaySupport In buildingFrameAlongtheBuildingBaySupports
                With buildingFrameAlongtheBuildingBaySupport
                    ' True when the View bit is set, whatever other flags ExcludeFrom holds.
                    ' The empty branch means excluded supports add nothing.
                    If ((.ExcludeFrom And BaySupport.ExcludeFromTypes.PlanView) = BaySupport.ExcludeFromTypes.PlanView) Then
                    Else
                        Select Case .SupportType
                            Case BaySupport.SupportTypes.Column
                                section = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                                If section Is Nothing = False Then
                                    With section
                                        ' Columns get screen-converted end points, the
                                        ' section's geometry and the support's orientation in
                                        ' degrees.
                                        universalColumnGraphic = New UniversalColumnPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBaySupport.StartCoordinates_mm), Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBaySupport.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, buildingFrameAlongtheBuildingBaySupport.Orientation_Degrees)
                                    End With
                                    universalColumnGraphic.Tag = buildingFrameAlongtheBuildingBaySupport
                                    universalColumnGraphic.AllowSelection = False
                                    designView.DrawingObjects.Add(universalColumnGraphic)
                                End If
                            Case BaySupport.SupportTypes.Rafter, _
                                 BaySupport.SupportTypes.HipRaker
                                section = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                                If section Is Nothing = False Then
                                    With section
                                        ' Beam graphics get no orientation argument, unlike
                                        ' column graphics.
                                        universalBeamGraphic = New UniversalBeamPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBaySupport.StartCoordinates_mm), Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBaySupport.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)

                                        ' The DXF coordinates keep the raw model millimetres,
                                        ' unlike the screen-converted points passed to the
                                        ' constructor.
                                        universalBeamGraphic.StartCoordinatesForDXF_mm = buildingFrameAlongtheBuildingBaySupport.StartCoordinates_mm
                                        universalBeamGraphic.EndCoordinatesForDXF_mm = buildingFrameAlongtheBuildingBaySupport.EndCoordinates_mm

                                    End With
                                    universalBeamGraphic.Tag = buildingFrameAlongtheBuildingBaySupport
                                    universalBeamGraphic.AllowSelection = False
                                    designView.DrawingObjects.Add(universalBeamGraphic)
                                End If
                        End Select
                    End If
                End With
            Next
        Next

        For Each acrossTheBuildingBay In bays.AcrossTheBuildingBays
            Dim buildingFrameAcrosstheBuildingBaySupports As BaySupports = acrossTheBuildingBay.BaySupports
            Dim buildingFrameAcrosstheBuildingBaySupport As BaySupport

            For Each buildingFrameAcrosstheBuildingBaySupport In buildingFrameAcrosstheBuildingBaySupports
                With buildingFrameAcrosstheBuildingBaySupport
                    If ((.ExcludeFrom And BaySupport.ExcludeFromTypes.PlanView) = BaySupport.ExcludeFromTypes.PlanView) Then
                    Else
                        Select Case .SupportType
                            ' Across-the-building bays also draw GablePost supports as column
                            ' graphics.
                            Case BaySupport.SupportTypes.Column, _
                                 BaySupport.SupportTypes.GablePost
                                section = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                                If section Is Nothing = False Then
                                    With section
                                        universalColumnGraphic = New UniversalColumnPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBaySupport.StartCoordinates_mm), Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBaySupport.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm, buildingFrameAcrosstheBuildingBaySupport.Orientation_Degrees)
                                    End With
                                    universalColumnGraphic.Tag = buildingFrameAcrosstheBuildingBaySupport
                                    universalColumnGraphic.AllowSelection = False
                                    designView.DrawingObjects.Add(universalColumnGraphic)
                                End If
                            Case BaySupport.SupportTypes.JackRafter
                                section = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(.SectionName)
                                If section Is Nothing = False Then
                                    With section
                                        universalBeamGraphic = New UniversalBeamPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBaySupport.StartCoordinates_mm), Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBaySupport.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .FlangeThickness_mm, .WebThickness_mm, .RootRadius_mm)

                                        ' As for the along-the-building beams, the DXF
                                        ' coordinates stay in model millimetres.
                                        universalBeamGraphic.StartCoordinatesForDXF_mm = buildingFrameAcrosstheBuildingBaySupport.StartCoordinates_mm
                                        universalBeamGraphic.EndCoordinatesForDXF_mm = buildingFrameAcrosstheBuildingBaySupport.EndCoordinates_mm
                                    End With
                                    universalBeamGraphic.Tag = buildingFrameAcrosstheBuildingBaySupport
                                    universalBeamGraphic.AllowSelection = False
                                    designView.DrawingObjects.Add(universalBeamGraphic)
                                End If
                        End Select
                    End If
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds one overlay per bay, with no default fill and no pen, so it is invisible until
    ''' highlighted and then shows an alpha 60 blue fill. The Bay tag lets the HighlightedBay
    ''' setter find it.
    ''' </summary>
    Public Sub AddFrameBayOverlays(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame)
        Dim bayGraphic As OverlayGraphic
        Dim buildingFrameAlongtheBuildingBay As Bay
        Dim buildingFrameAcrosstheBuildingBay As Bay

        For Each buildingFrameAlongtheBuildingBay In frame.BuildingBays.AlongTheBuildingBays
            bayGraphic = New OverlayGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBay.BayOrigin_mm.ToPoint3DR), buildingFrameAlongtheBuildingBay.PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF))
            With bayGraphic
                .Tag = buildingFrameAlongtheBuildingBay
                .AllowSelection = False
                .AllowHighlight = True
                CType(bayGraphic, ShapeGraphic).HighlightedFillBrush = New SolidBrush(Color.FromArgb(60, 0, 0, 255))
                ' Reapplies a bay highlight set before the rebuild.
                If Object.ReferenceEquals(buildingFrameAlongtheBuildingBay, _highlightedBay) Then
                    .Highlighted = True
                End If
                CType(bayGraphic, ShapeGraphic).DefaultFillBrush = Nothing
                CType(bayGraphic, ShapeGraphic).DefaultDrawPen = Nothing
            End With
            designView.DrawingObjects.Add(bayGraphic)
        Next

        For Each buildingFrameAcrosstheBuildingBay In frame.BuildingBays.AcrossTheBuildingBays
            bayGraphic = New OverlayGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBay.BayOrigin_mm.ToPoint3DR), buildingFrameAcrosstheBuildingBay.PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF))
            With bayGraphic
                .Tag = buildingFrameAcrosstheBuildingBay
                .AllowSelection = False
                .AllowHighlight = True
                CType(bayGraphic, ShapeGraphic).HighlightedFillBrush = New SolidBrush(Color.FromArgb(60, 0, 0, 255))
                If Object.ReferenceEquals(buildingFrameAcrosstheBuildingBay, _highlightedBay) Then
                    .Highlighted = True
                End If
                CType(bayGraphic, ShapeGraphic).DefaultFillBrush = Nothing
                CType(bayGraphic, ShapeGraphic).DefaultDrawPen = Nothing
            End With
            designView.DrawingObjects.Add(bayGraphic)
        Next
    End Sub

    ''' <summary>
    ''' Adds a PurlinPlanGraphic for every purlin in both bay lists. The two lists differ in
    ''' their fallbacks: along-the-building purlins with an unknown section use the first
    ''' multibeam section and turn black only when printing without colour, while
    ''' across-the-building purlins with an unknown section are skipped and turn black whenever
    ''' colour is off.
    ''' </summary>
    Public Sub AddFrameBayPurlins(ByVal designView As DesignView, ByVal frame As BuildingDimensionsFrame)
        Dim section As MultibeamSection
        Dim clr As Color
        Dim buildingFramePurlinGraphic As PurlinPlanGraphic
        Dim bays As BuildingBays = frame.BuildingBays
        Dim alongTheBuildingBay As Bay
        Dim acrossTheBuildingBay As Bay

        For Each alongTheBuildingBay In bays.AlongTheBuildingBays
            Dim buildingFrameAlongtheBuildingBayPurlins As BayPurlins = alongTheBuildingBay.BayPurlins
            Dim buildingFrameAlongtheBuildingBayPurlin As BayPurlin

            For Each buildingFrameAlongtheBuildingBayPurlin In buildingFrameAlongtheBuildingBayPurlins
                ' Black is used only when colour is off and the view is printing. On screen
                ' the section colour is always kept.
                If _supportsColor = False AndAlso IsPrinting Then
                    clr = Color.Black
                Else
                    clr = buildingFrameAlongtheBuildingBayPurlin.SectionColor
                End If

                With buildingFrameAlongtheBuildingBayPurlin
                    ' When the selected section name is not found, the first multibeam section
                    ' is used, so every along-the-building purlin is drawn.
                    section = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections.Item(.SelectedSectionName)
                    If section Is Nothing Then
                        section = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections.Item(0)
                    End If
                End With

                With section
                    ' End points and the cover zone polygon are converted to screen space. The
                    ' label is the DistanceFrom value formatted with no decimals, so 2437.6
                    ' becomes "2438 mm". SectionFailed, the restraints, the spans and the run
                    ' number are passed through unchanged.
                    buildingFramePurlinGraphic = New PurlinPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBayPurlin.StartCoordinates_mm), _
                    Me.ToPoint3DR_OnScreenPlan(buildingFrameAlongtheBuildingBayPurlin.EndCoordinates_mm), _
                    .SectionDepth_mm, .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, _
                    .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, buildingFrameAlongtheBuildingBayPurlin.BackOfWebOnLeft, _
                    True, _
                    True, String.Format("{0:0} mm", buildingFrameAlongtheBuildingBayPurlin.DistanceFrom_mm), buildingFrameAlongtheBuildingBayPurlin.SectionFailed, _
                    buildingFrameAlongtheBuildingBayPurlin.CoverZoneOnPlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF), _
                    buildingFrameAlongtheBuildingBayPurlin.SleevedToPreviousBayPurlin, buildingFrameAlongtheBuildingBayPurlin.IsPurlinInStartBay, buildingFrameAlongtheBuildingBayPurlin.RafterStay, _
                    buildingFrameAlongtheBuildingBayPurlin.SelectedNumberOfRestraintsA, buildingFrameAlongtheBuildingBayPurlin.SelectedNumberOfRestraintsB, buildingFrameAlongtheBuildingBayPurlin.SpanType, buildingFrameAlongtheBuildingBayPurlin.CentresUpSlopeOnPlan_mm, buildingFrameAlongtheBuildingBayPurlin.MultibeamSectionKey, _
                    clr, buildingFrameAlongtheBuildingBayPurlin.SpanA_mm, buildingFrameAlongtheBuildingBayPurlin.SpanB_mm, buildingFrameAlongtheBuildingBayPurlin.RestraintType, buildingFrameAlongtheBuildingBayPurlin.PurlinRunNumber)

                    ' DXF end points stay in model millimetres.
                    buildingFramePurlinGraphic.StartCoordinatesForDXF_mm = buildingFrameAlongtheBuildingBayPurlin.StartCoordinates_mm
                    buildingFramePurlinGraphic.EndCoordinatesForDXF_mm = buildingFrameAlongtheBuildingBayPurlin.EndCoordinates_mm
                End With

                ' The BayPurlin tag is what the purlin toggle setters match on. The current
                ' toggle flags are copied so the new graphics match them.
                With buildingFramePurlinGraphic
                    .Tag = buildingFrameAlongtheBuildingBayPurlin
                    .AllowMove = True
                    .ViewPurlinCoverZone = _viewPurlinCoverZone
                    .ViewPurlinConnections = _viewPurlinConnections
                    .ViewPurlinStays = _viewPurlinStays
                    .ViewPurlinRestraints = _viewPurlinRestraints
                    .ViewPurlinLabelsAndKey = _viewPurlinLabelsAndKey
                    designView.DrawingObjects.Add(buildingFramePurlinGraphic)
                End With
            Next
        Next

        For Each acrossTheBuildingBay In bays.AcrossTheBuildingBays
            Dim buildingFrameAcrosstheBuildingBayPurlins As BayPurlins = acrossTheBuildingBay.BayPurlins
            Dim buildingFrameAcrosstheBuildingBayPurlin As BayPurlin

            For Each buildingFrameAcrosstheBuildingBayPurlin In buildingFrameAcrosstheBuildingBayPurlins
                ' Across-the-building purlins are skipped entirely when the section name is
                ' not found.
                section = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections.Item(buildingFrameAcrosstheBuildingBayPurlin.SelectedSectionName)

                If section Is Nothing = False Then
                    ' Black whenever colour is off, on screen or in print.
                    If _supportsColor = False _
                    Then
                        clr = Color.Black
                    Else
                        clr = buildingFrameAcrosstheBuildingBayPurlin.SectionColor
                    End If

                    With section
                        buildingFramePurlinGraphic = New PurlinPlanGraphic(Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBayPurlin.StartCoordinates_mm), Me.ToPoint3DR_OnScreenPlan(buildingFrameAcrosstheBuildingBayPurlin.EndCoordinates_mm), .SectionDepth_mm, .FlangeWidth_mm, .MiddleWebHeight_mm, .OverallGaugeThickness_mm, .LipWidth_mm, .LipHeight_mm, .WebArcRadiusOuter_mm, .WebArcRadiusInner_mm, _
                        .FlangeArcRadiusOuter_mm, .FlangeArcRadiusInner_mm, .WebIndent_mm, .OuterWebHeight_mm, buildingFrameAcrosstheBuildingBayPurlin.BackOfWebOnLeft, _
                        True, _
                        True, String.Format("{0:0} mm", buildingFrameAcrosstheBuildingBayPurlin.DistanceFrom_mm), buildingFrameAcrosstheBuildingBayPurlin.SectionFailed, _
                        buildingFrameAcrosstheBuildingBayPurlin.CoverZoneOnPlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF), _
                        buildingFrameAcrosstheBuildingBayPurlin.SleevedToPreviousBayPurlin, buildingFrameAcrosstheBuildingBayPurlin.IsPurlinInStartBay, buildingFrameAcrosstheBuildingBayPurlin.RafterStay, _
                        buildingFrameAcrosstheBuildingBayPurlin.SelectedNumberOfRestraintsA, buildingFrameAcrosstheBuildingBayPurlin.SelectedNumberOfRestraintsB, buildingFrameAcrosstheBuildingBayPurlin.SpanType, buildingFrameAcrosstheBuildingBayPurlin.CentresUpSlopeOnPlan_mm, buildingFrameAcrosstheBuildingBayPurlin.MultibeamSectionKey, clr, _
                        buildingFrameAcrosstheBuildingBayPurlin.SpanA_mm, buildingFrameAcrosstheBuildingBayPurlin.SpanB_mm, buildingFrameAcrosstheBuildingBayPurlin.RestraintType, buildingFrameAcrosstheBuildingBayPurlin.PurlinRunNumber)
                    End With

                    With buildingFramePurlinGraphic
                        .Tag = buildingFrameAcrosstheBuildingBayPurlin
                        .AllowMove = True
                        .ViewPurlinCoverZone = _viewPurlinCoverZone
                        .ViewPurlinConnections = _viewPurlinConnections
                        .ViewPurlinStays = _viewPurlinStays
                        .ViewPurlinRestraints = _viewPurlinRestraints
                        .ViewPurlinLabelsAndKey = _viewPurlinLabelsAndKey
                        designView.DrawingObjects.Add(buildingFramePurlinGraphic)
                    End With
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds one translucent white drift graphic for each snow load case, plus a second one when
    ''' Drift2Applicable. The number passed last is 1 or 2, for the drift it represents. Both
    ''' graphics carry the load case as their tag, so the snow toggles change them together.
    ''' </summary>
    Public Sub AddSnowDriftZones(ByVal designView As DesignView, ByVal snowLoadCases As SnowLoadCases)
        Dim snowDriftGraphic As SnowDriftPlanGraphic
        Dim loadCase As SnowLoadCase

        For Each loadCase In snowLoadCases
            'Add Drift 1
            snowDriftGraphic = New SnowDriftPlanGraphic(Me.ToPoint3DR_OnScreenPlan(loadCase.Drift1_Origin_mm.ToPoint3DR), _
                                                        loadCase.Drift1_PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF), _
                                                        1)
            With snowDriftGraphic
                .Tag = loadCase
                CType(snowDriftGraphic, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(90, 255, 255, 255))
                CType(snowDriftGraphic, ShapeGraphic).DefaultDrawPen = Nothing
                ' Editing on makes the drift selectable, movable and always visible. Editing
                ' off hides or shows it according to _viewSnowLoadZones.
                .AllowSelection = _enableSnowLoadZones
                .AllowMove = _enableSnowLoadZones
                If _enableSnowLoadZones = True Then
                    .Visible = True
                Else
                    .Visible = _viewSnowLoadZones
                End If

            End With
            designView.DrawingObjects.Add(snowDriftGraphic)

            ' The second drift is added only when the load case says it applies, and it uses
            ' its own origin and polygon.
            If loadCase.Drift2Applicable Then
                'Drift 2 with overhanging roof bay
                snowDriftGraphic = New SnowDriftPlanGraphic( _
                                                        Me.ToPoint3DR_OnScreenPlan(loadCase.Drift2_Origin_mm.ToPoint3DR), _
                                                        loadCase.Drift2_PlanToPolygon2DF.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF), _
                                                        2)
                With snowDriftGraphic
                    .Tag = loadCase
                    CType(snowDriftGraphic, ShapeGraphic).DefaultFillBrush = New SolidBrush(Color.FromArgb(90, 255, 255, 255))
                    CType(snowDriftGraphic, ShapeGraphic).DefaultDrawPen = Nothing
                    .AllowSelection = _enableSnowLoadZones
                    .AllowMove = _enableSnowLoadZones
                    If _enableSnowLoadZones = True Then
                        .Visible = True
                    Else
                        .Visible = _viewSnowLoadZones
                    End If

                End With
                designView.DrawingObjects.Add(snowDriftGraphic)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only repaints the surface. No graphics are rebuilt, which is why the toggle setters
    ''' change graphics first and then call it.
    ''' </summary>
    Public Overrides Sub UpdateView()
        Me.dsu.InvalidateDesignSurface()
    End Sub

    ''' <summary>
    ''' Converts a model polygon with the Single copies cached by PopulateView. The result is
    ''' only meaningful after PopulateView has run.
    ''' </summary>
    Public Function ToPolygon2DF_OnScreenPlan(ByVal modelPolygon As Polygon2DF) As Polygon2DF
        Return modelPolygon.ToPolygon2DF_OnScreenPlan(_viewHeightF, _leftMarginF, _bottomMarginF)
    End Function

    ''' <summary>
    ''' Converts a model point to screen space with the Double height and margins cached by
    ''' PopulateView.
    ''' </summary>
    Public Function ToPoint3DR_OnScreenPlan(ByVal modelPoint As Point3DR) As Point3DR
        Return modelPoint.ToPoint3DR_OnScreenPlan(_viewHeight, _leftMargin, _bottomMargin)
    End Function

    ''' <summary>
    ''' Reverse of ToPoint3DR_OnScreenPlan: turns a surface point back into model coordinates
    ''' using the same cached values.
    ''' </summary>
    Public Function ToPoint3DR_OnModelPlan(ByVal screenPoint As Point) As Point3DR
        Return Point3DR.FromPoint_OnScreenPlan(screenPoint, Me._viewHeight, Me._leftMargin, Me._bottomMargin)
    End Function

    ''' <summary>
    ''' Hands the file name to the dsu surface's own DXF export, which has the raw model
    ''' coordinates stored on the beam and purlin graphics.
    ''' </summary>
    Public Function toDXF(ByVal filename As String) As String
        Me.dsu.toDXF(filename)
    End Function

#End Region
End Class

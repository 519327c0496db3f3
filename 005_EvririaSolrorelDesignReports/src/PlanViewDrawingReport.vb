Option Strict On
Imports Evriria.Solrorel.Design.Projects
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing

''' <summary>
''' Prints the plan view by driving a separate view object through late-bound CallByName calls, so
''' PlanView may be any object that exposes the named properties and methods. A misspelt or missing
''' member fails only at run time. Each page goes PrintPage, then PrintFooter, then the border, then
''' PrintViewToGraphics, which draws the building into the area above the footer.
''' </summary>
Public Class PlanViewDrawingReport
    Inherits ReportBase

#Region " New "
    ''' <summary>
    ''' Delegates to the project constructor with no project, so the landscape default below still
    ''' applies.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Project)
        MyBase.New(prj)

        ' Landscape is set here as the default and again in QueryPageSettings and PrintPage, so
        ' every page prints landscape.
        Me.PrinterSettings.DefaultPageSettings.Landscape = True
    End Sub
#End Region 'New
#Region " Properties "

    ''' <summary>
    ''' Holds the view that builds the drawing. It must be assigned before printing, because every
    ''' step in PrintViewToGraphics is a CallByName call against it.
    ''' </summary>
    Private _PlanView As Object
    Public Property PlanView() As Object
        Get
            Return (_PlanView)
        End Get
        Set(ByVal value As Object)
            _PlanView = value
        End Set
    End Property

#End Region 'Properties
#Region " Methods "

    ''' <summary>
    ''' Passed as the second argument to PopulateView when the drawing is built.
    ''' </summary>
    Private _Frame As BuildingDimensionsFrame

    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)

    End Sub

#End Region 'Methods
#Region " Printing events "

    Private Sub PlanViewDrawingReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
        ' A preview Graphics starts at the paper corner, while a printer Graphics with
        ' OriginAtMargins False starts at the hard margin. The two paths below offset by the hard
        ' margin only in preview, so both outputs land in the same place.
        Dim IsPreview As Boolean = CType(sender, PrintDocument).PrintController.IsPreview

        e.PageSettings.Landscape = True
        'set the margins to zero
        Dim pointOfOrigin As PointF
        Dim startX As Single
        Dim startY As Single
        If IsPreview = True Then
            startX = e.PageSettings.HardMarginX
            startY = e.PageSettings.HardMarginY
        Else
            startX = 0
            startY = 0
        End If
        pointOfOrigin = New PointF(startX, startY)

        'handle the different outputs
        Dim rectArea As RectangleF
        If IsPreview = True Then
            ' PrintableArea keeps its portrait shape in landscape, so Height is used as the width.
            ' For a printable area of 800 by 1050, the rectangle is 1050 wide and 800 tall.
            rectArea = New RectangleF(e.PageSettings.HardMarginX _
                    , e.PageSettings.HardMarginY _
                    , PrintableArea(e).Height _
                    , PrintableArea(e).Width)
        Else
            rectArea = New RectangleF(0, 0 _
                    , PrintableArea(e).Height _
                    , PrintableArea(e).Width)
        End If


        ' After the call, footerBottom.Y becomes the height given to the drawing, so the view is
        ' sized to end where the footer region begins.
        Dim footerBottom As PointF = Nothing
        Me.PrintFooter(Me, e, rectArea, footerBottom)

        ' Draws the page border around the whole printable rectangle, after the footer and before
        ' the drawing.
        e.Graphics.DrawRectangles(Pens.Black, New RectangleF() {rectArea})
        Me.PrintViewToGraphics(e, rectArea, pointOfOrigin, footerBottom.Y)

        ' The report is always a single page.
        e.HasMorePages = False
    End Sub

    Private Sub PlanViewDrawingReport_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles Me.QueryPageSettings
        e.PageSettings.Landscape = True
        ' Zero margins with OriginAtMargins False leave the Graphics origin where the hard-margin
        ' offsets in PrintPage assume it is.
        e.PageSettings.Margins = New Margins(0, 0, 0, 0)
        Me.OriginAtMargins = False
    End Sub

    Private Sub PlanViewDrawingReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        ' Fonts are created once per print job and released in EndPrint, so every page of a job
        ' shares them.
        CreateFonts()
    End Sub

    Private Sub PlanViewDrawingReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        DisposeFonts()
    End Sub
#End Region 'Printing events
#Region " Print To Graphics "

    ''' <summary>
    ''' Saves the view's display settings, applies fixed print settings, and has PlanView populate a
    ''' fresh DesignView. It then restores the user's settings and draws that copy, sized to the
    ''' rectangle width and the given height, at PointOfOrigin.
    ''' </summary>
    Public Sub PrintViewToGraphics(ByVal e As System.Drawing.Printing.PrintPageEventArgs _
            , ByVal rectArea As RectangleF, ByVal PointOfOrigin As PointF, ByVal height As Single)

        Dim dv As New Evriria.Solrorel.Design.Controls.DesignView
        Dim currentView As Evriria.Solrorel.Design.Controls.DesignView
        Dim g As Graphics
        Dim gcontainer As GraphicsContainer

        Dim OldSupportsColor As Object
        Dim OldHighlightedFrame As Object
        Dim OldHighlightedBay As Object

        Dim OldViewOverallBuildingDimensionsOverlay As Object
        Dim OldViewFrameOverlay As Object
        Dim OldViewWindZonesForFace1 As Object
        Dim OldViewWindZonesForFace2 As Object
        Dim OldViewWindZonesForFace3 As Object
        Dim OldViewWindZonesForFace4 As Object
        Dim OldViewFrameDimensions As Object
        Dim OldViewBayDimensions As Object
        Dim OldViewSnowLoadZones As Object
        Dim OldViewPurlinConnections As Object
        Dim OldViewPurlinStays As Object
        Dim OldViewPurlinRestraints As Object
        Dim OldViewPurlinLabelsAndKey As Object


        'setup the copy of the design view, and set the copy's parameters to the same as the original.
        CallByName(PlanView, "IsPrinting", CallType.Set, True)

        ' Each old value is kept as Object and written back unchanged, so the on-screen state
        ' returns to exactly what it was.
        OldHighlightedFrame = CallByName(PlanView, "HighlightedFrame", CallType.Get)
        OldHighlightedBay = CallByName(PlanView, "HighlightedBay", CallType.Get)
        OldViewOverallBuildingDimensionsOverlay = CallByName(PlanView, "ViewOverallBuildingDimensionsOverlay", CallType.Get)
        OldViewFrameOverlay = CallByName(PlanView, "ViewFrameOverlay", CallType.Get)
        OldViewWindZonesForFace1 = CallByName(PlanView, "ViewWindZonesForFace1", CallType.Get)
        OldViewWindZonesForFace2 = CallByName(PlanView, "ViewWindZonesForFace2", CallType.Get)
        OldViewWindZonesForFace3 = CallByName(PlanView, "ViewWindZonesForFace3", CallType.Get)
        OldViewWindZonesForFace4 = CallByName(PlanView, "ViewWindZonesForFace4", CallType.Get)
        OldViewFrameDimensions = CallByName(PlanView, "ViewFrameDimensions", CallType.Get)
        OldViewBayDimensions = CallByName(PlanView, "ViewBayDimensions", CallType.Get)
        OldViewSnowLoadZones = CallByName(PlanView, "ViewSnowLoadZones", CallType.Get)
        OldViewPurlinConnections = CallByName(PlanView, "ViewPurlinConnections", CallType.Get)
        OldViewPurlinStays = CallByName(PlanView, "ViewPurlinStays", CallType.Get)
        OldViewPurlinRestraints = CallByName(PlanView, "ViewPurlinRestraints", CallType.Get)
        OldViewPurlinLabelsAndKey = CallByName(PlanView, "ViewPurlinLabelsAndKey", CallType.Get)
        OldSupportsColor = CallByName(PlanView, "SupportsColor", CallType.Get)

        'setup the parameters for the printout
        CallByName(PlanView, "SupportsColor", CallType.Set, e.PageSettings.PrinterSettings.SupportsColor)
        ' The printer's colour support was applied just above. Clearing the highlights keeps the
        ' on-screen selection off the paper.
        CallByName(PlanView, "HighlightedFrame", CallType.Set, New Object() {Nothing})
        CallByName(PlanView, "HighlightedBay", CallType.Set, New Object() {Nothing})
        CallByName(PlanView, "ViewOverallBuildingDimensionsOverlay", CallType.Set, False)
        CallByName(PlanView, "ViewFrameOverlay", CallType.Set, False)
        CallByName(PlanView, "ViewWindZonesForFace1", CallType.Set, False)
        CallByName(PlanView, "ViewWindZonesForFace2", CallType.Set, False)
        CallByName(PlanView, "ViewWindZonesForFace3", CallType.Set, False)
        CallByName(PlanView, "ViewWindZonesForFace4", CallType.Set, False)
        ' Frame and bay dimensions are forced on, and purlin details are shown, whatever the user
        ' chose on screen.
        CallByName(PlanView, "ViewFrameDimensions", CallType.Set, True)
        CallByName(PlanView, "ViewBayDimensions", CallType.Set, True)
        CallByName(PlanView, "ViewSnowLoadZones", CallType.Set, False)
        CallByName(PlanView, "ViewPurlinConnections", CallType.Set, True)
        CallByName(PlanView, "ViewPurlinStays", CallType.Set, True)
        CallByName(PlanView, "ViewPurlinRestraints", CallType.Set, True)
        CallByName(PlanView, "ViewPurlinLabelsAndKey", CallType.Set, True)

        ' The view builds its drawing into dv, a new DesignView, while the print settings are
        ' active. The on-screen control itself is never redrawn to the printer.
        CallByName(PlanView, "PopulateView", CallType.Method, New Object() {dv, _Frame})

        'restore the parameters for the PlanView control
        CallByName(PlanView, "HighlightedFrame", CallType.Set, OldHighlightedFrame)
        ' Everything except frame and bay dimensions is restored as soon as dv is populated. Those
        ' two are restored only after drawing, at the end of the method.
        CallByName(PlanView, "HighlightedBay", CallType.Set, OldHighlightedBay)
        CallByName(PlanView, "ViewOverallBuildingDimensionsOverlay", CallType.Set, OldViewOverallBuildingDimensionsOverlay)
        CallByName(PlanView, "ViewFrameOverlay", CallType.Set, OldViewFrameOverlay)
        CallByName(PlanView, "ViewWindZonesForFace1", CallType.Set, OldViewWindZonesForFace1)
        CallByName(PlanView, "ViewWindZonesForFace2", CallType.Set, OldViewWindZonesForFace2)
        CallByName(PlanView, "ViewWindZonesForFace3", CallType.Set, OldViewWindZonesForFace3)
        CallByName(PlanView, "ViewWindZonesForFace4", CallType.Set, OldViewWindZonesForFace4)
        CallByName(PlanView, "ViewSnowLoadZones", CallType.Set, OldViewSnowLoadZones)
        CallByName(PlanView, "ViewPurlinConnections", CallType.Set, OldViewPurlinConnections)
        CallByName(PlanView, "ViewPurlinStays", CallType.Set, OldViewPurlinStays)
        CallByName(PlanView, "ViewPurlinRestraints", CallType.Set, OldViewPurlinRestraints)
        CallByName(PlanView, "ViewPurlinLabelsAndKey", CallType.Set, OldViewPurlinLabelsAndKey)
        CallByName(PlanView, "SupportsColor", CallType.Set, OldSupportsColor)
        CallByName(PlanView, "IsPrinting", CallType.Set, False)

        ' Copying SurfaceBounds gives dv the same drawing extent as the on-screen view. ZoomAll
        ' then fits that extent to the new size. For a 1050-wide rectangle with footerBottom.Y of
        ' 700, dv is 1050 by 700.
        currentView = CType(CallByName(PlanView, "DesignView", CallType.Get), Controls.DesignView)
        dv.Size = New Size(CInt(rectArea.Width), CInt(height))
        dv.SurfaceBounds = currentView.SurfaceBounds
        dv.ZoomAll()

        'setup the printing device and draw the drawing to it with a transform
        g = e.Graphics
        ' The container scopes the translation, so EndContainer restores the previous transform
        ' for anything drawn later on this Graphics.
        gcontainer = g.BeginContainer
        ' In preview this shifts the drawing by the hard margin. On a printer the shift is zero.
        g.TranslateTransform(PointOfOrigin.X, PointOfOrigin.Y)
        PointOfOrigin.Y = PointOfOrigin.Y + dv.Height

        dv.DrawToGraphics(g)
        'remove the transform
        g.EndContainer(gcontainer)
        dv.Dispose()

        ' Restoring these last leaves them on for the whole draw and returns them to the user's
        ' values.
        CallByName(PlanView, "ViewFrameDimensions", CallType.Set, OldViewFrameDimensions)
        CallByName(PlanView, "ViewBayDimensions", CallType.Set, OldViewBayDimensions)

    End Sub
#End Region
End Class

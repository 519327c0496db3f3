Imports System.Drawing.Printing
Imports Evriria.Reporting

''' <summary>
''' Lays out one page of site data in two columns. Each section measures its widest label so that
''' its values line up just right of it. Each print routine takes the running origin ByRef and
''' leaves its Y below its own block, so the sections must be called in page order. The same fields
''' are also written to Word bookmarks.
''' </summary>
Public Class SiteReport : Inherits ReportBase

    ''' <summary>
    ''' Labels of the site block. All seven are measured in MeasureSiteStrings, so a label added
    ''' here must be measured there too, or its value may be drawn over it.
    ''' </summary>
    Private Const SITE_DETAILS As String = "Site Details"
    Private Const SITE_DETAILS_POSTCODE As String = "PostCode:"
    Private Const SITE_DETAILS_GRID_REFERENCE As String = "Grid Reference:"
    Private Const SITE_DETAILS_SA_BASED_UP As String = "Sa Based Upon:"
    Private Const SITE_DETAILS_SITE_ALTITUDE As String = "Site Altitude:"
    Private Const SITE_DETAILS_BASIC_WIND_SPEED As String = "Basic Wind Speed:"
    Private Const SITE_DETAILS_ANNUAL_RISK As String = "Annual Risk:"
    Private Const SITE_DETAILS_PROBABILITY_FACTOR As String = "Probability Factor:"

    ''' <summary>
    ''' {0} is filled with SeasonalFactor_Ss, so the section heading carries the factor itself
    ''' rather than a separate row.
    ''' </summary>
    Private Const SEASONAL_FACTORS As String = "Seasonal Factors: {0}"
    Private Const SEASONAL_FACTORS_BUILDING_LIFETIME As String = "Building Lifetime:"
    Private Const SEASONAL_FACTORS_DURATION As String = "Duration:"
    Private Const SEASONAL_FACTORS_START_MONTH As String = "Start Month:"

    Private Const BUILDING_ORIENTATION As String = "Building Orientation"
    ''' <summary>
    ''' Serves twice: as the printed label and as the Word bookmark name in PopulateWordTemplate, so
    ''' renaming it also changes the bookmark looked up in the template.
    ''' </summary>
    Private Const BUILDING_ORIENTATION_ANGLE As String = "Angle"

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Projects.Project)
        MyBase.New(prj, "Multibeam Design Software - Site Details Report", "Multibeam Design Software - Whole Roof Design", "SiteReport.dot")
    End Sub

    ''' <summary>
    ''' Fills the template by bookmark name, and a sender that is not a ReportOutput is ignored with
    ''' nothing written. The header goes first through the shared base routine, then one bookmark
    ''' per site field, each passing False as the last PopulateBookMark argument.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)
        If TypeOf sender Is ReportOutput Then
            With CType(sender, ReportOutput)

                Me.PopulateWordTemplateHeader(CType(sender, ReportOutput))
                .PopulateBookMark("PostCode", Me.Project.Site.Postcode, False)
                .PopulateBookMark("GridReference", Me.Project.Site.GridReference, False)
                .PopulateBookMark("Sa", Me.Project.Site.AltitudeFactorBasedUpon.ToString, False)
                .PopulateBookMark("SiteAltitude", Me.Project.Site.SiteAltitude_m.ToString, False)
                .PopulateBookMark("BasicWindSpeed", Me.Project.Site.BasicWindSpeed_Vb_ms.ToString, False)
                ' AnnualRisk is fixed to five decimals here, e.g. 0.02 becomes 0.02000, while the
                ' other values use their default ToString.
                .PopulateBookMark("AnnualRisk", String.Format("{0:0.00000}", Me.Project.Site.AnnualRisk), False)
                .PopulateBookMark("ProbabilityFactor", Me.Project.Site.ProbabilityFactor_Sp.ToString, False)
                .PopulateBookMark("SeasonalFactors", Me.Project.Site.SeasonalFactor_Ss.ToString, False)
                .PopulateBookMark("BuildingLifetime", Me.Project.Site.BuildingLifeTime.ToString, False)
                .PopulateBookMark("Duration", Me.Project.Site.Duration.ToString, False)
                .PopulateBookMark("StartMonth", Me.Project.Site.StartMonth.ToString, False)
                .PopulateBookMark(BUILDING_ORIENTATION_ANGLE, Me.Project.Site.OrientationAngle_degrees.ToString, False)

            End With
        End If
    End Sub

    ''' <summary>
    ''' F10 and F12B are created once per print job here and released in EndPrint, so every page of
    ''' the job can draw with them.
    ''' </summary>
    Private Sub SiteReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        'Initialise the Fonts
        Me.CreateFonts()
    End Sub

    Private Sub SiteReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        Me.DisposeFonts()
    End Sub

    ''' <summary>
    ''' The whole report fits one page. The origin starts at (10,10), the header is printed as page
    ''' 1, and each section moves the origin's Y down for the next. Without a project the page is
    ''' left blank but still ends the job.
    ''' </summary>
    Private Sub SiteReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage

        ' Point of origin:
        Dim pointOfOrigin As PointF = New PointF(10, 10)

        If Not (Project Is Nothing) Then
            Me.PrintHeader(sender, e, 1, pointOfOrigin)
            Me.PrintSite(e, pointOfOrigin)
            Me.PrintSeasonal(e, pointOfOrigin)
            ' PrintBuildingOrientation takes the origin ByVal, so its advance stays local, and
            ' anything printed after it would start at the same Y.
            Me.PrintBuildingOrientation(e, pointOfOrigin) 'Place at bottom of page
        End If

        'End the report
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Labels go at the origin's X and values at ValueX, which is the widest label width plus a
    ''' 20-unit gap; e.g. with X 10 and a widest label of 95 the values start at 125. Each row moves
    ''' Y down one F10 height, the heading two F12B heights, and the block ends three rows lower to
    ''' leave a gap before the seasonal section.
    ''' </summary>
    Private Sub PrintSite(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        Dim g As Graphics = e.Graphics
        Dim ValueX As Single = CSng(PointOfOrigin.X + MeasureSiteStrings(e) + 20)

        g.DrawString(SITE_DETAILS, F12B, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F12B.Height * 2

        g.DrawString(SITE_DETAILS_POSTCODE, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.Postcode, F10, Brushes.Black, ValueX, CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_GRID_REFERENCE, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.GridReference, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_SA_BASED_UP, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.AltitudeFactorBasedUpon.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_SITE_ALTITUDE, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.SiteAltitude_m.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_BASIC_WIND_SPEED, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.BasicWindSpeed_Vb_ms.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_ANNUAL_RISK, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.AnnualRisk.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SITE_DETAILS_PROBABILITY_FACTOR, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.ProbabilityFactor_Sp.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += (F10.Height * 3)
    End Sub

    ''' <summary>
    ''' Uses the same two-column layout as PrintSite, but the value column is set from the three
    ''' seasonal labels only, so it can sit at a different X from the site block.
    ''' </summary>
    Private Sub PrintSeasonal(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        Dim g As Graphics = e.Graphics
        Dim ValueX As Single = CSng(PointOfOrigin.X + MeasureSeasonalStrings(e) + 20)

        g.DrawString(String.Format(SEASONAL_FACTORS, Project.Site.SeasonalFactor_Ss), F12B, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F12B.Height * 2

        g.DrawString(SEASONAL_FACTORS_BUILDING_LIFETIME, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.BuildingLifeTime.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SEASONAL_FACTORS_DURATION, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.Duration.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height

        g.DrawString(SEASONAL_FACTORS_START_MONTH, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
        g.DrawString(Project.Site.StartMonth.ToString, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += (F10.Height * 3)
    End Sub

    ''' <summary>
    ''' Drawn only when the orientation is known; otherwise nothing is printed. The value column is
    ''' measured from the single Angle label.
    ''' </summary>
    Private Sub PrintBuildingOrientation(ByVal e As PrintPageEventArgs, ByVal PointOfOrigin As PointF)
        If Not (Project.Site.BuildingOrientationUnknown) Then
            Dim g As Graphics = e.Graphics
            Dim ValueX As Single = PointOfOrigin.X + g.MeasureString(BUILDING_ORIENTATION_ANGLE, F10).Width + 20

            g.DrawString(BUILDING_ORIENTATION, F12B, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
            PointOfOrigin.Y += F12B.Height * 2

            g.DrawString(BUILDING_ORIENTATION_ANGLE, F10, Brushes.Black, CSng(PointOfOrigin.X), CSng(PointOfOrigin.Y))
            g.DrawString(Project.Site.OrientationAngle_degrees.ToString, F10, Brushes.Black, ValueX, CSng(PointOfOrigin.Y))
            PointOfOrigin.Y += F10.Height
        End If
    End Sub

    ''' <summary>
    ''' Returns the width of the longest site label in F10. Sorting ascending then reversing puts
    ''' the maximum at index 0, e.g. widths 60, 95 and 80 give 95. The array size must match the
    ''' number of labels measured.
    ''' </summary>
    Private Function MeasureSiteStrings(ByVal e As PrintPageEventArgs) As Single
        Dim w As Single() = New Single(6) {}
        Dim g As Graphics = e.Graphics

        w(0) = g.MeasureString(SITE_DETAILS_POSTCODE, F10).Width
        w(1) = g.MeasureString(SITE_DETAILS_GRID_REFERENCE, F10).Width
        w(2) = g.MeasureString(SITE_DETAILS_SA_BASED_UP, F10).Width
        w(3) = g.MeasureString(SITE_DETAILS_SITE_ALTITUDE, F10).Width
        w(4) = g.MeasureString(SITE_DETAILS_BASIC_WIND_SPEED, F10).Width
        w(5) = g.MeasureString(SITE_DETAILS_ANNUAL_RISK, F10).Width
        w(6) = g.MeasureString(SITE_DETAILS_PROBABILITY_FACTOR, F10).Width

        Array.Sort(w)
        Array.Reverse(w)
        Return w(0)
    End Function

    ''' <summary>
    ''' Same maximum-width search, over the three seasonal labels.
    ''' </summary>
    Private Function MeasureSeasonalStrings(ByVal e As PrintPageEventArgs) As Single
        Dim w As Single() = New Single(2) {}
        Dim g As Graphics = e.Graphics

        w(0) = g.MeasureString(SEASONAL_FACTORS_BUILDING_LIFETIME, F10).Width
        w(1) = g.MeasureString(SEASONAL_FACTORS_DURATION, F10).Width
        w(2) = g.MeasureString(SEASONAL_FACTORS_START_MONTH, F10).Width

        Array.Sort(w)
        Array.Reverse(w)
        Return w(0)
    End Function

End Class

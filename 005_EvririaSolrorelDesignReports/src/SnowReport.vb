Imports System.Drawing.Printing
Imports Evriria.Reporting
Imports System.ComponentModel

''' <summary>
''' Prints or fills one snow-drift load case per report section, or every case in turn when
''' CaseNumber is 0. The PrintPage handler and PopulateWordTemplate share the fields PageNumber,
''' CurrentCase and DoAll to walk the cases, so their values carry over from one page or pass to the
''' next.
''' </summary>
Public Class SnowReport : Inherits ReportBase

    ''' <summary>
    ''' Labels used by PrintSnowLine. The width of HEADER_3 also sets where values start in both
    ''' columns.
    ''' </summary>
    Private Const SNOW_DETAILS_HEADER_1 As String = "Site Location:"
    Private Const SNOW_DETAILS_HEADER_2 As String = "Site Altitude:"
    Private Const SNOW_DETAILS_HEADER_3 As String = "Basic Snow Load (Sb):"
    Private Const SNOW_DETAILS_HEADER_4 As String = "Site Snow Load (So):"
    Private Const SNOW_DETAILS_HEADER_5 As String = "b1 (see diagram):"
    Private Const SNOW_DETAILS_HEADER_6 As String = "b2 (see diagram):"
    Private Const SNOW_DETAILS_HEADER_7 As String = "b3 (see diagram):"
    Private Const SNOW_DETAILS_HEADER_8 As String = "ho1 (see diagram):"
    Private Const SNOW_DETAILS_HEADER_9 As String = "ho2 (see diagram):"
    Private Const SNOW_DETAILS_HEADER_10 As String = "Shape Coefficents (u1):"
    Private Const SNOW_DETAILS_HEADER_11 As String = "Load On Roof (Sd1):"
    Private Const SNOW_DETAILS_HEADER_12 As String = "Drift Length (Ls1):"
    Private Const SNOW_DETAILS_HEADER_13 As String = "Drift Width 1:"
    Private Const SNOW_DETAILS_HEADER_14 As String = "Shape Coefficents (u2):"
    Private Const SNOW_DETAILS_HEADER_15 As String = "Load On Roof (Sd2):"
    Private Const SNOW_DETAILS_HEADER_16 As String = "Drift Length (Ls2):"
    Private Const SNOW_DETAILS_HEADER_17 As String = "Drift Width 2:"

    ''' <summary>
    ''' Bookmark names looked up in the Word template, paired by number with the labels above.
    ''' </summary>
    Private Const SNOW_DETAILS_BOOKMARK_1 As String = "SiteLocation"
    Private Const SNOW_DETAILS_BOOKMARK_2 As String = "SiteAltitude"
    Private Const SNOW_DETAILS_BOOKMARK_3 As String = "BasicSnowLoad"
    Private Const SNOW_DETAILS_BOOKMARK_4 As String = "SiteSnowLoad"
    Private Const SNOW_DETAILS_BOOKMARK_5 As String = "b1"
    Private Const SNOW_DETAILS_BOOKMARK_6 As String = "b2"
    Private Const SNOW_DETAILS_BOOKMARK_7 As String = "b3"
    Private Const SNOW_DETAILS_BOOKMARK_8 As String = "ho1"
    Private Const SNOW_DETAILS_BOOKMARK_9 As String = "ho2"
    Private Const SNOW_DETAILS_BOOKMARK_10 As String = "ShapeCoeffiecents1"
    Private Const SNOW_DETAILS_BOOKMARK_11 As String = "LoadOnRoof1"
    Private Const SNOW_DETAILS_BOOKMARK_12 As String = "DriftLength1"
    Private Const SNOW_DETAILS_BOOKMARK_13 As String = "DriftWidth1"
    Private Const SNOW_DETAILS_BOOKMARK_14 As String = "ShapeCoeffiecents2"
    Private Const SNOW_DETAILS_BOOKMARK_15 As String = "LoadOnRoof2"
    Private Const SNOW_DETAILS_BOOKMARK_16 As String = "DriftLength2"
    Private Const SNOW_DETAILS_BOOKMARK_17 As String = "DriftWidth2"

    ''' <summary>
    ''' 1-based index of the case to report, where 0 selects all. It is turned into the 0-based
    ''' CurrentCase when output starts, e.g. 3 gives CurrentCase 2.
    ''' </summary>
    Private _caseNumber As Integer
    'The page number being printed
    'As opposed to the PrintPage event argument e.PageNumber which, for print
    'preview, will always return 1.
    Private PageNumber As Integer
    'The Current SnowLoadCase to be printed
    'Derived from PageNumber
    Private CurrentCase As Integer
    'Report All SnowLoadCases in Project
    Private DoAll As Boolean

    Public Property CaseNumber() As Integer
        Get
            Return _caseNumber
        End Get
        Set(ByVal Value As Integer)
            'Zero if All
            _caseNumber = Value
        End Set
    End Property

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Projects.Project)
        MyBase.New(prj, "Multibeam Design Software - Snowload For Drift Conditions Report", "Multibeam Design Software - Whole Roof Design", "SnowReport.dot")

        ' CurrentCase -1 marks that no case has been chosen yet; the first page or template pass
        ' sets it from _caseNumber.
        PageNumber = 0
        CurrentCase = -1
        DoAll = False

    End Sub

    ''' <summary>
    ''' Writes one case into the template per call, and writes nothing when the project has no
    ''' cases. On the first call DoAll is False, so the case comes from _caseNumber. With 0, it
    ''' starts at case 0 and switches to all-cases mode, after which each recursive call moves on to
    ''' the next case.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)
        If Project.SnowLoadCases.Count > 0 Then

            If Not DoAll Then
                If _caseNumber = 0 Then
                    CurrentCase = 0
                    DoAll = True
                Else
                    CurrentCase = _caseNumber - 1
                    DoAll = False
                End If
            Else
                CurrentCase = CurrentCase + 1
            End If

            If TypeOf sender Is ReportOutput Then
                With CType(sender, ReportOutput)
                    ' In all-cases mode every pass calls CopyDocumentBody before its bookmarks are
                    ' filled, and PasteToNewPage before the call for the next case.
                    If DoAll Then .CopyDocumentBody()

                    Me.PopulateWordTemplateHeader(CType(sender, ReportOutput))


                    ' The diagram is chosen by the drift scenario's name, e.g. a scenario whose
                    ' ToString is X loads X.png. An empty name is passed to GetImage unchanged.
                    Dim ImageName As String = Me.Project.SnowLoadCases(CurrentCase).DriftScenario.ToString()
                    If ImageName.Length > 0 Then ImageName = String.Format("{0}.png", ImageName)
                    Dim Image As String = Me.GetImage(ImageName)
                    .PopulateBookMarkWithImage("SnowImage", Image, False)

                    ' Location and the basic and site snow loads come from the case collection
                    ' itself and are the same for every case; the remaining values come from the
                    ' current case.
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_1, Me.Project.SnowLoadCases.Location, False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_2, String.Format("{0:##0.00} metres", Me.Project.Site.SiteAltitude_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_3, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases.BasicSnowLoad_Sb_kNm2), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_4, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases.SiteSnowLoad_So_kNm2), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_5, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b1_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_6, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b2_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_7, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b3_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_8, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).ObstructionVerticalHeights_ho1_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_9, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).ObstructionVerticalHeights_ho2_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_10, String.Format("{0:##0.000}", Me.Project.SnowLoadCases(CurrentCase).ShapeCoefficient_u1), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_11, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases(CurrentCase).DriftLoad_Sd1_kNm2), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_12, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).DriftLength_Ls1_m), False)
                    ' Drift widths are shown as whole millimetres, the other lengths in metres to
                    ' two decimals, and loads to three decimals.
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_13, String.Format("{0:#####0} mm", Me.Project.SnowLoadCases(CurrentCase).DriftWidth_Ws1_mm), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_14, String.Format("{0:##0.000}", Me.Project.SnowLoadCases(CurrentCase).ShapeCoefficient_u2), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_15, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases(CurrentCase).DriftLoad_Sd2_kNm2), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_16, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).DriftLength_Ls2_m), False)
                    .PopulateBookMark(SNOW_DETAILS_BOOKMARK_17, String.Format("{0:#####0} mm", Me.Project.SnowLoadCases(CurrentCase).DriftWidth_Ws2_mm), False)

                    ' The recursion walks the cases. With 3 cases the passes use CurrentCase 0, 1
                    ' and 2, and the third stops because 2 is not below Count - 1.
                    If DoAll Then
                        If CurrentCase < Me.Project.SnowLoadCases.Count - 1 Then
                            .PasteToNewPage()
                            Me.PopulateWordTemplate(sender)
                        End If
                    End If

                End With

            End If
        End If


    End Sub

    ''' <summary>
    ''' Resets the case walk so that each new print or preview starts again from _caseNumber rather
    ''' than where the last one ended.
    ''' </summary>
    Private Sub SnowReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        PageNumber = 0
        CurrentCase = -1
        DoAll = False


    End Sub

    ''' <summary>
    ''' Each call prints one page. In portrait a page holds a whole case. In landscape a case spans
    ''' two pages: the odd page has the diagram and the first ten detail lines, and the even page
    ''' has the remaining seven.
    ''' </summary>
    Private Sub SnowReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage
        If Project.SnowLoadCases.Count > 0 Then
            PageNumber += 1

            'Initialise the fonts
            Me.CreateFonts()

            ' Point of origin:
            Dim pointOfOrigin As PointF = New PointF(10, 10)

            If Not DoAll Then
                'If not first Printing so many different reports can be printed
                'Single case number first printing
                If _caseNumber = 0 Then
                    CurrentCase = 0
                    DoAll = True
                Else
                    CurrentCase = _caseNumber - 1
                    DoAll = False
                End If
            Else 'Print All Reports above the first printing
                ' In landscape CurrentCase moves on only on odd pages, so the even page repeats
                ' the same case; e.g. with all cases, pages 1 and 2 show case 0 and pages 3 and 4
                ' show case 1. The first page never reaches this branch, since DoAll is still
                ' False then.
                If e.PageSettings.Landscape Then
                    'Print two cases
                    'Increment Counter if second page or greator
                    If (PageNumber Mod 2) = 1 Then
                        CurrentCase += 1
                    End If
                Else
                    'Print one case only
                    CurrentCase += 1
                End If
            End If

            If Not (Project Is Nothing) Then
                Me.PrintHeader(sender, e, PageNumber, pointOfOrigin)
                Me.PrintTitle(e, pointOfOrigin, CurrentCase)
                ' Even landscape pages skip the diagram, so their details start just under the
                ' title.
                If e.PageSettings.Landscape Then
                    If (PageNumber Mod 2) = 1 Then
                        Me.PrintSnowImage(e, pointOfOrigin, CurrentCase)
                    End If
                Else
                    Me.PrintSnowImage(e, pointOfOrigin, CurrentCase)
                End If
                Me.PrintSnowDetails(e, pointOfOrigin, CurrentCase)
            End If

            ' The odd landscape page always asks for its even partner and returns before the
            ' end-of-report check, so a case is never cut off after its first half.
            If e.PageSettings.Landscape Then
                If (PageNumber Mod 2) = 1 Then
                    e.HasMorePages = True
                    Me.DisposeFonts()
                    Return
                End If
            End If

            ' In all-cases mode the job ends after the page showing the last case; e.g. 3 cases
            ' end on page 3 in portrait and page 6 in landscape. A single case ends on its only
            ' page, or on its second page in landscape.
            If DoAll Then
                If CurrentCase = Project.SnowLoadCases.Count - 1 Then
                    e.HasMorePages = False
                Else
                    e.HasMorePages = True
                End If
            Else
                e.HasMorePages = False
            End If

            ' Fonts are created at the start of each page and released at its end, and the early
            ' return above releases them as well, so any new exit path also needs DisposeFonts.
            Me.DisposeFonts()

        End If
    End Sub


    ''' <summary>
    ''' Centres the scenario's display text on the page. The TypeConverter gives the text the
    ''' scenario's type converts to, which can differ from ToString. E.g. a page width of 850 and a
    ''' text width of 200 place it at 325. Y then moves down two F10 heights.
    ''' </summary>
    Private Sub PrintTitle(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal CurrentCase As Integer)

        Dim ValueX As Single
        Dim MidPageTitleStart As Single


        Dim ntd As TypeConverter = TypeDescriptor.GetConverter(Project.SnowLoadCases(CurrentCase).DriftScenario)
        Dim TitleValue As String = CStr(ntd.ConvertTo(Project.SnowLoadCases(CurrentCase).DriftScenario, GetType(String)))

        MidPageTitleStart = e.Graphics.MeasureString(TitleValue, F10).Width / 2

        ValueX = CSng((e.PageBounds.Width / 2) - MidPageTitleStart)
        e.Graphics.DrawString(TitleValue, F10, Brushes.Black, CSng(ValueX), CSng(PointOfOrigin.Y))
        PointOfOrigin.Y += F10.Height * 2

    End Sub

    ''' <summary>
    ''' Loads the scenario's PNG resource and scales it to 400 high. In landscape it keeps its own
    ''' width; in portrait it spans the page width less 100, e.g. 850 gives 750. It is drawn at X 0
    ''' rather than the origin's X, and Y moves down by its height plus 20, i.e. 420.
    ''' </summary>
    Private Sub PrintSnowImage(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal CurrentCase As Integer)

        Dim bmp As Bitmap = System.Drawing.Bitmap.FromStream(Me.GetResource(String.Format("{0}.png", Project.SnowLoadCases(CurrentCase).DriftScenario.ToString)))
        If e.PageSettings.Landscape Then
            bmp = New Bitmap(bmp, bmp.Width, 400)
        Else
            bmp = New Bitmap(bmp, e.PageBounds.Width - 100, 400)
        End If
        e.Graphics.DrawImage(bmp, 0, PointOfOrigin.Y)

        PointOfOrigin.Y += CSng(bmp.Height + 20)
    End Sub


    ''' <summary>
    ''' Ignore hides half of the rows depending on the page: even landscape pages skip the first
    ''' ten, odd landscape pages skip the last seven, and portrait draws all of them. Rows alternate
    ''' between the left and right columns, and only the right-column row moves Y down, so each pair
    ''' shares one line.
    ''' </summary>
    Private Sub PrintSnowDetails(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal CurrentCase As Integer)

        Dim Ignore As Boolean

        If e.PageSettings.Landscape Then
            If (PageNumber Mod 2) = 0 Then Ignore = True
        End If

        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_1, Me.Project.SnowLoadCases.Location, HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_2, String.Format("{0:##0.00} metres", Me.Project.Site.SiteAltitude_m), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_3, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases.BasicSnowLoad_Sb_kNm2), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_4, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases.SiteSnowLoad_So_kNm2), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_5, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b1_m), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_6, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b2_m), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_7, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).HorizontalDimension_b3_m), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_8, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).ObstructionVerticalHeights_ho1_m), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_9, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).ObstructionVerticalHeights_ho2_m), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_10, String.Format("{0:##0.000}", Me.Project.SnowLoadCases(CurrentCase).ShapeCoefficient_u1), HorizontalAlignment.Center, F10, True, Ignore)


        If e.PageSettings.Landscape Then
            If (PageNumber Mod 2) = 0 Then
                Ignore = False
            Else
                Ignore = True
                e.HasMorePages = True
            End If
        Else
            Ignore = False
        End If

        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_11, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases(CurrentCase).DriftLoad_Sd1_kNm2), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_12, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).DriftLength_Ls1_m), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_13, String.Format("{0:#####0} mm", Me.Project.SnowLoadCases(CurrentCase).DriftWidth_Ws1_mm), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_14, String.Format("{0:##0.000}", Me.Project.SnowLoadCases(CurrentCase).ShapeCoefficient_u2), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_15, String.Format("{0:##0.000} kN/m²", Me.Project.SnowLoadCases(CurrentCase).DriftLoad_Sd2_kNm2), HorizontalAlignment.Left, F10, False, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_16, String.Format("{0:##0.00} metres", Me.Project.SnowLoadCases(CurrentCase).DriftLength_Ls2_m), HorizontalAlignment.Center, F10, True, Ignore)
        PrintSnowLine(e, PointOfOrigin, SNOW_DETAILS_HEADER_17, String.Format("{0:#####0} mm", Me.Project.SnowLoadCases(CurrentCase).DriftWidth_Ws2_mm), HorizontalAlignment.Left, F10, False, Ignore)

    End Sub

    ''' <summary>
    ''' Draws one label and its value, either in the left column at the origin's X or, for Center,
    ''' in a right column starting at half the page width. Values sit at the width of HEADER_3 plus
    ''' 20 after their label's column start. When Ignore is True nothing is drawn and Y does not
    ''' move, so hidden rows take no space.
    ''' </summary>
    Private Sub PrintSnowLine(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal Title As String, ByVal Value As String, ByVal alignment As HorizontalAlignment, ByVal lineFont As Font, ByVal NextLine As Boolean, ByVal Ignore As Boolean)

        If Not Ignore Then
            Dim g As Graphics = e.Graphics
            Dim SecondCol As Single = CSng((e.PageBounds.Width / 2))
            Dim ValueX, ValueX2, ValueY As Single

            ValueX = g.MeasureString(SNOW_DETAILS_HEADER_3, lineFont).Width + PointOfOrigin.X + 20
            ValueY = PointOfOrigin.Y
            ValueX2 = g.MeasureString(SNOW_DETAILS_HEADER_3, lineFont).Width + SecondCol + 20

            With Project.SnowLoadCases
                If alignment = HorizontalAlignment.Left Then
                    g.DrawString(Title, lineFont, Brushes.Black, CSng(PointOfOrigin.X), CSng(ValueY))
                    g.DrawString(Value, lineFont, Brushes.Black, CSng(ValueX), CSng(ValueY))
                End If
                If alignment = HorizontalAlignment.Center Then
                    g.DrawString(Title, lineFont, Brushes.Black, CSng(SecondCol), CSng(PointOfOrigin.Y))
                    g.DrawString(Value, lineFont, Brushes.Black, CSng(ValueX2), CSng(ValueY))
                End If

            End With

            If NextLine Then PointOfOrigin.Y += lineFont.Height * 2
        End If

    End Sub

    ''' <summary>
    ''' Offers the report only when the project has at least one snow load case; the print and
    ''' template routines also do nothing without one.
    ''' </summary>
    Public Overrides ReadOnly Property ShowReport() As Boolean
        Get
            If Project.SnowLoadCases.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
End Class

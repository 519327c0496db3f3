Imports System.ComponentModel
Imports Evriria.Reporting

''' <summary>
''' Produces the purlin report in two separate ways. PopulateWordTemplate fills PurlinReport.dot
''' section by section through ReportOutput. The PrintPage, BeginPrint and EndPrint handlers draw
''' the same frames, bays and purlins directly onto pages with System.Drawing.Printing.
''' </summary>
Public Class PurlinReport
    Inherits ReportBase

    ''' <summary>
    ''' Selects which part of the report is wanted. The value is held through the ReportType
    ''' property and defaults to All.
    ''' </summary>
    Enum ReportTypes
        All
        Frame
        Along
        Across
        Bay
    End Enum

    ''' <summary>
    ''' Names the two bay directions a frame holds, matching its AlongTheBuildingBays and
    ''' AcrossTheBuildingBays collections.
    ''' </summary>
    Enum BayTypes
        Along
        Across
    End Enum

    ' Printing
    Private _currentFrameNumber As Int32 = 0
    Private _currentBayNumber As Int32 = 0
    Private _currentBayType As BayTypes = BayTypes.Along
    Private _currentPage As Int32 = 0
    ''' <summary>
    ''' Built in BeginPrint from the project's frames, walked by every PrintPage call, then cleared
    ''' and set to Nothing in EndPrint, so it is only valid between those two events.
    ''' </summary>
    Private _ReportFrames As ReportFrames
    ''' <summary>
    ''' Page counter handed to PrintHeader. BeginPrint resets it to 0 and each PrintPage call adds
    ''' one, so the first page printed is 1.
    ''' </summary>
    Private _Page As Int32 = 0

    ' Bookmarks
    Private Const BOOKMARK_FRAME_NUMBER As String = "FrameNumber"
    ''' <summary>
    ''' Bookmark names that must exist in the Word template with exactly this spelling, since they
    ''' are passed by name to ReportOutput.
    ''' </summary>
    Private Const BOOKMARK_FRAME_IMAGE As String = "FrameImage"
    Private Const BOOKMARK_BAYS_ALONG_TITLE As String = "BaysAlongTitle"
    Private Const BOOKMARK_BAYS_ALONG_NUMBER As String = "BaysAlongNumber"
    Private Const BOOKMARK_BAYS_ALONG_IMAGE As String = "BaysAlongImage"
    Private Const BOOKMARK_BAYS_ACROSS_TITLE As String = "BaysAcrossTitle"
    Private Const BOOKMARK_BAYS_ACROSS_NUMBER As String = "BaysAcrossNumber"
    Private Const BOOKMARK_BAYS_ACROSS_IMAGE As String = "BaysAcrossImage"

    ' Tables
    Private Const BOOKMARK_ALONG_1 As String = "AlongPurlin"
    ''' <summary>
    ''' Column bookmarks for the along-bay purlin table. Their order 1 to 16 matches columns 0 to 15
    ''' filled by PopulatePurlinValues; for example ALONG_8 (AlongSection) receives Vals(row, 7),
    ''' the selected section name.
    ''' </summary>
    Private Const BOOKMARK_ALONG_2 As String = "AlongSystemType"
    Private Const BOOKMARK_ALONG_3 As String = "AlongSpanType"
    Private Const BOOKMARK_ALONG_4 As String = "AlongLocation"
    Private Const BOOKMARK_ALONG_5 As String = "AlongPosition"
    Private Const BOOKMARK_ALONG_6 As String = "AlongDistanceFrom"
    Private Const BOOKMARK_ALONG_7 As String = "AlongDistance"
    Private Const BOOKMARK_ALONG_8 As String = "AlongSection"
    Private Const BOOKMARK_ALONG_9 As String = "AlongWeight"
    Private Const BOOKMARK_ALONG_10 As String = "AlongRestraint"
    Private Const BOOKMARK_ALONG_11 As String = "AlongSelectedNumberOfRestraintsA"
    Private Const BOOKMARK_ALONG_12 As String = "AlongSelectedNumberOfRestraintsB"
    Private Const BOOKMARK_ALONG_13 As String = "AlongDownwardAppCap"
    Private Const BOOKMARK_ALONG_14 As String = "AlongUpwardAppCap"
    Private Const BOOKMARK_ALONG_15 As String = "AlongDownwardDeflection"
    Private Const BOOKMARK_ALONG_16 As String = "AlongUpwardDeflection"
    ''' <summary>
    ''' The same sixteen columns for the across-bay table, in the same order, so both tables can
    ''' share PopulatePurlinValues.
    ''' </summary>
    Private Const BOOKMARK_ACROSS_1 As String = "AcrossPurlin"
    Private Const BOOKMARK_ACROSS_2 As String = "AcrossSystemType"
    Private Const BOOKMARK_ACROSS_3 As String = "AcrossSpanType"
    Private Const BOOKMARK_ACROSS_4 As String = "AcrossLocation"
    Private Const BOOKMARK_ACROSS_5 As String = "AcrossPosition"
    Private Const BOOKMARK_ACROSS_6 As String = "AcrossDistanceFrom"
    Private Const BOOKMARK_ACROSS_7 As String = "AcrossDistance"
    Private Const BOOKMARK_ACROSS_8 As String = "AcrossSection"
    Private Const BOOKMARK_ACROSS_9 As String = "AcrossWeight"
    Private Const BOOKMARK_ACROSS_10 As String = "AcrossRestraint"
    Private Const BOOKMARK_ACROSS_11 As String = "AcrossSelectedNumberOfRestraintsA"
    Private Const BOOKMARK_ACROSS_12 As String = "AcrossSelectedNumberOfRestraintsB"
    Private Const BOOKMARK_ACROSS_13 As String = "AcrossDownwardAppCap"
    Private Const BOOKMARK_ACROSS_14 As String = "AcrossUpwardAppCap"
    Private Const BOOKMARK_ACROSS_15 As String = "AcrossDownwardDeflection"
    Private Const BOOKMARK_ACROSS_16 As String = "AcrossUpwardDeflection"

    Private _reportType As ReportTypes = ReportTypes.All

    ''' <summary>
    ''' Late-bound views supplied by the caller. GetFrameImage and GetBayImage invoke PopulateView
    ''' on them through CallByName, and BeginPrint hands all three to ReportFrames, so they must be
    ''' set before either output path runs.
    ''' </summary>
    Private _PlanView As Object
    Private _AcrossView As Object
    Private _AlongView As Object

    ''' <summary>
    ''' Chains to the project constructor with Nothing. Project must be assigned before printing,
    ''' because BeginPrint reads its frames.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)

    End Sub

    Public Sub New(ByVal prj As Projects.Project)

        ' Passes the title strings and the template file name PurlinReport.dot to ReportBase.
        MyBase.New(prj, "Purlin Bay Report", "Multibeam Design Software - Whole Roof Design", "PurlinReport.dot")

        ' Ensure that we are getting this report in landscape mode...
        Me.PrinterSettings.DefaultPageSettings.Landscape = True

    End Sub

    Public Property ReportType() As ReportTypes
        Get
            Return _reportType
        End Get
        Set(ByVal value As ReportTypes)
            _reportType = value
        End Set
    End Property


    ''' <summary>
    ''' View used to render frame images in GetFrameImage and passed to ReportFrames for printing.
    ''' </summary>
    Public Property PlanView() As Object
        Get
            Return _PlanView
        End Get
        Set(ByVal value As Object)
            _PlanView = value
        End Set
    End Property

    ''' <summary>
    ''' View used to render across-bay images and passed to ReportFrames for printing.
    ''' </summary>
    Public Property AcrossView() As Object
        Get
            Return _AcrossView
        End Get
        Set(ByVal value As Object)
            _AcrossView = value
        End Set
    End Property

    ''' <summary>
    ''' View used to render along-bay images and passed to ReportFrames for printing.
    ''' </summary>
    Public Property AlongView() As Object
        Get
            Return _AlongView
        End Get
        Set(ByVal value As Object)
            _AlongView = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the Word document in three passes over the frames: frame numbers and images first,
    ''' then the along bays, then the across bays. Each pass moves a section cursor with GoToSection
    ''' and copies and pastes template sections through the clipboard. The passes must therefore run
    ''' in this order, and each pass's section arithmetic depends on the positions left by the one
    ''' before.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        ' TypeOf is False for Nothing, so any sender other than a ReportOutput leaves the document
        ' untouched.
        If sender IsNot Nothing AndAlso TypeOf sender Is ReportOutput Then

            Dim report As ReportOutput = CType(sender, ReportOutput)

            ' only call the base function if we are only populating the beginning of the report
            Me.PopulateWordTemplateHeader(report)

            ' Drives both the first-frame copy and every "last frame" check, which compare
            ' FrameNumber to this count, so frame numbers are expected to run from 1 to the count.
            Dim ReportFrameCount As Int32 = Me.Project.BuildingDimensions.BuildingDimensionsFrames.Count

            ' Printing a Report with more than one frame shows the image on the 2nd page.
            If ReportFrameCount > 1 Then
                ' Copies section 1 so later frames can paste it. With a single frame nothing is
                ' ever pasted, so the copy is skipped.
                report.CopySection(1)
            End If

            ' Frame Images

            Dim frame As Projects.BuildingDimensionsFrame

            ' First pass: fill each frame's number and image, then paste the copied section to
            ' make room for the next frame.
            For Each frame In Me.Project.BuildingDimensions.BuildingDimensionsFrames

                report.PopulateBookMark(BOOKMARK_FRAME_NUMBER, frame.FrameNumber.ToString, False)

                ' Renders the frame off-screen through the plan view on an 800x500 canvas.
                Dim fr As Bitmap = Me.GetFrameImage(frame)
                Dim fp As String = "Frame.bmp"

                If fp.Length > 0 Then
                    ' The image goes through a file because PopulateBookMarkWithImage takes a
                    ' path. Every frame writes the same file name, so each image must be inserted
                    ' before the next frame overwrites it.
                    Dim filepath As String = Me.GetImagePath(fp)
                    fr.Save(filepath)
                    ' Width is fixed at 700 while the height is the bitmap's own, not scaled to
                    ' match that width.
                    report.PopulateBookMarkWithImage(BOOKMARK_FRAME_IMAGE, filepath, -1, New SizeF(700, fr.Height), False)
                    fp = String.Format("{0}.png", fp)

                    ' Disposed right after insertion, since only the saved file was needed.
                    fr.Dispose()
                    fr = Nothing
                End If

                ' The last frame pastes nothing, so no extra section trails the frame pages. Frame
                ' 1 pastes into section 4; later frames call PasteClipboardToSection(0, True).
                If frame.FrameNumber <> ReportFrameCount Then
                    If frame.FrameNumber = 1 Then
                        report.PasteClipboardToSection(4, False)
                    Else
                        report.PasteClipboardToSection(0, True)
                    End If
                End If

            Next

            ' Printing the basic template (6 page) - the first page begin with the Frame Image, then a blank page for the 
            ' frame image of the 2nd frame, here we will populate all other pages below... assumes 2 frames...

            Dim across As Int32 = 0
            ' Section cursor carried across frames in the along pass. It takes whatever
            ' GoToSection returns and then steps one per bay. The across variable above records
            ' where the across pass will start.
            Dim factor As Int32 = 0

            ' Second pass: along bays. Frame 1 fills the copied section 2; each later frame first
            ' moves the cursor and pastes a fresh copy of that section.
            For Each frame In Me.Project.BuildingDimensions.BuildingDimensionsFrames

                Dim numbays As Int32 = frame.BuildingBays.AlongTheBuildingBays.Count

                If frame.FrameNumber = 1 Then

                    ' Frame A is not populated on the same page as the frame image (as stated above)
                    ' this populates the blank page for Bay images on Frame A - section (2)
                    ' find page (2) and get a factor that will move to the next available section
                    report.CopySection(2)
                    factor = report.GoToSection(2)
                    If numbays = 0 Then
                        ' With no along bays, the section's text is removed rather than left
                        ' unfilled.
                        report.RemoveTextFromSection(factor)
                    End If
                    If frame.FrameNumber = ReportFrameCount Then
                        ' Single-frame case: for example, numbays 3 gives across = 2 + 3 = 5, the
                        ' section where the across pass begins.
                        across = 2 + numbays
                    End If

                Else

                    ' Each page is populated
                    If across = 0 Then across = factor
                    ' For later frames, across is fixed the first time from factor. The title is
                    ' blanked first, so a frame with no along bays shows no heading.
                    report.PopulateBookMark(BOOKMARK_BAYS_ALONG_TITLE, "", False)

                    ' move the factor to the next section for which to place the next display
                    If frame.FrameNumber = ReportFrameCount Then
                        ' Last frame: frame 2 goes to factor + 1 and then advances factor by one,
                        ' while a later last frame goes to factor + 2 and then backs factor off by
                        ' one.
                        If frame.FrameNumber = 2 Then
                            factor = report.GoToSection(factor + 1)
                            factor = (factor + 1)
                        Else
                            factor = report.GoToSection((factor + 2))
                            factor = (factor - 1)
                        End If
                    Else
                        ' Frames that are neither first nor last: frame 2 goes one section past
                        ' factor and later frames go to factor itself. Both then advance factor by
                        ' one for the section pasted next.
                        If frame.FrameNumber = 2 Then
                            factor = report.GoToSection((factor + 1))
                        Else
                            factor = report.GoToSection((factor))
                        End If
                        factor = (factor + 1)
                    End If

                    ' Pastes the copied section 2 as the page this frame's first bay fills.
                    report.PasteClipboardToNewSection()

                End If

                ' loop through Bays in this Frame
                For i As Int32 = 0 To numbays - 1

                    ' Bays are taken by position, so the report follows the collection order
                    ' rather than BayNumber.
                    Dim bay As Projects.Bay = frame.BuildingBays.AlongTheBuildingBays(i)

                    If i = 0 Then
                        ' The heading is written once per frame, with its first bay.
                        report.PopulateBookMark(BOOKMARK_BAYS_ALONG_TITLE, "Bays Along The Building", False)
                    End If

                    report.PopulateBookMark(BOOKMARK_BAYS_ALONG_NUMBER, bay.BayNumber.ToString, False)

                    ' images
                    Dim br As Bitmap = Me.GetBayImage(frame, bay, _AlongView)
                    ' Bay images reuse one file name, like the frame image, and come from the
                    ' along view on an 800x400 canvas.
                    Dim bp As String = "Bay.bmp"

                    If bp.Length > 0 Then

                        Dim filepath As String = Me.GetImagePath(bp)
                        br.Save(filepath)

                        report.PopulateBookMarkWithImage(BOOKMARK_BAYS_ALONG_IMAGE, filepath, -1, New SizeF(700, br.Height), False)
                        bp = String.Format("{0}.png", bp)

                        br.Dispose()
                        br = Nothing

                    End If

                    If bay.BayPurlins.Count = 0 Then
                        ' A bay with no purlins loses table 1 of the current section, keeping only
                        ' its number and image.
                        report.DeleteTableInSection(factor, 1)
                    End If

                    ' Position k in this array pairs with column k of ArrVals when the table is
                    ' filled.
                    Dim ArrHeadings As String() = New String() {BOOKMARK_ALONG_1, _
                        BOOKMARK_ALONG_2, _
                        BOOKMARK_ALONG_3, _
                        BOOKMARK_ALONG_4, _
                        BOOKMARK_ALONG_5, _
                        BOOKMARK_ALONG_6, _
                        BOOKMARK_ALONG_7, _
                        BOOKMARK_ALONG_8, _
                        BOOKMARK_ALONG_9, _
                        BOOKMARK_ALONG_10, _
                        BOOKMARK_ALONG_11, _
                        BOOKMARK_ALONG_12, _
                        BOOKMARK_ALONG_13, _
                        BOOKMARK_ALONG_14, _
                        BOOKMARK_ALONG_15, _
                        BOOKMARK_ALONG_16}

                    ' One row per purlin and 16 columns (0 to 15). With zero purlins the upper
                    ' bound is -1, which VB accepts as a zero-row array.
                    Dim ArrVals(bay.BayPurlins.Count - 1, 15) As String

                    Dim ArrRowCount As Int32 = 0
                    Dim RowCount As Int32 = 0

                    Dim purlins As Solrorel.Sections.SortedCollectionBase = New Solrorel.Sections.SortedCollectionBase(bay.BayPurlins)
                    ' Rows are ordered by ascending PurlinRunNumber, whatever order BayPurlins
                    ' holds them in.
                    purlins.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)

                    For Each purlin As Projects.BayPurlin In purlins

                        ' ArrRowCount is the next free row. For example, runs 3, 1, 2 sort to 1,
                        ' 2, 3 and fill rows 0, 1, 2.
                        PopulatePurlinValues(purlin, ArrVals, ArrRowCount)
                        ArrRowCount = ArrRowCount + 1

                    Next

                    report.PopulateBookMarksInTable(ArrHeadings, ArrVals)

                    ' Every bay except the last pastes a fresh section for the next bay. Factor
                    ' advances for the last bay too, so the next frame's arithmetic starts past
                    ' it.
                    If i <> numbays - 1 Then report.PasteClipboardToNewSection()
                    factor = (factor + 1)

                Next

            Next

            ' Section cursor for the across pass, started from across as set in the along pass.
            Dim across_factor As Int32 = 0

            For Each frame In Me.Project.BuildingDimensions.BuildingDimensionsFrames

                Dim anumbays As Int32 = frame.BuildingBays.AcrossTheBuildingBays.Count
                ' The along count is needed here to skip this frame's along-bay sections when
                ' positioning the across pages.
                Dim numbays As Int32 = frame.BuildingBays.AlongTheBuildingBays.Count

                If frame.FrameNumber = 1 Then

                    ' Frame 1 jumps to section across. That section is then copied as the pattern
                    ' for later across pages.
                    across_factor = report.GoToSection(across)

                    If anumbays = 0 Then

                        report.CopySection(across)
                        ' With no across bays, the section is still copied for later frames, but
                        ' its text is removed.
                        report.RemoveTextFromSection(across_factor)

                    Else

                        If frame.FrameNumber = ReportFrameCount Then
                            ' Only a single-frame report gets a page break after the section
                            ' before it is copied.
                            report.InsertPageBreakAfterSection()
                        End If

                        report.CopySection(across)

                    End If

                Else

                    ' Blanked so a frame with no across bays shows no heading. Such a frame also
                    ' pastes no section.
                    report.PopulateBookMark(BOOKMARK_BAYS_ACROSS_TITLE, "", False)

                    If anumbays > 0 Then

                        ' move the factor to the next section for which to place the next display
                        If frame.FrameNumber = ReportFrameCount Then
                            ' The last frame skips its along sections plus one. For example,
                            ' across_factor 6 and numbays 2 go to section 9.
                            across_factor = report.GoToSection(across_factor + numbays + 1)
                        Else
                            ' Other frames move numbays sections and then add one. Frame 2 and
                            ' later frames use the same offset.
                            If frame.FrameNumber = 2 Then
                                across_factor = report.GoToSection((across_factor + numbays))
                            Else
                                across_factor = report.GoToSection((across_factor + numbays))
                            End If
                            across_factor = (across_factor + 1)
                        End If

                        ' Pastes the copied across section for this frame's first across bay.
                        report.PasteClipboardToNewSection()

                    End If

                End If

                For i As Int32 = 0 To anumbays - 1

                    ' Across bays are also taken by position in their collection.
                    Dim bay As Projects.Bay = frame.BuildingBays.AcrossTheBuildingBays(i)

                    If i = 0 Then
                        report.PopulateBookMark(BOOKMARK_BAYS_ACROSS_TITLE, "Bays Across The Building", False)
                    End If

                    report.PopulateBookMark(BOOKMARK_BAYS_ACROSS_NUMBER, bay.BayNumber.ToString, False)

                    ' images
                    Dim br As Bitmap = Me.GetBayImage(frame, bay, _AcrossView)
                    ' Across images come from the across view and reuse the same Bay.bmp file as
                    ' the along pass.
                    Dim bp As String = "Bay.bmp"

                    If bp.Length > 0 Then

                        Dim filepath As String = Me.GetImagePath(bp)
                        br.Save(filepath)

                        report.PopulateBookMarkWithImage(BOOKMARK_BAYS_ACROSS_IMAGE, filepath, -1, New SizeF(700, br.Height), False)
                        bp = String.Format("{0}.png", bp)

                        br.Dispose()
                        br = Nothing

                    End If

                    If bay.BayPurlins.Count = 0 Then
                        ' across_factor locates the section whose table is dropped for a bay with
                        ' no purlins.
                        report.DeleteTableInSection(across_factor, 1)
                    End If

                    Dim ArrHeadings As String() = New String() {BOOKMARK_ACROSS_1, _
                        BOOKMARK_ACROSS_2, _
                        BOOKMARK_ACROSS_3, _
                        BOOKMARK_ACROSS_4, _
                        BOOKMARK_ACROSS_5, _
                        BOOKMARK_ACROSS_6, _
                        BOOKMARK_ACROSS_7, _
                        BOOKMARK_ACROSS_8, _
                        BOOKMARK_ACROSS_9, _
                        BOOKMARK_ACROSS_10, _
                        BOOKMARK_ACROSS_11, _
                        BOOKMARK_ACROSS_12, _
                        BOOKMARK_ACROSS_13, _
                        BOOKMARK_ACROSS_14, _
                        BOOKMARK_ACROSS_15, _
                        BOOKMARK_ACROSS_16}

                    ' Same 16-column layout as the along table, with zero rows for a bay with no
                    ' purlins.
                    Dim ArrVals(bay.BayPurlins.Count - 1, 15) As String

                    Dim ArrRowCount As Int32 = 0
                    Dim RowCount As Int32 = 0

                    Dim purlins As Solrorel.Sections.SortedCollectionBase = New Solrorel.Sections.SortedCollectionBase(bay.BayPurlins)
                    ' Sorted by run number, matching the along tables.
                    purlins.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)

                    For Each purlin As Projects.BayPurlin In purlins

                        PopulatePurlinValues(purlin, ArrVals, ArrRowCount)
                        ArrRowCount = ArrRowCount + 1

                    Next

                    report.PopulateBookMarksInTable(ArrHeadings, ArrVals)

                    ' Pastes a section for every across bay except the last, then advances the
                    ' cursor for each bay.
                    If i <> anumbays - 1 Then report.PasteClipboardToNewSection()
                    across_factor = across_factor + 1

                Next

            Next

            ' Clears only the local reference; the caller still holds the ReportOutput it passed
            ' in.
            report = Nothing

        End If

    End Sub

#Region "  Printer Functions  "

    ''' <summary>
    ''' Raised once per page. Each call walks _ReportFrames from the start, and the only progress
    ''' kept in this class is the page number. Whenever a Print call sets e.HasMorePages, the
    ''' handler exits so PrintDocument raises PrintPage again. Several checks reset HasMorePages to
    ''' False when the overflow came at the very last item, so no further page is requested.
    ''' </summary>
    Private Sub PurlinReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage
        Dim HasMorePages As Boolean = False
        Dim PrintablePageArea As RectangleF = New RectangleF()

        ' Preview draws against the full printable area. For a real printer the margins are
        ' subtracted; for example, X 20, HardMarginX 20 and Width 1060 give X 0 and Width 1020.
        If CType(sender, System.Drawing.Printing.PrintDocument).PrintController.IsPreview Then
            PrintablePageArea = PrintableArea(e)
        Else
            PrintablePageArea.X = PrintableArea(e).X - e.PageSettings.HardMarginX
            PrintablePageArea.Y = PrintableArea(e).Y - e.PageSettings.HardMarginY
            PrintablePageArea.Width = PrintableArea(e).Width - e.PageSettings.HardMarginX - PrintableArea(e).X
            PrintablePageArea.Height = PrintableArea(e).Height - e.PageSettings.HardMarginY - PrintableArea(e).Y
        End If

        ' Counted before the project check, so a call without a project still advances the page
        ' number.
        _Page += 1

        ' Each page starts drawing at 10,10.
        Dim TopLeft As PointF = New PointF(10, 10)

        ' Only print the reort is a project is loaded
        If Me.Project Is Nothing Then
            ' Without a project, HasMorePages keeps its default False, so the job ends after this
            ' page.
            Return
        End If

        ' Print the header.  It must have been generated in the BeginPrint event handler
        PrintHeader(sender, e, _Page, TopLeft)

        ' Loop through the reportframes collection and print each frame
        For Each ReportFrame As ReportFrame In _ReportFrames

            ' Print the frame. If there are no more pages then print the next frame
            ReportFrame.Print(e, TopLeft, PrintablePageArea, F12B)

            ' if there are more pages then exit the function 
            If e.HasMorePages Then Exit Sub

            ' Print the along bays title
            ReportFrame.BaysAlong.PrintTitle(e, TopLeft, F10B)

            ' Loop through the bays for this frame and print each one. 
            ' As soon as we get to a page that has no more space, error out of the method
            ' and the loop will be fired again.
            For Each ReportBay As ReportBay In ReportFrame.BaysAlong

                ' Print the bay
                ReportBay.Print(e, TopLeft, F10B, PrintablePageArea, F7B, F7)

                ' if there are more pages then exit the function 
                If e.HasMorePages Then
                    ' If the heading of a last bay with no purlins overflows in the last frame,
                    ' with no across bays to follow, nothing is left to print, so no new page is
                    ' requested.
                    If ReportBay.BayPurlins.Count = 0 AndAlso ReportBay.IsLastBay AndAlso ReportFrame.BaysAcross.Count = 0 AndAlso ReportFrame.IsLastFrame Then
                        e.HasMorePages = False
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If

                ' Print the bay purlin titles
                ReportBay.BayPurlins.PrintTitle(e, TopLeft, F7B, F7)

                ' if there are more pages then exit the function 
                If e.HasMorePages Then Exit Sub

                ' Print the bay purlins
                Dim PurlinRunNumber As Int32 = 0
                ' Sorted by PurlinRunNumber so printed rows follow the same order as the Word
                ' tables.
                Dim Purlins As Solrorel.Sections.SortedCollectionBase = New Solrorel.Sections.SortedCollectionBase(ReportBay.BayPurlins)
                Purlins.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)

                For Each ReportPurlin As ReportPurlin In Purlins

                    ReportPurlin.Print(e, TopLeft, F7)

                    If e.HasMorePages Then

                        ' Overflow at the last purlin of the last along bay of the last frame,
                        ' with no across bays to follow, ends the job. Any other overflow asks for
                        ' another page.
                        If ReportBay.IsLastBay AndAlso ReportFrame.BaysAcross.Count = 0 AndAlso ReportPurlin.IsLastPurlin AndAlso ReportFrame.IsLastFrame Then
                            e.HasMorePages = False
                        End If

                        Exit Sub

                    End If

                Next

                If e.HasMorePages Then
                    If ReportBay.IsLastBay Then e.HasMorePages = False
                    Exit Sub
                End If

            Next

            ' has more pages
            If e.HasMorePages Then Exit Sub

            ' if this is the last frame then set has more pages to false, if not then exit
            If Me._ReportFrames.Indexof(ReportFrame) = Me._ReportFrames.Count - 1 Then
                ' The last frame with no across bays finishes the job here.
                If ReportFrame.BaysAcross.Count = 0 Then
                    e.HasMorePages = False
                    Exit Sub
                End If
            End If

            ' Print the across bays title
            ReportFrame.BaysAcross.PrintTitle(e, TopLeft, F10B)

            ' as soon as we get to a page that has no more space, error out of the method
            ' and the loop will be fired again.
            If e.HasMorePages Then Exit Sub

            ' Loop through the bays for this frame and print each one. 
            For Each ReportBay As ReportBay In ReportFrame.BaysAcross

                ' Print the bay
                ReportBay.Print(e, TopLeft, F10B, PrintablePageArea, F7B, F7)

                ' if there are more pages then exit the function 
                If e.HasMorePages Then
                    ' Same end-of-job check as for along bays, applied to the last across bay with
                    ' no purlins.
                    If ReportBay.BayPurlins.Count = 0 AndAlso ReportBay.IsLastBay AndAlso ReportFrame.IsLastFrame Then
                        e.HasMorePages = False
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If

                ' Print the bay purlin titles
                ReportBay.BayPurlins.PrintTitle(e, TopLeft, F7B, F7)

                ' if there are more pages then exit the function 
                If e.HasMorePages Then Exit Sub

                ' Print the bay purlins
                Dim PurlinRunNumber As Int32 = 0
                Dim Purlins As Solrorel.Sections.SortedCollectionBase = New Solrorel.Sections.SortedCollectionBase(ReportBay.BayPurlins)
                Purlins.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)

                For Each ReportPurlin As ReportPurlin In Purlins

                    ReportPurlin.Print(e, TopLeft, F7)

                    If e.HasMorePages Then

                        ' Across bays come last in a frame, so no further count needs checking
                        ' before the job ends.
                        If ReportBay.IsLastBay AndAlso ReportPurlin.IsLastPurlin AndAlso ReportFrame.IsLastFrame Then
                            e.HasMorePages = False
                        End If

                        Exit Sub

                    End If

                Next

            Next

            ' End Bay Loop

            If e.HasMorePages Then Exit Sub

            ' Reaching here means the frame printed without overflow. The loop goes on to the next
            ' frame on the same page.
            e.HasMorePages = False

        Next

    End Sub

    ''' <summary>
    ''' Runs once per print job before the first PrintPage. It creates the fonts, resets the page
    ''' count and rebuilds _ReportFrames from the project, starting at index _currentFrameNumber
    ''' (initially 0).
    ''' </summary>
    Private Sub PurlinReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.BeginPrint

        ' Create the fonts required for printing
        Me.CreateFonts()

        ' Reset the current page
        _Page = 0

        ' Create the "reportFrames" collection
        _ReportFrames = New ReportFrames(_PlanView, _AlongView, _AcrossView)

        ' Populate the "reportFrames" collection
        For FrameNumber As Int32 = _currentFrameNumber To Me.Project.BuildingDimensions.BuildingDimensionsFrames.Count - 1
            ' Frames are added by zero-based index, so the print order is the project's frame
            ' order.
            Dim Frame As Evriria.Solrorel.Design.Projects.BuildingDimensionsFrame = Me.Project.BuildingDimensions.BuildingDimensionsFrames(FrameNumber)
            _ReportFrames.Add(Frame)
        Next

    End Sub
    ''' <summary>
    ''' Frees the fonts and empties _ReportFrames after the job; the next job rebuilds both in
    ''' BeginPrint.
    ''' </summary>
    Private Sub PurlinReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.EndPrint

        ' Dispose of the fonts used for printing
        Me.DisposeFonts()

        ' Dispose of the reportFrames collection
        _ReportFrames.Clear()
        _ReportFrames = Nothing

    End Sub

#End Region

#Region "  Workings  "

    ''' <summary>
    ''' Renders a frame off-screen. A DesignView is filled late-bound by the plan view's
    ''' PopulateView(view, frame), sized to 800x500, zoomed to fit, exported and disposed. The
    ''' caller must dispose the returned bitmap.
    ''' </summary>
    Private Function GetFrameImage(ByVal frame As Projects.BuildingDimensionsFrame) As Bitmap

        Dim v As Controls.DesignView = New Controls.DesignView

        ' CallByName resolves PopulateView at run time, so _PlanView must be set and accept a
        ' DesignView and a frame, or this call fails.
        Call CallByName(_PlanView, "PopulateView", CallType.Method, v, frame)

        v.Width = 800
        v.Height = 500
        ' Zooming comes after sizing, so the fit uses the final canvas.
        v.ZoomAll()

        GetFrameImage = CType(v.ExportAsImage(), Bitmap)
        v.Dispose()
        v = Nothing

    End Function
    ''' <summary>
    ''' Follows the same steps as GetFrameImage, but the caller picks the along or across view,
    ''' PopulateView also receives the bay, and the canvas is 800x400.
    ''' </summary>
    Private Function GetBayImage(ByVal frame As Projects.BuildingDimensionsFrame, ByVal bay As Projects.Bay, ByVal view As Object) As Bitmap

        Dim v As Controls.DesignView = New Controls.DesignView

        Call CallByName(view, "PopulateView", CallType.Method, v, frame, bay)

        v.Width = 800
        v.Height = 400
        v.ZoomAll()

        GetBayImage = CType(v.ExportAsImage(), Bitmap)
        v.Dispose()
        v = Nothing

    End Function

    ''' <summary>
    ''' Writes one purlin into row iRowCount of the caller's 16-column array. Arrays are references,
    ''' so these writes reach the caller even though the array is passed ByVal.
    ''' </summary>
    Private Function PopulatePurlinValues(ByVal purlin As Evriria.Solrorel.Design.Projects.BayPurlin, ByVal Vals(,) As String, ByVal iRowCount As Int32) As Boolean

        Vals(iRowCount, 0) = purlin.PurlinRunNumber.ToString

        Dim sSystemType As String = ""
        ' Any SystemType without a case here leaves the cell as an empty string; the same holds
        ' for the other enum cells below.
        Select Case purlin.SystemType
            Case Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes.DoubleSpanSleeved : sSystemType = "DS"
            Case Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths : sSystemType = "HEBD"
            Case Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths : sSystemType = "HEBS"
            Case Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes.SingleSpanLengths : sSystemType = "S"
            Case Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes.SingleSpanSleeved : sSystemType = "SS"
        End Select
        Vals(iRowCount, 1) = sSystemType

        Dim sSpanType As String = ""
        Select Case purlin.SpanType
            Case Solrorel.Design.Projects.BayPurlin.SpanTypes.DoubleSpan : sSpanType = "Double"
            Case Solrorel.Design.Projects.BayPurlin.SpanTypes.SingleSpan : sSpanType = "Single"
        End Select
        Vals(iRowCount, 2) = sSpanType

        Dim sLocation As String = ""
        Select Case purlin.BayLocation
            Case Solrorel.Design.Projects.BayPurlin.BayLocations.ExternalBay : sLocation = "E Bay"
            Case Solrorel.Design.Projects.BayPurlin.BayLocations.InternalBay : sLocation = "I Bay"
        End Select
        Vals(iRowCount, 3) = sLocation

        Dim sPosition As String = ""
        Select Case purlin.BayPosition
            Case Solrorel.Design.Projects.BayPurlin.BayPositions.LeftHand : sPosition = "Left Hand"
            Case Solrorel.Design.Projects.BayPurlin.BayPositions.RightHand : sPosition = "Right Hand"
        End Select
        Vals(iRowCount, 4) = sPosition

        ' Converts DistanceFromType to text through the converter its type declares, which for a
        ' plain EnumConverter is the enum member name.
        With TypeDescriptor.GetConverter(purlin.DistanceFromType)
            Vals(iRowCount, 5) = .ConvertTo(purlin.DistanceFromType, GetType(String)).ToString
        End With

        ' If DistanceFrom_mm is fractional, CType rounds it to the nearest even integer, so 1234.5
        ' shows as "1234 mm" and 1235.5 as "1236 mm".
        Vals(iRowCount, 6) = System.String.Format("{0} mm", CType(purlin.DistanceFrom_mm, Int32))
        Vals(iRowCount, 7) = purlin.SelectedSectionName
        Vals(iRowCount, 8) = purlin.FormattedSectionWeight_kgm
        ' The remaining columns take the purlin's ready-formatted text as is.
        Vals(iRowCount, 9) = purlin.RestraintType
        Vals(iRowCount, 10) = purlin.SelectedNumberOfRestraintsAText
        Vals(iRowCount, 11) = purlin.SelectedNumberOfRestraintsBText
        Vals(iRowCount, 12) = purlin.FormattedAppliedCapacity_Downward_Ratio
        Vals(iRowCount, 13) = purlin.FormattedAppliedCapacity_Upward_Ratio
        Vals(iRowCount, 14) = purlin.FormattedDeflection_Downward_Ratio
        Vals(iRowCount, 15) = purlin.FormattedDeflection_Upward_Ratio

    End Function
#End Region

End Class

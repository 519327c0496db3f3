Imports System.Drawing.Printing
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Reporting


''' <summary>
''' Builds a report, both as printed pages and as a filled Word template, of the external pressure
''' coefficient zones for each face of each roof frame. Both paths visit faces 1 to 4 of every frame
''' in order, one page per face, and keep the current frame index and face number in two fields so
''' that GetResourceName can pick the roof diagram for that page. On paper, BeginPrint resets the
''' counters and creates fonts, each PrintPage call draws the header, frame, face, zone table and
''' diagram and then advances the counters, and EndPrint disposes the fonts. The Word path copies
''' the template body once and pastes it onto a new page for every face after the first.
''' </summary>
Public Class ExternalWindPressureCoEfficientsReport
    Inherits ReportBase

#Region " Declarations "

    ''' <summary>
    ''' Format strings for the printed frame and face titles, followed by the printed zone table's
    ''' column captions; PrintFaceDetails measures each caption to place the next column, so
    ''' lengthening one shifts every column to its right.
    ''' </summary>
    Private Const FRAME_NUMBER As String = "Frame Number: {0}"
    Private Const FACE_NUMBER As String = "Face Number: {0}"
    Private Const FACE_ZONE As String = "Zone"
    Private Const FACE_ZONE_WIDTH_DEPTH As String = "Zone Width and Depth"
    Private Const FACE_DYNAMIC_PRESSURE As String = "Dynamic Pressure - q"
    Private Const FACE_SIZE_EFFECT_FACTOR As String = "Size Effect Factor - Cae"
    Private Const FACE_CPE_PRESSURE As String = "Cpe (pressure)"
    Private Const FACE_CPE_SUCTION As String = "Cpe (suction)"
    Private Const FACE_EXTERNAL_APPLIED_LOADS As String = "External Applied Loads"

    ''' <summary>
    ''' Bookmark names in the Word template. WindImage, FrameNumber and FaceNumber are filled once
    ''' per page; Zone through ExternalAppliedLoads name the table columns and must stay in the same
    ''' order as the columns built in PopulateWordTemplate.
    ''' </summary>
    Private Const FACE_DETAILS_BOOKMARK_1 As String = "WindImage"
    Private Const FACE_DETAILS_BOOKMARK_2 As String = "FrameNumber"
    Private Const FACE_DETAILS_BOOKMARK_3 As String = "Zone"
    Private Const FACE_DETAILS_BOOKMARK_4 As String = "ZoneWidth"
    Private Const FACE_DETAILS_BOOKMARK_5 As String = "DynamicPressure"
    Private Const FACE_DETAILS_BOOKMARK_6 As String = "SizeEffectFactor"
    Private Const FACE_DETAILS_BOOKMARK_7 As String = "CpePressure"
    Private Const FACE_DETAILS_BOOKMARK_8 As String = "CpeSuction"
    Private Const FACE_DETAILS_BOOKMARK_9 As String = "ExternalAppliedLoads"
    Private Const FACE_DETAILS_BOOKMARK_10 As String = "FaceNumber"

    ''' <summary>
    ''' Zero-based index of the frame being output and one-based number of the face (1 to 4); both
    ''' are shared by the paging logic, the print helpers and GetResourceName, and read -1 until a
    ''' report run sets them.
    ''' </summary>
    Private _currentFrameNumber As Integer = -1
    Private _currentFaceNumber As Integer = -1

#End Region


#Region " Constructors "


    ''' <summary>
    ''' Chains to the project constructor with Nothing, so no project is attached at construction.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub


    Public Sub New(ByVal prj As Project)

        ' Hands the base class the project, the two report titles and the Word template file name
        ' that the Word output is built from.
        MyBase.New(prj, "Multibeam Design Software - External Wind Pressure Coefficients Report", "Multibeam Design Software - Whole Roof Design", "ExternalWindPressureCoEfficientsReport.dot")
    End Sub

#End Region

#Region " Publics "


#Region " Word Template "

    ''' <summary>
    ''' Any sender that is not a ReportOutput is ignored. With at least one frame, the template body
    ''' is copied once and every frame and face pair gets its own page, so 3 frames give 12 face
    ''' pages.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        ' Send me a reportOutput ! 
        If TypeOf (sender) Is ReportOutput Then
            Dim output As ReportOutput = CType(sender, ReportOutput)
            Dim pagebreak As Boolean

            Dim imagePath As String
            Dim imageBookmark As String

            ' Start the frame count at zero
            Me._currentFrameNumber = 0
            ' True only for the first face page, which reuses the template body already in the
            ' document instead of pasting a new copy.
            pagebreak = True

            If Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count >= 1 Then
                output.CopyDocumentBody()

                ' Loop through all roof frames
                For Me._currentFrameNumber = 0 To Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count - 1

                    ' The loops count with the fields rather than locals because GetResourceName
                    ' reads them to choose the diagram; every frame is taken to have four faces,
                    ' indexed 0 to 3 as face number minus 1.
                    For Me._currentFaceNumber = 1 To 4

                        If pagebreak Then
                            pagebreak = False
                        Else
                            ' Pastes the body copied above onto a new page, giving fresh bookmarks
                            ' for this face to fill.
                            output.PasteToNewPage()
                        End If

                        ' Replace the bookmarks
                        output.PopulateBookMark(FACE_DETAILS_BOOKMARK_2, (Me._currentFrameNumber + 1).ToString, False)
                        ' Frame titles in Word are the loop index plus one, so index 0 shows as 1,
                        ' while the printed pages use each frame's FrameNumber property; the face
                        ' number goes in as is.
                        output.PopulateBookMark(FACE_DETAILS_BOOKMARK_10, Me._currentFaceNumber.ToString, False)

                        ' Add the image
                        imageBookmark = GetResourceName()
                        ' GetImage turns the diagram file name into a path for the image bookmark;
                        ' the name depends on roof type, pitch, face and whether this is an end
                        ' frame.
                        imagePath = GetImage(imageBookmark)
                        output.PopulateBookMarkWithImage(FACE_DETAILS_BOOKMARK_1, imagePath, False)

                        ' Holds the template's column bookmark names at indices 0 to 6, one for
                        ' each of the seven columns of every table row below.
                        Dim headers(6) As String
                        headers(0) = FACE_DETAILS_BOOKMARK_3
                        headers(1) = FACE_DETAILS_BOOKMARK_4
                        headers(2) = FACE_DETAILS_BOOKMARK_5
                        headers(3) = FACE_DETAILS_BOOKMARK_6
                        headers(4) = FACE_DETAILS_BOOKMARK_7
                        headers(5) = FACE_DETAILS_BOOKMARK_8
                        headers(6) = FACE_DETAILS_BOOKMARK_9

                        ' One row per zone and seven columns; the upper bound is Count - 1, so 5
                        ' zones give rows 0 to 4.
                        Dim table(Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(Me._currentFrameNumber).ExternalPressureCoefficientFaces(Me._currentFaceNumber - 1).ExternalPressureCoefficientZones.Count - 1, 6) As String
                        Dim i As Integer = 0

                        For Each Zone As ExternalPressureCoefficientZone In Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(Me._currentFrameNumber).ExternalPressureCoefficientFaces(Me._currentFaceNumber - 1).ExternalPressureCoefficientZones
                            table(i, 0) = Zone.ZoneString
                            table(i, 1) = Zone.ZoneDimensionsString
                            ' Numbers are fixed to three decimals with at least one integer digit,
                            ' for example 0.4567 becomes 0.457 and 1.2 becomes 1.200; the printed
                            ' page uses the same formats.
                            table(i, 2) = String.Format("{0:#0.000}", Zone.WorstCase_DynamicPressure_q)
                            table(i, 3) = String.Format("{0:0.000}", Zone.WorstCase_SizeEffectFactor_Ca)
                            table(i, 4) = String.Format("{0:0.000}", Zone.ExternalCoefficientFactor_Cpe_Pressure)
                            table(i, 5) = String.Format("{0:0.000}", Zone.ExternalCoefficientFactor_Cpe_Suction)
                            table(i, 6) = Zone.ExternalAppliedLoads
                            i += 1
                        Next

                        ' Hands the header bookmarks and the zone grid to the output to fill the
                        ' template table for this page.
                        output.PopulateBookMarksInTable(headers, table)

                    Next

                Next
            End If

            ' The report header is filled after all face pages exist, and also when there are no
            ' frames.
            PopulateWordTemplateHeader(sender)

        End If

    End Sub

#End Region


#End Region

#Region " Handles "

    ''' <summary>
    ''' Runs once when a print job starts: fonts are created for the page handlers and the counters
    ''' point at frame 0, face 1, the first page.
    ''' </summary>
    Private Sub ExternalWindPressureCoEfficientsReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.BeginPrint
        CreateFonts()

        ' Start the frame count at zero
        Me._currentFrameNumber = 0
        Me._currentFaceNumber = 1
    End Sub

    Private Sub ExternalWindPressureCoEfficientsReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.EndPrint
        ' Fonts are released after the job; frame -1 with face 4 leaves the counters outside the
        ' paging range until the next BeginPrint resets them.
        DisposeFonts()
        Me._currentFrameNumber = -1
        Me._currentFaceNumber = 4
    End Sub

    ''' <summary>
    ''' Draws one face of one frame per call and advances the counters. Each frame takes four pages,
    ''' so with two frames the calls print frame 0 faces 1 to 4, then frame 1 faces 1 to 4, eight
    ''' pages in all.
    ''' </summary>
    Private Sub ExternalWindPressureCoEfficientsReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage

        ' Starts at 10,10 in page units; the print helpers take it ByRef and move its Y down as
        ' they draw, so each section begins below the previous one.
        Dim PointOfOrigin As New PointF(10, 10)

        ' With no project or no frames nothing is drawn and HasMorePages stays false, so the job
        ' ends after one blank page.
        If Not Project Is Nothing AndAlso Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count > 0 Then

            PrintHeader(sender, e, 1, PointOfOrigin)

            PrintFrameNumber(e, PointOfOrigin)
            PrintFaceNumber(e, PointOfOrigin)
            PrintFaceDetails(e, PointOfOrigin)
            PrintFacePicture(e, PointOfOrigin)

            ' After face 4 the next frame starts on a new page unless this is the last frame
            ' counted in OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames; Exit Sub keeps
            ' the face check below from moving the reset face number on to 2.
            If Me._currentFaceNumber = 4 AndAlso Me._currentFrameNumber < Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then

                ' More pages to follow as there are more frames
                Me._currentFrameNumber += 1
                Me._currentFaceNumber = 1
                e.HasMorePages = True
                Exit Sub
            ElseIf Me._currentFaceNumber = 4 AndAlso Me._currentFrameNumber <> Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then

                ' No more pages to follow
                e.HasMorePages = False
            End If


            ' Faces 1 to 3 always request another page for the next face of the same frame; after
            ' face 4 of the last frame HasMorePages is left false and printing stops.
            If Me._currentFaceNumber < 4 Then

                ' More pages to follow for the roof faces
                Me._currentFaceNumber += 1
                e.HasMorePages = True
            End If
        End If

    End Sub


#End Region

#Region " Privates "


#Region " Printing "

    ''' <summary>
    ''' Prints the frame's own FrameNumber in F12B and moves the origin down two line heights; the
    ''' origin is ByRef because PointF is a structure and a ByVal copy would not move the caller's
    ''' point.
    ''' </summary>
    Private Sub PrintFrameNumber(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        e.Graphics.DrawString(String.Format(FRAME_NUMBER, Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(Me._currentFrameNumber).FrameNumber), F12B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += (F12B.Height * 2)
    End Sub

    ''' <summary>
    ''' Same pattern for the face number in F10B, moving down two line heights of that font.
    ''' </summary>
    Private Sub PrintFaceNumber(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        e.Graphics.DrawString(String.Format(FACE_NUMBER, Me._currentFaceNumber), F10B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += (F10B.Height * 2)
    End Sub

    ''' <summary>
    ''' Draws a header row of captions, then one row per zone of the current face. Each column's
    ''' left edge is the previous edge plus the measured caption width plus 5, so column widths
    ''' follow the captions, not the data.
    ''' </summary>
    Private Sub PrintFaceDetails(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        ' Create the column offsets
        Dim zoneDimensionColumn As Single
        Dim dynamicPressureQColumn As Single
        Dim sizeEffectFactorCaeColumn As Single
        Dim faceCpePressureColumn As Single
        Dim faceCpeSuctionColumn As Single
        Dim externalAppliedLoadsColumn As Single

        With e.Graphics
            Dim currentPointOfOrigin As PointF

            ' The horizontal walk works on a copy so the caller's X stays at the left margin.
            currentPointOfOrigin = PointOfOrigin

            Dim zoneColumnTopLeft As Single = currentPointOfOrigin.X
            .DrawString(FACE_ZONE, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_ZONE, F8B).Width + 5)

            zoneDimensionColumn = currentPointOfOrigin.X
            .DrawString(FACE_ZONE_WIDTH_DEPTH, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_ZONE_WIDTH_DEPTH, F8B).Width + 5)

            dynamicPressureQColumn = currentPointOfOrigin.X
            .DrawString(FACE_DYNAMIC_PRESSURE, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_DYNAMIC_PRESSURE, F8B).Width + 5)

            sizeEffectFactorCaeColumn = currentPointOfOrigin.X
            .DrawString(FACE_SIZE_EFFECT_FACTOR, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_SIZE_EFFECT_FACTOR, F8B).Width + 5)

            faceCpePressureColumn = currentPointOfOrigin.X
            .DrawString(FACE_CPE_PRESSURE, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_CPE_PRESSURE, F8B).Width + 5)

            faceCpeSuctionColumn = currentPointOfOrigin.X
            .DrawString(FACE_CPE_SUCTION, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_CPE_SUCTION, F8B).Width + 5)

            externalAppliedLoadsColumn = currentPointOfOrigin.X
            .DrawString(FACE_EXTERNAL_APPLIED_LOADS, F8B, Brushes.Black, currentPointOfOrigin)
            currentPointOfOrigin.X += (.MeasureString(FACE_EXTERNAL_APPLIED_LOADS, F8B).Width + 5)

            ' Only Y of the caller's origin moves here: down one header height plus 5 to the first
            ' data row.
            PointOfOrigin.Y += F8B.Height + 5

            currentPointOfOrigin = PointOfOrigin
            For Each Zone As ExternalPressureCoefficientZone In Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(Me._currentFrameNumber).ExternalPressureCoefficientFaces(Me._currentFaceNumber - 1).ExternalPressureCoefficientZones
                ' Each value is drawn at its column's recorded X and the row's Y; rows are
                ' F8.Height + 5 apart, so n zones take n times that height.
                .DrawString(Zone.ZoneString, F8, Brushes.Black, New PointF(zoneColumnTopLeft, currentPointOfOrigin.Y))
                .DrawString(Zone.ZoneDimensionsString, F8, Brushes.Black, New PointF(zoneDimensionColumn, currentPointOfOrigin.Y))
                .DrawString(String.Format("{0:#0.000}", Zone.WorstCase_DynamicPressure_q), F8, Brushes.Black, New PointF(dynamicPressureQColumn, currentPointOfOrigin.Y))
                .DrawString(String.Format("{0:0.000}", Zone.WorstCase_SizeEffectFactor_Ca), F8, Brushes.Black, New PointF(sizeEffectFactorCaeColumn, currentPointOfOrigin.Y))
                .DrawString(String.Format("{0:0.000}", Zone.ExternalCoefficientFactor_Cpe_Pressure), F8, Brushes.Black, New PointF(faceCpePressureColumn, currentPointOfOrigin.Y))
                .DrawString(String.Format("{0:0.000}", Zone.ExternalCoefficientFactor_Cpe_Suction), F8, Brushes.Black, New PointF(faceCpeSuctionColumn, currentPointOfOrigin.Y))
                .DrawString(Zone.ExternalAppliedLoads.ToString, F8, Brushes.Black, New PointF(externalAppliedLoadsColumn, currentPointOfOrigin.Y))
                currentPointOfOrigin.Y += F8.Height + 5
            Next
            ' Two extra line heights of space separate the table from the diagram, and the final Y
            ' is passed back to the caller.
            currentPointOfOrigin.Y += F8.Height * 2
            PointOfOrigin.Y = currentPointOfOrigin.Y
        End With
    End Sub

    ''' <summary>
    ''' Draws the diagram for this frame and face at the current origin, loading it from the
    ''' resource named by GetResourceName.
    ''' </summary>
    Private Sub PrintFacePicture(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        ' Get the Graphics component
        With e.Graphics
            Dim ImageBitMap As Bitmap

            ' The stream from GetResource is decoded into an image and cast to Bitmap.
            ImageBitMap = CType(System.Drawing.Image.FromStream(GetResource(GetResourceName)), Bitmap)

            ' Check the size of the bitmap against the page size
            If Not e.PageSettings.Landscape Then

                ' On portrait pages the image is rescaled to the page width minus 100 while
                ' keeping its stored height, so only its width changes; a page 850 wide gives a
                ' 750 wide image. Landscape pages draw it at its stored size.
                ImageBitMap = New Bitmap(ImageBitMap, e.PageBounds.Width - 100, ImageBitMap.Height)
            End If

            e.Graphics.DrawImage(ImageBitMap, PointOfOrigin.X, PointOfOrigin.Y)
        End With
    End Sub

    ''' <summary>
    ''' Builds the diagram file name, ending in .png, for the current face and frame from the roof
    ''' type and pitch of the shared project instance, returning Nothing when there is none. The
    ''' end-bay tests take the frame count from the report's own Project.
    ''' </summary>
    Private Function GetResourceName() As String

        Dim returnValue As String
        Dim currentProject As Evriria.Solrorel.Design.Projects.Project

        currentProject = Evriria.Solrorel.Design.Projects.Project.SharedInstance

        If Not currentProject Is Nothing Then

            Select Case currentProject.BuildingDimensions.RoofType
                ' Duo-pitch roofs choose by the sign of the face 1 pitch; at a pitch of exactly 0
                ' the name stays Duo, giving Duo.png.
                Case BuildingDimensions.RoofTypes.DuoPitched

                    ' duo pitch roof
                    returnValue = "Duo"

                    ' Check the actual building
                    If currentProject.BuildingDimensions.Face1RoofPitch_degrees < 0 Then
                        'minus
                        Select Case Me._currentFaceNumber
                            ' Faces 1 and 3 have separate end-bay diagrams: face 1 for frame index
                            ' 0 and face 3 for the last frame; every other frame uses the
                            ' second-plus-bay diagram.
                            Case 1
                                ' Which bay are we in
                                If Me._currentFrameNumber = 0 Then
                                    returnValue = "DuoMinusFace1EndBay"
                                Else
                                    returnValue = "DuoMinusFace1SecondPlusBay"
                                End If
                            Case 2
                                returnValue = "DuoMinusFace2"
                            Case 3
                                If Me._currentFrameNumber = Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count - 1 Then
                                    returnValue = "DuoMinusFace3EndBay"
                                Else
                                    returnValue = "DuoMinusFace3SecondPlusBay"
                                End If
                            Case 4
                                returnValue = "DuoMinusFace4"
                        End Select

                    ElseIf currentProject.BuildingDimensions.Face1RoofPitch_degrees > 0 Then
                        'plus
                        If Math.Abs(currentProject.BuildingDimensions.Face1RoofPitch_degrees - currentProject.BuildingDimensions.Face3RoofPitch_degrees) < 10.0 Then
                            ' Positive pitches whose face 1 and face 3 values differ by under 10
                            ' degrees count as equal: 15 and 22 differ by 7 and use the DuoPlus
                            ' diagrams, while 15 and 30 differ by 15 and use UnequalDuoPlus for
                            ' faces 1 and 3.
                            Select Case Me._currentFaceNumber
                                Case 1
                                    ' Which bay are we in
                                    If Me._currentFrameNumber = 0 Then
                                        returnValue = "DuoPlusFace1EndBay"
                                    Else
                                        returnValue = "DuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    returnValue = "DuoPlusFace2"
                                Case 3
                                    If Me._currentFrameNumber = Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count - 1 Then
                                        returnValue = "DuoPlusFace3EndBay"
                                    Else
                                        returnValue = "DuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    returnValue = "DuoPlusFace4"
                            End Select
                        Else
                            ' Faces 2 and 4 share the DuoPlus diagrams with the equal-pitch case;
                            ' only faces 1 and 3 change.
                            Select Case Me._currentFaceNumber
                                Case 1
                                    ' Which bay are we in
                                    If Me._currentFrameNumber = 0 Then
                                        returnValue = "UnequalDuoPlusFace1EndBay"
                                    Else
                                        returnValue = "UnequalDuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    returnValue = "DuoPlusFace2"
                                Case 3
                                    If Me._currentFrameNumber = Project.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames.Count - 1 Then
                                        returnValue = "UnequalDuoPlusFace3EndBay"
                                    Else
                                        returnValue = "UnequalDuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    returnValue = "DuoPlusFace4"
                            End Select
                        End If
                    End If
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    ' Flat roof variants have one diagram per face number, for example
                    ' FlatRoofCurvedFace2 for face 2.
                    returnValue = String.Format("FlatRoofCurvedFace{0}", Me._currentFaceNumber)
                Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                    returnValue = String.Format("FlatRoofMansardFace{0}", Me._currentFaceNumber)
                Case BuildingDimensions.RoofTypes.FlatWithParapets
                    returnValue = String.Format("FlatRoofParapetFace{0}", Me._currentFaceNumber)
                Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    returnValue = String.Format("FlatRoofSharpFace{0}", Me._currentFaceNumber)
                Case BuildingDimensions.RoofTypes.Hipped
                    ' Hipped roofs follow the sign of the hipped pitch, so face 3 with a negative
                    ' pitch becomes HippedMinusFace3; a pitch of exactly 0 leaves Hipped.png.
                    returnValue = "Hipped"
                    If currentProject.BuildingDimensions.HippedRoofPitch_degrees < 0 Then
                        returnValue = String.Format("{0}MinusFace{1}", returnValue, Me._currentFaceNumber)
                    ElseIf currentProject.BuildingDimensions.HippedRoofPitch_degrees > 0 Then
                        returnValue = String.Format("{0}PlusFace{1}", returnValue, Me._currentFaceNumber)
                    End If
                Case BuildingDimensions.RoofTypes.MonoPitched
                    ' Mono roofs use MonoFace plus the face number, with no end-bay variants.
                    returnValue = String.Format("MonoFace{0}", Me._currentFaceNumber)
            End Select

            ' The extension is added once here for every roof type.
            returnValue = String.Format("{0}.png", returnValue)
            Return returnValue
        End If

        ' Reached only when there is no shared project instance.
        Return Nothing
    End Function

#End Region


#End Region


#Region " Internals "


#Region " Others "
    ''' <summary>
    ''' Lets code outside the PrintDocument events set up and release the fonts the page helpers
    ''' draw with; unlike BeginPrint it leaves the frame and face counters untouched, so those are
    ''' set through the properties below.
    ''' </summary>
    Friend Sub BeginReport()
        CreateFonts()
    End Sub

    Friend Sub EndReport()
        DisposeFonts()
    End Sub

    ''' <summary>
    ''' Draws one page through the same handler as the print event, including its counter advance
    ''' and HasMorePages setting.
    ''' </summary>
    Friend Sub PrintReport(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ExternalWindPressureCoEfficientsReport_PrintPage(sender, e)
    End Sub
#End Region

    'These are needed to reset the instance correctly to prevent test trauma
    Friend Property CurrentFaceNumber() As Integer
        Get
            ' Exposes the one-based face counter used by the paging logic; setting it chooses
            ' which face the next PrintReport call draws.
            Return Me._currentFaceNumber
        End Get
        Set(ByVal value As Integer)
            Me._currentFaceNumber = value
        End Set
    End Property

    Friend Property CurrentFrameNumber() As Integer
        Get
            ' Zero-based frame index counterpart; set it together with the face number to start
            ' from a given page.
            Return Me._currentFrameNumber
        End Get
        Set(ByVal value As Integer)
            Me._currentFrameNumber = value
        End Set
    End Property


#End Region

End Class

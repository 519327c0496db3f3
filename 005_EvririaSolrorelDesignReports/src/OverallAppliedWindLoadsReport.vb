Imports System.Drawing
Imports System.Drawing.Printing
Imports Evriria
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Reporting

Public Class OverallAppliedWindLoadsReport
    Inherits ReportBase

    ''' <summary>
    ''' Zero-based index into RoofOverallAppliedWindLoadFrames for the page being built. It
    ''' holds -1 outside a print run. BeginPrint, PopulateWordTemplate or a host report resets
    ''' it to 0.
    ''' </summary>
    Private _currentFrameNumber As Integer = -1
    ''' <summary>
    ''' Face on the current frame, counted 1 to 4, so the faces collection is indexed with this
    ''' value minus 1. GetResourceName reads both cursors, so they must point at the right page
    ''' before it is called.
    ''' </summary>
    Private _currentFaceNumber As Integer = -1

#Region " Constants "

    'cell ids for main page (swap text for values in all non-label cells)
    Private Const FRAME_NUMBER               As String = "Frame Number: {0}"
    ''' <summary>
    ''' Face title for the printed page. {0} receives the 1-based face cursor, while the frame
    ''' title above takes the frame's own FrameNumber property.
    ''' </summary>
    Private Const FACE_NUMBER                As String = "Face Number: {0}"

    'cell ids for cpie file
    Private Const FACE_ZONE                  As String = "Zone"
    ''' <summary>
    ''' Column headings for the printed zone table. PrintFaceDetails makes each column as wide
    ''' as its heading's measured width plus 5.
    ''' </summary>
    Private Const FACE_ZONE_WIDTH_DEPTH      As String = "Zone Width and Depth"
    Private Const FACE_EXTERNAL_APPLIED_LOADS As String = "External Applied Loads"
    Private Const FACE_INTERNAL_APPLIED_LOADS As String = "Internal Applied Loads"
    Private Const FACE_OVERALL_APPLIED_LOADS As String = "Overall Applied Loads"

    'Bookmarks for the word file 
    Private Const FACE_DETAILS_BOOKMARK_1    As String = "WindImage"
    ''' <summary>
    ''' Template bookmark names. FrameNumber and FaceNumber take the 1-based counters, WindImage
    ''' takes the diagram, and the four names after Zone label the table columns passed to
    ''' PopulateBookMarksInTable.
    ''' </summary>
    Private Const FACE_DETAILS_BOOKMARK_2    As String = "FrameNumber"
    Private Const FACE_DETAILS_BOOKMARK_3    As String = "Zone"
    Private Const FACE_DETAILS_BOOKMARK_4    As String = "ZoneWidth"
    Private Const FACE_DETAILS_BOOKMARK_5    As String = "ExternalAppliedLoads"
    Private Const FACE_DETAILS_BOOKMARK_6    As String = "InternalAppliedLoads"
    Private Const FACE_DETAILS_BOOKMARK_7    As String = "OverallAppliedLoads"
    Private Const FACE_DETAILS_BOOKMARK_8    As String = "FaceNumber"

#End Region

    ''' <summary>
    ''' Creates the report with no project. PrintPage checks for a Nothing project before
    ''' drawing anything.
    ''' </summary>
    Public Sub New()

        Me.New(Nothing)

    End Sub

    ''' <summary>
    ''' Passes the project, the two titles and the Word template file name to the base
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal prj As Project)

        MyBase.New(prj, "Multibeam Design Software - Overall Applied Wind Loads Report", "Multibeam Design Software - Whole Roof Design", "OverallAppliedWindLoadsReport.dot")

    End Sub

    ''' <summary>
    ''' Builds the Word output. The template body is copied once and then pasted onto a new page
    ''' for every frame and face after the first, and each page's bookmarks are filled in. With
    ''' 3 frames that gives 12 pages and 11 pastes. Nothing happens when sender is not a
    ''' ReportOutput. The header is filled last, after all pages exist.
    ''' </summary>
    Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        If (TypeOf sender Is ReportOutput) Then
            Dim Rpt As ReportOutput = DirectCast(sender, ReportOutput)

            Dim isFirstPage As Boolean
            Dim resName As String
            Dim imageLocation As String

            Dim T As String()
            Dim X As Integer

            ' Resets the frame cursor. The loops below then drive both cursors, so
            ' GetResourceName sees the page being filled.
            _currentFrameNumber = 0

            'get one item from collection
            isFirstPage = True
            ' With no frames no page is copied, and only the header gets populated.
            If Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count >= 1 Then

                'do copy page - Does not remove ruler !!!
                Rpt.CopyDocumentBody()

                ' The Word page labels the frame as index plus 1, whereas the printed page
                ' shows the frame's FrameNumber property.
                For _currentFrameNumber = 0 To Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1
                    For _currentFaceNumber = 1 To 4
                        ' The copied body is still on the first page, so only the later faces
                        ' need a paste before their bookmarks are filled.
                        If isFirstPage Then
                            isFirstPage = False
                        Else
                            Rpt.PasteToNewPage()
                        End If

                        'add values
                        Rpt.PopulateBookMark(FACE_DETAILS_BOOKMARK_2, (_currentFrameNumber + 1).ToString, False)
                        Rpt.PopulateBookMark(FACE_DETAILS_BOOKMARK_8, _currentFaceNumber.ToString, False)

                        ' The diagram depends on roof type and pitch and on whether this is
                        ' the first or last frame, so it is resolved again for each face from
                        ' the cursors just set.
                        resName = GetResourceName()

                        imageLocation = GetImage(resName)
                        Rpt.PopulateBookMarkWithImage(FACE_DETAILS_BOOKMARK_1, imageLocation, False)

                        ' Column bookmark names. Their order must match the five columns of B:
                        ' zone first and overall load last.
                        T = New String() {"Zone", FACE_DETAILS_BOOKMARK_4, FACE_DETAILS_BOOKMARK_5, FACE_DETAILS_BOOKMARK_6, FACE_DETAILS_BOOKMARK_7}

                        ' One row per zone and five columns. VB array bounds are upper
                        ' indexes, hence Count - 1 rows and 4 as the last column. A face with
                        ' no zones gives an array with no rows.
                        Dim B(Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(_currentFrameNumber).OverallAppliedWindLoadFaces(_currentFaceNumber - 1).OverallAppliedWindLoadZones.Count - 1, 4) As String

                        ' X is the row index and advances once per zone, in collection order.
                        X = 0
                        Dim z As OverallAppliedWindLoadZone

                        For Each z In Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(_currentFrameNumber).OverallAppliedWindLoadFaces(_currentFaceNumber - 1).OverallAppliedWindLoadZones
                            B(X, 0) = z.ZoneString
                            B(X, 1) = z.ZoneDimensionsString
                            B(X, 2) = z.ExternalAppliedLoads
                            B(X, 3) = z.InternalAppliedLoads
                            B(X, 4) = z.OverallAppliedLoads

                            X += 1

                        Next

                        ' Fills the table bookmarks on the current page with the rows gathered
                        ' above.
                        Rpt.PopulateBookMarksInTable(T, B)

                    Next

                Next

            End If


            'put the title block in the middle of the document where I want it !
            PopulateWordTemplateHeader(sender)

            Rpt = Nothing

        End If

    End Sub

    ''' <summary>
    ''' The fonts must exist before the first PrintPage draws. The cursors start at frame 0,
    ''' face 1 because PrintPage prints the page they point at and only then advances them.
    ''' </summary>
    Private Sub OverallAppliedWindLoadsReport_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Me.BeginPrint

        CreateFonts()

        'set start FrameNumber- really important
        'this will make HasMorePages check work !!!
        _currentFrameNumber = 0
        _currentFaceNumber = 1

    End Sub

    ''' <summary>
    ''' Releases the fonts made in BeginPrint and parks the cursors at frame -1, face 4 until
    ''' the next BeginPrint resets them.
    ''' </summary>
    Private Sub OverallAppliedWindLoadsReport_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Me.EndPrint

        DisposeFonts()

        'do not change these values until printing completed
        _currentFrameNumber = -1
        _currentFaceNumber = 4

    End Sub

    ''' <summary>
    ''' Draws one page for the current frame and face, then decides whether another page
    ''' follows. Each helper takes PointOfOrigin ByRef and moves its Y downward, so the call
    ''' order sets the layout from top to bottom.
    ''' </summary>
    Private Sub OverallAppliedWindLoadsReport_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Me.PrintPage

        Dim PointOfOrigin As New PointF(10, 10)

        'not going to bother putting in images.
        If Not Project Is Nothing Then
            ' Without frames nothing is drawn and HasMorePages keeps its default of False, so
            ' the job ends after this page.
            If Me.Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count > 0 Then

                PrintHeader(sender, e, 1, PointOfOrigin)

                ''display current FrameNumber
                PrintFrameNumber(e, PointOfOrigin)

                'print face Number
                PrintFaceNumber(e, PointOfOrigin)

                PrintFaceDetails(e, PointOfOrigin)

                PrintFacePicture(e, PointOfOrigin)


                'just done first page of FrameNumber
                'see if there is a second FrameNumber
                If _currentFaceNumber = 4 AndAlso _currentFrameNumber < Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then
                    _currentFrameNumber += 1
                    _currentFaceNumber = 1

                    e.HasMorePages = True
                    Exit Sub
                ElseIf _currentFaceNumber = 4 AndAlso _currentFrameNumber <> Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then
                    e.HasMorePages = False
                End If

                ' Faces 1 to 3 always lead to another page for the next face of the same
                ' frame.
                If _currentFaceNumber < 4 Then
                    _currentFaceNumber += 1
                    e.HasMorePages = True
                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the title with the frame's FrameNumber and moves the shared origin down two F12B
    ''' line heights.
    ''' </summary>
    Private Sub PrintFrameNumber(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        e.Graphics.DrawString(String.Format(Me.FRAME_NUMBER, Me.Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(_currentFrameNumber).FrameNumber), Me.F12B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += Me.F12B.Height * 2

    End Sub

    ''' <summary>
    ''' Works like PrintFrameNumber but uses the face cursor and F10B.
    ''' </summary>
    Private Sub PrintFaceNumber(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        e.Graphics.DrawString(String.Format(Me.FACE_NUMBER, _currentFaceNumber), Me.F10B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += Me.F10B.Height * 2

    End Sub

    ''' <summary>
    ''' Draws the zone table. Headings go left to right; each column's X is recorded before its
    ''' heading is drawn, then advanced by the heading's measured width plus 5. Every data row
    ''' is drawn at those recorded X positions, so values line up under their headings.
    ''' </summary>
    Private Sub PrintFaceDetails(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        Dim G As Graphics
        Dim P As PointF

        G = e.Graphics
        P = PointOfOrigin

        Dim iEL As Single
        Dim iIL As Single
        Dim iOL As Single
        Dim iZWD As Single

        Dim PoO2 As PointF

        'print headings
        PoO2 = P

        'write zone and get width
        Dim z As OverallAppliedWindLoadZone
        Dim iz As Single

        ' The zone column starts at the caller's X.
        iz = PoO2.X

        G.DrawString(FACE_ZONE, Me.F9B, Brushes.Black, PoO2)
        PoO2.X += G.MeasureString(FACE_ZONE, Me.F9B).Width + 5

        iZWD = PoO2.X

        G.DrawString(FACE_ZONE_WIDTH_DEPTH, Me.F9B, Brushes.Black, PoO2)
        PoO2.X += G.MeasureString(FACE_ZONE_WIDTH_DEPTH, Me.F9B).Width + 5


        'get width of CPEi and CPEe ! ands check that they will fit !
        iEL = PoO2.X

        G.DrawString(FACE_EXTERNAL_APPLIED_LOADS, Me.F9B, Brushes.Black, PoO2)
        PoO2.X += G.MeasureString(FACE_EXTERNAL_APPLIED_LOADS, Me.F9B).Width + 5

        iIL = PoO2.X
        G.DrawString(FACE_INTERNAL_APPLIED_LOADS, Me.F9B, Brushes.Black, PoO2)
        PoO2.X += G.MeasureString(FACE_INTERNAL_APPLIED_LOADS, Me.F9B).Width + 5

        iOL = PoO2.X
        G.DrawString(FACE_OVERALL_APPLIED_LOADS, Me.F9B, Brushes.Black, PoO2)
        PoO2.X += G.MeasureString(FACE_OVERALL_APPLIED_LOADS, Me.F9B).Width + 5

        'move down ready for the data
        PointOfOrigin.Y += Me.F9B.Height + 5
        ' From here PoO2 only carries the row Y. Each cell's X comes from the recorded column
        ' positions.
        PoO2 = PointOfOrigin

        For Each z In Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(_currentFrameNumber).OverallAppliedWindLoadFaces(_currentFaceNumber - 1).OverallAppliedWindLoadZones

            'write the values
            G.DrawString(z.ZoneString, Me.F9, Brushes.Black, New PointF(iz, PoO2.Y))

            G.DrawString(z.ZoneDimensionsString, Me.F9, Brushes.Black, New PointF(iZWD, PoO2.Y))

            G.DrawString(z.ExternalAppliedLoads.ToString, Me.F9, Brushes.Black, New PointF(iEL, PoO2.Y))
            G.DrawString(z.InternalAppliedLoads.ToString, Me.F9, Brushes.Black, New PointF(iIL, PoO2.Y))
            G.DrawString(z.OverallAppliedLoads.ToString(), Me.F9, Brushes.Black, New PointF(iOL, PoO2.Y))

            ' Each row sits one F9 line plus 5 below the previous row.
            PoO2.Y += Me.F9.Height + 5

        Next

        ' Leaves two F9 line heights of space before the diagram, then hands the final Y back
        ' to the caller.
        PoO2.Y += Me.F9.Height * 2

        PointOfOrigin.Y = PoO2.Y

    End Sub

    ''' <summary>
    ''' Loads the diagram that GetResourceName picks for the current cursors and draws it at the
    ''' current origin. On portrait pages it is redrawn at the page width less 100 but at its
    ''' original height, so only its width changes. For example, a page 850 wide gives a diagram
    ''' 750 wide. Landscape pages use the image at its own size.
    ''' </summary>
    Private Sub PrintFacePicture(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        Dim G As Graphics
        Dim resName As String
        Dim I As Bitmap

        G = e.Graphics
        resName = Me.GetResourceName

        'this has to be a bitmap !
        Using S As System.IO.Stream = Me.GetResource(resName)
            I = Image.FromStream(S)
            Try
                If Not e.PageSettings.Landscape Then
                    Dim scaled As Bitmap = New Bitmap(I, e.PageBounds.Width - 100, I.Height)
                    I.Dispose()
                    I = scaled
                End If

                e.Graphics.DrawImage(I, PointOfOrigin.X, PointOfOrigin.Y)
            Finally
                I.Dispose()
            End Try
        End Using

    End Sub

#Region " Printing API "

    ''' <summary>
    ''' Builds the diagram's resource name from the shared project's roof type and the face
    ''' cursor. For duo roofs it also uses the pitch signs and whether the frame is the first or
    ''' last. For example, a duo roof with Face1 pitch 15 and Face3 pitch 5 differs by 10, so
    ''' face 1 of frame 0 gives UnequalDuoPlusFace1EndBay.png. A hipped roof at -5 degrees gives
    ''' HippedMinusFace3.png on face 3. Returns Nothing when there is no shared project.
    ''' </summary>
    Private Function GetResourceName() As String

        Dim _project As Project
        Dim resPrefix As String

        _project = Project.SharedInstance

        If Not _project Is Nothing Then

            Select Case _project.BuildingDimensions.RoofType
                Case BuildingDimensions.RoofTypes.DuoPitched
                    resPrefix = "Duo"

                    ' A negative face 1 pitch selects the Minus diagrams. Face 1 shows its end
                    ' bay on frame 0 and face 3 on the last frame; every other frame uses the
                    ' SecondPlusBay version.
                    If _project.BuildingDimensions.Face1RoofPitch_degrees < 0 Then

                        Select Case _currentFaceNumber
                            Case 1
                                If _currentFrameNumber = 0 Then
                                    resPrefix = "DuoMinusFace1EndBay"
                                Else
                                    resPrefix = "DuoMinusFace1SecondPlusBay"
                                End If
                            Case 2
                                resPrefix = "DuoMinusFace2"
                            Case 3
                                If _currentFrameNumber = Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then
                                    resPrefix = "DuoMinusFace3EndBay"
                                Else
                                    resPrefix = "DuoMinusFace3SecondPlusBay"
                                End If
                            Case 4
                                resPrefix = "DuoMinusFace4"
                        End Select
                    ElseIf _project.BuildingDimensions.Face1RoofPitch_degrees > 0 Then

                        ' A pitch difference of 10 degrees or more between faces 1 and 3 picks
                        ' the Unequal diagrams for those two faces. Faces 2 and 4 keep the
                        ' regular ones.
                        If Math.Abs(_project.BuildingDimensions.Face1RoofPitch_degrees - _project.BuildingDimensions.Face3RoofPitch_degrees) >= 10 Then
                            Select Case _currentFaceNumber
                                Case 1
                                    If _currentFrameNumber = 0 Then
                                        resPrefix = "UnequalDuoPlusFace1EndBay"
                                    Else
                                        resPrefix = "UnequalDuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    resPrefix = "DuoPlusFace2"
                                Case 3
                                    If _currentFrameNumber = Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then
                                        resPrefix = "UnequalDuoPlusFace3EndBay"
                                    Else
                                        resPrefix = "UnequalDuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    resPrefix = "DuoPlusFace4"
                            End Select
                        Else
                            Select Case _currentFaceNumber
                                Case 1
                                    If _currentFrameNumber = 0 Then
                                        resPrefix = "DuoPlusFace1EndBay"
                                    Else
                                        resPrefix = "DuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    resPrefix = "DuoPlusFace2"
                                Case 3
                                    If _currentFrameNumber = Project.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames.Count - 1 Then
                                        resPrefix = "DuoPlusFace3EndBay"
                                    Else
                                        resPrefix = "DuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    resPrefix = "DuoPlusFace4"
                            End Select
                        End If
                    End If

                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    ' Flat roof variants differ only by face; for example, face 2 of a parapet
                    ' roof gives FlatRoofParapetFace2.
                    resPrefix = String.Format("FlatRoofCurvedFace{0}", _currentFaceNumber)

                Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                    resPrefix = String.Format("FlatRoofMansardFace{0}", _currentFaceNumber)

                Case BuildingDimensions.RoofTypes.FlatWithParapets
                    resPrefix = String.Format("FlatRoofParapetFace{0}", _currentFaceNumber)

                Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    resPrefix = String.Format("FlatRoofSharpFace{0}", _currentFaceNumber)

                Case BuildingDimensions.RoofTypes.Hipped
                    resPrefix = "Hipped"
                    If _project.BuildingDimensions.HippedRoofPitch_degrees < 0 Then
                        resPrefix = String.Format("{0}MinusFace{1}", resPrefix, _currentFaceNumber)
                    ElseIf _project.BuildingDimensions.HippedRoofPitch_degrees > 0 Then
                        resPrefix = String.Format("{0}PlusFace{1}", resPrefix, _currentFaceNumber)
                    End If

                Case BuildingDimensions.RoofTypes.MonoPitched
                    resPrefix = String.Format("MonoFace{0}", _currentFaceNumber)
            End Select
            ' Every name gets the .png extension before it is passed to GetImage or
            ' GetResource.
            resPrefix = String.Format("{0}.png", resPrefix)
            Return resPrefix
        End If

    End Function

    ''' <summary>
    ''' BeginReport, EndReport and PrintReport let another report print this one inside its own
    ''' print job. The host sets both cursors, calls BeginReport to create the fonts, calls
    ''' PrintReport once per page until HasMorePages is False, and then calls EndReport.
    ''' </summary>
    Friend Sub BeginReport()
        CreateFonts()
    End Sub

    Friend Sub EndReport()
        DisposeFonts()
    End Sub

    Friend Sub PrintReport(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        OverallAppliedWindLoadsReport_PrintPage(sender, e)
    End Sub

#End Region

#Region " Friend Property Procedures "

    ''' <summary>
    ''' Exposes the face cursor so a host can start at face 1, because this report's own
    ''' BeginPrint handler does not run in that case.
    ''' </summary>
    Friend Property CurrentFaceNumber() As Integer
        Get
            Return _currentFaceNumber
        End Get
        Set(value As Integer)
            _currentFaceNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Frame cursor exposed for the same reason; 0 is the first frame.
    ''' </summary>
    Friend Property CurrentFrameNumber() As Integer
        Get
            Return _currentFrameNumber
        End Get
        Set(value As Integer)
            _currentFrameNumber = value
        End Set
    End Property

#End Region

End Class

Imports System.Drawing.Printing

Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Reporting

''' <summary>
''' Builds the report two ways that share the same frame and face position fields:
''' PopulateWordTemplate fills bookmarks in a Word template for every frame at once, while the
''' PrintPage handler draws one frame per printed page and moves to the next frame between
''' pages.
''' </summary>
Public Class InternalWindPressureCoEfficientsReport
    Inherits ReportBase

#Region "Constants"

    ''' <summary>
    ''' Labels for the printed page; the frame and face placeholders are filled with a frame
    ''' number and a face number from 1 to 4.
    ''' </summary>
    Private Const FRAME_NUMBER As String = "Frame Number: {0}"
    Private Const FACE_NUMBER As String = "Face Number: {0}"
    Private Const FACE_DYNAMIC_PRESSURE As String = "Dynamic Pressure - q"
    Private Const FACE_DIAGONAL_DIMENSION As String = "Diagonal Dimension - a"
    Private Const FACE_SIZE_EFFECT_FACTOR As String = "Size Effect Factor - Cai"
    Private Const FACE_CPI_PRESSURE As String = "Cpi (pressure)"
    Private Const FACE_CPI_SUCTION As String = "Cpi (suction)"
    Private Const FACE_INTERNAL_APPLIED_LOADS As String = "Internal Applied Loads"

    'Bookmark need to be populated by the frame and face number + detail header


    Private Const FACE_DETAILS_BOOKMARK_1 As String = "FrameNumber"
    ''' <summary>
    ''' The {0} is filled with the 1-based face number, so the template needs bookmarks such as
    ''' DynamicPressureFace1 through DynamicPressureFace4 for each of the six detail kinds.
    ''' </summary>
    Private Const FACE_DETAILS_BOOKMARK_2 As String = "DynamicPressureFace{0}"
    Private Const FACE_DETAILS_BOOKMARK_3 As String = "DiagonalDimensionFace{0}"
    Private Const FACE_DETAILS_BOOKMARK_4 As String = "SizeEffectFactorFace{0}"
    Private Const FACE_DETAILS_BOOKMARK_5 As String = "CpiPressureFace{0}"
    Private Const FACE_DETAILS_BOOKMARK_6 As String = "CpiSuctionFace{0}"
    Private Const FACE_DETAILS_BOOKMARK_7 As String = "InternalAppliedLoadFace{0}"

#End Region
    ''' <summary>
    ''' Zero-based index into InternalPressureCoefficientFrames for the frame being printed or
    ''' filled; -1 until a run starts.
    ''' </summary>
    Private _currentFrameNumber As Integer = -1
    ''' <summary>
    ''' One-based face number, 1 to 4; code that reads a face subtracts 1 to index
    ''' InternalPressureCoefficientFaces.
    ''' </summary>
    Private _currentFaceNumber As Integer = -1

#Region "Constructor"

    ''' <summary>
    ''' With no project, the PrintPage handler draws nothing because it checks for a missing
    ''' Project first.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Project)
        ' The last argument names the Word template that PopulateWordTemplate writes into.
        MyBase.New(prj, "Multibeam Design Software - Internal Wind Pressure Coefficients Report", "Multibeam Design Software - Whole Roof Design", "InternalWindPressureCoEfficientsReport.dot")
    End Sub

#End Region
#Region "Public Subs"

    ''' <summary>
    ''' Runs only when the sender is a ReportOutput; any other sender leaves the document
    ''' untouched.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)
        If TypeOf sender Is ReportOutput Then

            Dim report As ReportOutput = CType(sender, ReportOutput)
            Dim results As InternalPressureCoefficientValue

            _currentFrameNumber = 0

            ' With no frames, only the header is written.
            If Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count >= 1 Then
                ' CopyDocumentBody is called once, before any bookmark is filled, and
                ' PasteToNewPage runs between frames, so every frame's bookmarks are filled in
                ' the same way.
                report.CopyDocumentBody()
                For _currentFrameNumber = 0 To Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count - 1

                    ' The frame bookmark gets the index plus one, not the frame's FrameNumber
                    ' property that the printed page uses.
                    report.PopulateBookMark(FACE_DETAILS_BOOKMARK_1, (_currentFrameNumber + 1).ToString, False)

                    For _currentFaceNumber = 1 To 4

                        ' Only the first value of each face is reported; for example, face 3
                        ' reads InternalPressureCoefficientFaces(2) and fills bookmarks such
                        ' as CpiPressureFace3.
                        results = Project.InternalPressureCoefficients.InternalPressureCoefficientFrames(_currentFrameNumber).InternalPressureCoefficientFaces(_currentFaceNumber - 1).InternalPressureCoefficientValues(0)

                        'Populate the Face details 
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_2, _currentFaceNumber), results.WorstCase_DynamicPressure_q.ToString, False)
                        ' These values use plain ToString, so unlike the printed page they are
                        ' not rounded to three decimals.
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_3, _currentFaceNumber), results.CalculatedDiagonalDimension_a_m.ToString, False)
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_4, _currentFaceNumber), results.WorstCase_SizeEffectFactor_Ca.ToString, False)
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_5, _currentFaceNumber), results.InternalCoefficientFactor_Cpi_Pressure.ToString, False)
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_6, _currentFaceNumber), results.InternalCoefficientFactor_Cpi_Suction.ToString, False)
                        report.PopulateBookMark(String.Format(FACE_DETAILS_BOOKMARK_7, _currentFaceNumber), results.InternalAppliedLoads.ToString, False)

                    Next

                    'Print page break
                    If _currentFrameNumber <> (Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count - 1) Then
                        ' Skipped after the last frame, so three frames give PasteToNewPage
                        ' calls after frames 1 and 2 only, with no trailing empty page.
                        report.PasteToNewPage()
                    End If
                Next
            End If

            'Need to re-populate the header to display the correct metric
            PopulateWordTemplateHeader(CType(sender, ReportOutput))
            report = Nothing
        End If
    End Sub

#End Region
#Region "Private Subs"

    ''' <summary>
    ''' Creates the fonts that the Print methods draw with and restarts at the first frame and
    ''' face 1 before the first page is requested.
    ''' </summary>
    Private Sub InternalWindPressureCoEfficientsReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        CreateFonts()
        _currentFrameNumber = 0
        _currentFaceNumber = 1
    End Sub

    ''' <summary>
    ''' Releases the fonts made in BeginPrint; the Print methods must not run again until fonts
    ''' are created again.
    ''' </summary>
    Private Sub InternalWindPressureCoEfficientsReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        DisposeFonts()
        _currentFrameNumber = -1
        _currentFaceNumber = 4
    End Sub

    ''' <summary>
    ''' Each call draws one whole frame (the header, the frame title, then all four faces
    ''' stacked down the page) and decides whether another page follows.
    ''' </summary>
    Private Sub InternalWindPressureCoEfficientsReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
        Dim point As New PointF(10, 10)

        ' Print methods move point down because they take it ByRef, so each block starts below
        ' the previous one.
        If Me.Project IsNot Nothing AndAlso Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count > 0 Then
            'print the header
            PrintHeader(sender, e, 1, point)
            PrintFrameNumber(e, point)
            For _currentFaceNumber = 1 To 4
                PrintFaceNumber(e, point)
                PrintFaceDetails(e, point)
            Next
            ' The face loop always ends with the face number at 5; with 3 frames, pages for
            ' indexes 0 and 1 advance the frame and request another page, while on index 2 the
            ' first branch is not taken and no further page is requested.
            If _currentFaceNumber = 5 AndAlso _currentFrameNumber < (Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count - 1) Then
                _currentFrameNumber += 1
                _currentFaceNumber = 1
                e.HasMorePages = True
            ElseIf _currentFaceNumber = 5 AndAlso _currentFrameNumber <> (Project.InternalPressureCoefficients.InternalPressureCoefficientFrames.Count - 1) Then
                'Finished the print out
                e.HasMorePages = False
            End If
        End If
    End Sub

    Private Sub PopulateWordTable(ByVal sender As Object)
        Dim results As InternalPressureCoefficientValue = Project.InternalPressureCoefficients.InternalPressureCoefficientFrames(_currentFrameNumber).InternalPressureCoefficientFaces(_currentFaceNumber - 1).InternalPressureCoefficientValues(0)

    End Sub

    ''' <summary>
    ''' Shows the frame's own FrameNumber property and moves the caller's point down by two bold
    ''' line heights.
    ''' </summary>
    Private Sub PrintFrameNumber(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As System.Drawing.PointF)
        e.Graphics.DrawString(String.Format(FRAME_NUMBER, Project.InternalPressureCoefficients.InternalPressureCoefficientFrames(_currentFrameNumber).FrameNumber), F12B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += F12B.Height * 2
    End Sub

    ''' <summary>
    ''' Moves the caller's point down two line heights so the face details start below the face
    ''' title.
    ''' </summary>
    Private Sub PrintFaceNumber(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        e.Graphics.DrawString(String.Format(FACE_NUMBER, _currentFaceNumber), F10B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += F10B.Height * 2
    End Sub

    ''' <summary>
    ''' Draws one row of six labels, then one row of values placed under each label's left edge.
    ''' </summary>
    Private Sub PrintFaceDetails(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As PointF)
        Dim pressure As Single
        Dim suction As Single
        Dim appliedLoads As Single
        Dim graphicsObject As Graphics = e.Graphics

        'Draw the question labels
        Dim newPoint As PointF = PointOfOrigin
        ' Each column's X is the left edge of its label; the next column starts at the
        ' measured label width plus 5, so the columns depend on the fonts and labels.
        Dim qColumnX As Single = newPoint.X
        graphicsObject.DrawString(FACE_DYNAMIC_PRESSURE, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_DYNAMIC_PRESSURE, F8B).Width + 5)
        Dim diagonalColumnX As Single = newPoint.X
        graphicsObject.DrawString(FACE_DIAGONAL_DIMENSION, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_DIAGONAL_DIMENSION, F8B).Width + 5)
        Dim sizeEffectColumnX As Single = newPoint.X
        graphicsObject.DrawString(FACE_SIZE_EFFECT_FACTOR, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_SIZE_EFFECT_FACTOR, F8B).Width + 5)
        pressure = newPoint.X
        graphicsObject.DrawString(FACE_CPI_PRESSURE, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_CPI_PRESSURE, F8B).Width + 5)
        suction = newPoint.X
        graphicsObject.DrawString(FACE_CPI_SUCTION, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_CPI_SUCTION, F8B).Width + 5)
        appliedLoads = newPoint.X
        graphicsObject.DrawString(FACE_INTERNAL_APPLIED_LOADS, F8B, Brushes.Black, newPoint)
        newPoint.X += (graphicsObject.MeasureString(FACE_INTERNAL_APPLIED_LOADS, F8B).Width + 5)

        ' Only the caller's Y moves here; newPoint is then reset from it, so the value row
        ' starts at the left margin below the labels.
        PointOfOrigin.Y += F8B.Height + 5

        'Reset the printing point to the left hand corner of the sheet
        newPoint = PointOfOrigin

        Dim result As InternalPressureCoefficientValue = Project.InternalPressureCoefficients.InternalPressureCoefficientFrames(_currentFrameNumber).InternalPressureCoefficientFaces(_currentFaceNumber - 1).InternalPressureCoefficientValues(0)

        'Draw the results
        graphicsObject.DrawString(String.Format("{0:#0.000}", result.WorstCase_DynamicPressure_q), F8, Brushes.Black, New PointF(qColumnX, newPoint.Y))
        ' Both formats give at least one digit before the point and exactly three after, so
        ' 0.4567 prints as 0.457 and 12.3 as 12.300.
        graphicsObject.DrawString(String.Format("{0:#0.000}", result.CalculatedDiagonalDimension_a_m), F8, Brushes.Black, New PointF(diagonalColumnX, newPoint.Y))
        graphicsObject.DrawString(String.Format("{0:0.000}", result.WorstCase_SizeEffectFactor_Ca), F8, Brushes.Black, New PointF(sizeEffectColumnX, newPoint.Y))
        graphicsObject.DrawString(String.Format("{0:0.000}", result.InternalCoefficientFactor_Cpi_Pressure), F8, Brushes.Black, New PointF(pressure, newPoint.Y))
        graphicsObject.DrawString(String.Format("{0:0.000}", result.InternalCoefficientFactor_Cpi_Suction), F8, Brushes.Black, New PointF(suction, newPoint.Y))
        ' Applied loads uses plain ToString, so the number of decimals it shows is not fixed.
        graphicsObject.DrawString(result.InternalAppliedLoads.ToString, F8, Brushes.Black, New PointF(appliedLoads, newPoint.Y))

        ' The total drop after the label row is one value line plus 5, then a gap of two more
        ' value lines before the next face.
        newPoint.Y += F8.Height + 5

        'Draw page breaks
        newPoint.Y += (F8.Height * 2)

        'Move the point of origin on by the total size of the buffer (1m)
        PointOfOrigin.Y = newPoint.Y

    End Sub

    ''' <summary>
    ''' Lets outside code create the fonts before it calls PrintReport directly instead of going
    ''' through the BeginPrint event.
    ''' </summary>
    Friend Overloads Sub BeginReport()
        CreateFonts()
    End Sub

    ''' <summary>
    ''' Pairs with BeginReport; call it once the direct printing has finished.
    ''' </summary>
    Friend Overloads Sub EndReport()
        DisposeFonts()
    End Sub

    ''' <summary>
    ''' Draws the page for the frame set through CurrentFrameNumber and advances it in the same
    ''' way as the event-driven path; fonts must already exist through BeginReport.
    ''' </summary>
    Friend Sub PrintReport(sender As Object, e As PrintPageEventArgs)
        Me.InternalWindPressureCoEfficientsReport_PrintPage(sender, e)
    End Sub

#End Region
#Region "Friend Properties"

    ''' <summary>
    ''' Exposes the face position so outside code can read or set it between pages; PrintPage
    ''' overwrites it with 1 to 4 on every call.
    ''' </summary>
    Friend Property CurrentFaceNumber() As Integer
        Get
            Return _currentFaceNumber
        End Get
        Set(ByVal value As Integer)
            _currentFaceNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Outside code sets this zero-based frame index before calling PrintReport; it must stay
    ''' below the frame count, since the Print methods index the frames with it.
    ''' </summary>
    Friend Property CurrentFrameNumber() As Integer
        Get
            Return Me._currentFrameNumber
        End Get
        Set(ByVal value As Integer)
            _currentFrameNumber = value
        End Set
    End Property

#End Region

End Class

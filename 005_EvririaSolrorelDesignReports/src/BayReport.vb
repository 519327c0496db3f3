Imports System.Drawing.Printing

''' <summary>
''' Prints the bay dimensions as the Bay Dimensions page shows them: the bays along and then
''' across the building of the first frame, one row per bay with its number, size and running
''' dimension. Rows that do not fit on a page continue on the next one under a repeated title.
''' In Word the same tables fill the BayReport.dot template.
''' </summary>
Public Class BayReport
    Inherits ReportBase

    Private Const BAYS_ALONG As String = "Bays Along the Building"
    Private Const BAYS_ACROSS As String = "Bays Across the Building"
    Private Const BAY_NUMBER As String = "Bay Number"
    Private Const BAY_SIZE As String = "Bay Size (mm)"
    Private Const BAY_RUNNING As String = "Running (mm)"

    ''' <summary>
    ''' Page number for the header and the count of rows already printed, along bays first and
    ''' across bays after them. Both carry from one PrintPage call to the next; BeginPrint resets
    ''' them.
    ''' </summary>
    Private _page As Integer
    Private _rowsPrinted As Integer

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Projects.Project)
        MyBase.New(prj, "Multibeam Design Software - Bay Dimensions Report", "Multibeam Design Software - Whole Roof Design", "BayReport.dot")
    End Sub

    ''' <summary>
    ''' Fills the header, then one table row per bay along and across the building of the first
    ''' frame, with the columns of the printed tables.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)
        If TypeOf sender Is Reporting.ReportOutput Then
            Dim output As Reporting.ReportOutput = DirectCast(sender, Reporting.ReportOutput)
            PopulateWordTemplateHeader(output)
            With Project.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays
                output.PopulateBookMarksInTable({"AlongBayNumber", "AlongBaySize", "AlongRunning"}, BayRows(.AlongTheBuildingBays))
                output.PopulateBookMarksInTable({"AcrossBayNumber", "AcrossBaySize", "AcrossRunning"}, BayRows(.AcrossTheBuildingBays))
            End With
        End If
    End Sub

    Private Shared Function BayRows(ByVal bays As Projects.Bays) As String(,)
        Dim rows(bays.Count - 1, 2) As String
        For index As Integer = 0 To bays.Count - 1
            rows(index, 0) = bays(index).BayNumber.ToString
            rows(index, 1) = String.Format("{0}", bays(index).BaySize_mm)
            rows(index, 2) = bays(index).RunningDimensionFormattedText
        Next
        Return rows
    End Function

    Private Sub BayReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        CreateFonts()
        _page = 0
        _rowsPrinted = 0
    End Sub

    Private Sub BayReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        DisposeFonts()
    End Sub

    ''' <summary>
    ''' Draws the header and the rows not yet printed. Without a project or a frame the page stays
    ''' blank and the job ends.
    ''' </summary>
    Private Sub BayReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
        Dim pointOfOrigin As New PointF(10, 10)
        Dim row As Integer = 0

        _page += 1
        If Project Is Nothing OrElse Project.BuildingDimensions.BuildingDimensionsFrames.Count = 0 Then Return

        PrintHeader(sender, e, _page, pointOfOrigin)

        With Project.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays
            e.HasMorePages = PrintBays(e, pointOfOrigin, BAYS_ALONG, .AlongTheBuildingBays, row) OrElse _
                             PrintBays(e, pointOfOrigin, BAYS_ACROSS, .AcrossTheBuildingBays, row)
        End With
    End Sub

    ''' <summary>
    ''' Draws one table: its title, the column headings, then the bays not yet printed while a row
    ''' still fits 50 units above the page bottom. Row counts the bays of the tables before this
    ''' one and comes back past this table's bays. Returns True when a row was left for the next
    ''' page; an empty or finished table draws nothing.
    ''' </summary>
    Private Function PrintBays(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal title As String, ByVal bays As Projects.Bays, ByRef row As Integer) As Boolean
        Dim first As Integer = row
        row += bays.Count
        If _rowsPrinted >= row Then Return False

        Dim g As Graphics = e.Graphics
        Dim sizeX As Single = PointOfOrigin.X + g.MeasureString(BAY_NUMBER, F10B).Width + 20
        Dim runningX As Single = sizeX + g.MeasureString(BAY_SIZE, F10B).Width + 20

        g.DrawString(title, F12B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += F12B.Height * 2
        g.DrawString(BAY_NUMBER, F10B, Brushes.Black, PointOfOrigin.X, PointOfOrigin.Y)
        g.DrawString(BAY_SIZE, F10B, Brushes.Black, sizeX, PointOfOrigin.Y)
        g.DrawString(BAY_RUNNING, F10B, Brushes.Black, runningX, PointOfOrigin.Y)
        PointOfOrigin.Y += F10B.Height

        For index As Integer = _rowsPrinted - first To bays.Count - 1
            If PointOfOrigin.Y + F10.Height > e.PageBounds.Height - 50 Then Return True
            With bays(index)
                g.DrawString(.BayNumber.ToString, F10, Brushes.Black, PointOfOrigin.X, PointOfOrigin.Y)
                g.DrawString(String.Format("{0}", .BaySize_mm), F10, Brushes.Black, sizeX, PointOfOrigin.Y)
                g.DrawString(.RunningDimensionFormattedText, F10, Brushes.Black, runningX, PointOfOrigin.Y)
            End With
            PointOfOrigin.Y += F10.Height
            _rowsPrinted += 1
        Next

        PointOfOrigin.Y += F10.Height * 2
        Return False
    End Function

End Class

Imports System.Drawing
Imports System.Drawing.Printing

Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Reporting
Imports System.Data

''' <summary>
''' Builds the roof dynamic wind pressure report from the project's wind-direction DataView in two
''' ways. For a word-processor template, PopulateWordTemplate copies the table column by column into
''' a string grid and hands it, with the bookmark names, to ReportOutput. For printing, the
''' PrintPage handler draws a header and then the same table on one page. The printed text uses
''' fonts that must exist first: BeginPrint creates them and EndPrint disposes of them, and
''' PrintReport does both around a single page when called outside the print events.
''' </summary>
Public Class DynamicWindPressuresReport
    Inherits ReportBase

    ''' <summary>
    ''' Bookmark names in template column order; the first also matches the caption of the
    ''' property-name column, which PrintDynamicWind lays out differently.
    ''' </summary>
    Private Const DYNAMIC_DETAILS_BOOKMARK_1 As String = "PropertyName"
    Private Const DYNAMIC_DETAILS_BOOKMARK_2 As String = "wd0"
    Private Const DYNAMIC_DETAILS_BOOKMARK_3 As String = "wd30"
    Private Const DYNAMIC_DETAILS_BOOKMARK_4 As String = "wd60"
    Private Const DYNAMIC_DETAILS_BOOKMARK_5 As String = "wd90"
    Private Const DYNAMIC_DETAILS_BOOKMARK_6 As String = "wd120"
    Private Const DYNAMIC_DETAILS_BOOKMARK_7 As String = "wd150"
    Private Const DYNAMIC_DETAILS_BOOKMARK_8 As String = "wd180"
    Private Const DYNAMIC_DETAILS_BOOKMARK_9 As String = "wd210"
    Private Const DYNAMIC_DETAILS_BOOKMARK_10 As String = "wd240"
    Private Const DYNAMIC_DETAILS_BOOKMARK_11 As String = "wd270"
    Private Const DYNAMIC_DETAILS_BOOKMARK_12 As String = "wd300"
    Private Const DYNAMIC_DETAILS_BOOKMARK_13 As String = "wd330"

    Public Sub New()
        MyClass.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Project)
        MyBase.New(prj, _
                   "Multibeam Design Software - Roof Dynamic Wind Pressures Report",
                   "Multibeam Design Software - Whole Roof Design",
                   "DynamicWindPressuresReport.dot")

    End Sub

    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        ' Any other sender type is ignored, so nothing is written, not even the header.
        If TypeOf (sender) Is ReportOutput Then

            Dim RowIndex, ColIndex, RowCount, ColCount As Integer
            Dim Headers As String()
            Dim DataValues As String(,)

            Dim objDataView As DataView
            Dim objDataColumn As DataColumn
            Dim objDatarow As DataRow

            Dim objReportOutput As ReportOutput = CType(sender, ReportOutput)

            PopulateWordTemplateHeader(CType(sender, ReportOutput))

            ' Calculated results fill up to 18 rows; overridden results use only the first 2 rows
            ' of the same view.
            If Not Project.DynamicPressures.RoofDynamicPressureWindDirections.OverrideCalculatedResults Then
                '' Set the Header String Array names
                Headers = {
                    DYNAMIC_DETAILS_BOOKMARK_1,
                    DYNAMIC_DETAILS_BOOKMARK_2,
                    DYNAMIC_DETAILS_BOOKMARK_3,
                    DYNAMIC_DETAILS_BOOKMARK_4,
                    DYNAMIC_DETAILS_BOOKMARK_5,
                    DYNAMIC_DETAILS_BOOKMARK_6,
                    DYNAMIC_DETAILS_BOOKMARK_7,
                    DYNAMIC_DETAILS_BOOKMARK_8,
                    DYNAMIC_DETAILS_BOOKMARK_9,
                    DYNAMIC_DETAILS_BOOKMARK_10,
                    DYNAMIC_DETAILS_BOOKMARK_11,
                    DYNAMIC_DETAILS_BOOKMARK_12,
                    DYNAMIC_DETAILS_BOOKMARK_13
                }

                RowCount = 18
                ColCount = 13
                ' Set the rownumber of the array
                ReDim DataValues(0 To RowCount - 1, 0 To ColCount - 1)

                '' get a reference to the data, databable and the datacolumns
                objDataView = Project.DynamicPressures.RoofDynamicPressureWindDirections.DataView

                ' Table columns map to grid columns in table order, so they must follow the
                ' Headers order, and the table is expected to hold no more than ColCount columns.
                ' RowIndex and ColIndex start at zero by default.
                For Each objDataColumn In objDataView.Table.Columns
                    For Each objDatarow In objDataView.Table.Rows
                        DataValues(RowIndex, ColIndex) = objDatarow(objDataColumn).ToString
                        RowIndex += 1
                        ' Rows past RowCount are dropped. For example, with 20 rows each column
                        ' keeps rows 0 to 17, and with 5 rows entries 5 to 17 stay Nothing.
                        If RowIndex = RowCount Then Exit For
                    Next
                    ColIndex += 1
                    ' Each new column is filled from the top row again.
                    RowIndex = 0
                Next

                objReportOutput.PopulateBookMarksInTable(Headers, DataValues)
            Else
                ' Same bookmark list as the calculated branch; only the row count differs.
                Headers = {
                        DYNAMIC_DETAILS_BOOKMARK_1,
                        DYNAMIC_DETAILS_BOOKMARK_2,
                        DYNAMIC_DETAILS_BOOKMARK_3,
                        DYNAMIC_DETAILS_BOOKMARK_4,
                        DYNAMIC_DETAILS_BOOKMARK_5,
                        DYNAMIC_DETAILS_BOOKMARK_6,
                        DYNAMIC_DETAILS_BOOKMARK_7,
                        DYNAMIC_DETAILS_BOOKMARK_8,
                        DYNAMIC_DETAILS_BOOKMARK_9,
                        DYNAMIC_DETAILS_BOOKMARK_10,
                        DYNAMIC_DETAILS_BOOKMARK_11,
                        DYNAMIC_DETAILS_BOOKMARK_12,
                        DYNAMIC_DETAILS_BOOKMARK_13
                }

                RowCount = 2
                ColCount = 13

                ReDim DataValues(0 To RowCount - 1, 0 To ColCount - 1)

                '' get a reference to the data, databable and the datacolumns
                objDataView = Project.DynamicPressures.RoofDynamicPressureWindDirections.DataView

                For Each objDataColumn In objDataView.Table.Columns
                    For Each objDatarow In objDataView.Table.Rows
                        DataValues(RowIndex, ColIndex) = objDatarow(objDataColumn).ToString
                        RowIndex += 1
                        ' Only the first two rows reach the template, whatever the view holds.
                        If RowIndex = RowCount Then Exit For
                    Next
                    ColIndex += 1
                    RowIndex = 0
                Next

                objReportOutput.PopulateBookMarksInTable(Headers, DataValues)

            End If

            objReportOutput = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Uses a fixed 10,10 margin and nothing when no project is set. The whole table goes on one
    ''' page.
    ''' </summary>
    Private Sub DynamicWindPressuresReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage
        Dim paperMargin As PointF = New PointF(10, 10)

        If Not Project Is Nothing Then
            PrintHeader(sender, e, 1, paperMargin)
            PrintDynamicWind(e, paperMargin)

        End If

        e.HasMorePages = False

    End Sub

    Private Sub DynamicWindPressuresReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.BeginPrint
        ' The F9, F10 and F10B fonts used while drawing are created here, before any page is
        ' printed.
        CreateFonts()
    End Sub

    Private Sub DynamicWindPressuresReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.EndPrint
        DisposeFonts()
    End Sub

    ''' <summary>
    ''' Draws the table one column at a time. Each column starts with its caption, and its values
    ''' follow downward. Y then resets to the origin and X moves right by that column's width.
    ''' </summary>
    Private Sub PrintDynamicWind(ByVal e As PrintPageEventArgs, ByVal PointOfOrigin As PointF)
        Dim objDataView As DataView = Project.DynamicPressures.RoofDynamicPressureWindDirections.DataView
        Dim g As Graphics = e.Graphics
        Dim PropName As RectangleF
        Dim Location As PointF
        Dim cellWidth As Single
        Dim objDatarow As DataRow
        Dim objDataColumn As DataColumn

        ' The property-name cell is two text lines tall in portrait, so long names can wrap in the
        ' narrow 125 width. In landscape it is one line tall and 300 wide.
        If Not e.PageSettings.Landscape Then
            PropName = New RectangleF(PointOfOrigin, New SizeF(125, F10.Height * 2 + 10))
        Else
            PropName = New RectangleF(PointOfOrigin, New SizeF(300, F10.Height + 10))
        End If
        Location = PointOfOrigin

        For Each objDataColumn In objDataView.Table.Columns
            ' The property-name column gets the heading "Wind Direction" in place of its caption.
            ' Its values go into the PropName rectangle, which keeps the origin X, so they line up
            ' under the heading only when this column comes first.
            If objDataColumn.Caption = DYNAMIC_DETAILS_BOOKMARK_1 Then
                g.DrawString("Wind Direction", F10B, Brushes.Black, Location)
                PropName.Y += F10B.Height + 2
                cellWidth = PropName.Width
            Else
                g.DrawString(objDataColumn.Caption, F10B, Brushes.Black, Location)
                ' Value columns are as wide as the text "330" plus 25, sized for a three-digit
                ' direction caption.
                cellWidth = g.MeasureString("330", F10B).Width + 25
                Location.Y += F10B.Height + 2
            End If

            For Each objDatarow In objDataView.Table.Rows
                If objDataColumn.Caption = DYNAMIC_DETAILS_BOOKMARK_1 Then
                    g.DrawString(objDatarow(objDataColumn).ToString, F9, Brushes.Black, PropName)
                    ' The row pitch matches the PropName height, which keeps property names level
                    ' with their values. For example, with F10.Height 15 each row is 40 tall in
                    ' portrait and 25 in landscape.
                    If Not e.PageSettings.Landscape Then
                        PropName.Y += (F10.Height * 2 + 10)
                    Else
                        PropName.Y += (F10.Height + 10)
                    End If
                Else
                    g.DrawString(objDatarow(objDataColumn).ToString, F9, Brushes.Black, Location)
                    If Not e.PageSettings.Landscape Then
                        Location.Y += (F10.Height * 2 + 10)
                    Else
                        Location.Y += (F10.Height + 10)
                    End If
                End If
            Next
            Location.Y = PointOfOrigin.Y
            Location.X += cellWidth
        Next

    End Sub

    ''' <summary>
    ''' Lets a caller outside the PrintDocument events draw this page. It creates and disposes of
    ''' the fonts itself, because BeginPrint and EndPrint do not run here.
    ''' </summary>
    Friend Sub PrintReport(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        CreateFonts()
        DynamicWindPressuresReport_PrintPage(sender, e)
        DisposeFonts()
    End Sub

End Class

Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Drawing.Printing
Imports Evriria.Solrorel.Design.Controls

''' <summary>
''' Produces the building loads report in two ways: PopulateWordTemplate fills bookmarks in a
''' word-processor template, and the PrintPage handler draws the same data directly across as
''' many pages as the load combinations need.
''' </summary>
Public Class LoadReport : Inherits ReportBase


    ''' <summary>
    ''' Headings and labels for the printed report. The *_VALUE formats put one number in front
    ''' of the kN/m² unit, so an unfactored dead load of 1.5 appears as "1.5 kN/m²" in both the
    ''' printed output and the template.
    ''' </summary>
    Private Const UNFACTORED_LOADS As String = "Unfactored General Building Loads"

    Private Const DEAD_LOAD As String = "Dead Load:"
    Private Const DEAD_LOAD_VALUE As String = "{0} kN/m²"

    Private Const SERVICE_LOAD As String = "Service Load:"
    Private Const SERVICE_LOAD_VALUE As String = "{0} kN/m²"

    Private Const SUPERIMPOSED_LOAD As String = "Superimposed Load:"
    Private Const SUPERIMPOSED_LOAD_VALUE As String = "{0} kN/m²"


    Private Const LOAD_FACTORS As String = "Load Factors"
    Private Const LOAD_FACTOR_REFERENCE As String = "Reference"
    Private Const LOAD_FACTOR_VALUE As String = "Value"
    Private Const LOAD_FACTOR_ASSOCIATED_LOAD As String = "Associated Load"

    Private Const LOAD_COMBINATIONS As String = "Load Combinations"
    Private Const LOAD_COMBINATIONS_COUNT As String = "Number Of Load Combinations"
    ''' <summary>
    ''' Filled with the combination's position in the list plus one, not with its
    ''' LoadCombinationNumber, so the first combination prints as "Load Combination 1".
    ''' </summary>
    Private Const LOAD_COMBINATIONS_NUMBER As String = "Load Combination {0}"
    Private Const LOAD_COMBINATIONS_OPERATOR As String = "Operator"
    Private Const LOAD_COMBINATIONS_FACTOR_REFERENCE As String = "Factor Reference"
    Private Const LOAD_COMBINATIONS_FACTOR_VALUE As String = "Factor Value"
    Private Const LOAD_COMBINATIONS_FACTOR_ASSOCIATED_LOAD As String = "Associated Load Type"
    Private Const LOAD_COMBINATIONS_FACTOR_ASSOCIATED_CAPACITY As String = "Associated Capacity"


    ''' <summary>
    ''' Page counter for the current print job. It is incremented at the start of every
    ''' PrintPage call and passed to PrintHeader, so the first page is 1. EndPrint puts it back
    ''' to 0.
    ''' </summary>
    Private _Page As Integer = 0

    ''' <summary>
    ''' These two flags become True once their section has gone through its method. Later pages
    ''' then skip the unfactored loads and the load factor table, and only the load combinations
    ''' continue. EndPrint clears both flags so that the next job draws them again.
    ''' </summary>
    Private _PrintUnfactoredLoadDirty As Boolean
    Private _PrintLoadFactorsDirty As Boolean
    ''' <summary>
    ''' Position of the next load combination to print. It persists between PrintPage calls
    ''' because PrintLoadCombinations uses this field as its loop variable. EndPrint resets it
    ''' to 0.
    ''' </summary>
    Private _index As Integer

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New( _
        ByVal prj As Projects.Project)
        ' Passes the project, two title strings and the template file name to the base class.
        ' PopulateWordTemplate fills the bookmarks in that template.
        MyBase.New(prj, _
            "Multibeam Design Software - General Building Loads and Load Factor Combinations Report", _
            "Multibeam Design Software - Whole Roof Design", "LoadReport.dot")
    End Sub


    ''' <summary>
    ''' Does nothing unless sender is a Reporting.ReportOutput. The header is filled first, then
    ''' the three unfactored loads, then the load factor table, then one table per load
    ''' combination that has factors.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)
        If TypeOf sender Is Reporting.ReportOutput Then
            Dim OutputReport As Reporting.ReportOutput = DirectCast(sender, Reporting.ReportOutput)
            PopulateWordTemplateHeader(DirectCast(sender, Reporting.ReportOutput))

            OutputReport.PopulateBookMark("DeadLoad", String.Format(DEAD_LOAD_VALUE, Project.GeneralLoads.UnfactoredDeadLoad_kNm2), False)
            OutputReport.PopulateBookMark("ServiceLoad", String.Format(SERVICE_LOAD_VALUE, Project.GeneralLoads.UnfactoredServiceLoad_kNm2), False)
            OutputReport.PopulateBookMark("SuperimposedLoad", String.Format(SUPERIMPOSED_LOAD_VALUE, Project.GeneralLoads.UnfactoredSuperimposedLoad_kNm2), False)

            ' Builds one row per load factor with three columns: reference, value and
            ' associated load. A value of 1.2 becomes "1.200" because of the three-decimal
            ' format.
            Dim upperBound As Integer = Project.LoadFactors.Count - 1
            Dim loadFactors(upperBound, 2) As String
            Dim count As Integer

            'Assign the work array with the current load factor details.
            For Each loadFactor As Projects.LoadFactor In Project.LoadFactors
                loadFactors(count, 0) = loadFactor.Reference
                loadFactors(count, 1) = String.Format("{0:0.000}", loadFactor.Value)

                ' The associated load is turned into text by the TypeConverter registered for
                ' its type. Any display conversion defined for that type therefore also
                ' applies to the template.
                Dim c As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(loadFactor.AssociatedLoad)
                loadFactors(count, 2) = CStr(c.ConvertTo(loadFactor.AssociatedLoad, GetType(String)))

                count += 1
            Next

            'Come up with a work location to work from.
            Dim workArea(2) As String
            ' These names match the columns of loadFactors by position: index 0 is the
            ' reference, 1 the value and 2 the associated load.
            workArea(0) = LOAD_FACTOR_REFERENCE
            workArea(1) = LOAD_FACTOR_VALUE
            workArea(2) = "AssociatedLoad"

            OutputReport.PopulateBookMarksInTable(workArea, loadFactors)

            ' CopySection runs once, before any combination is written. Inside the loop, the
            ' first combination that has factors does not paste. Every later combination with
            ' factors calls PasteClipboardToSection before its bookmarks are filled.
            OutputReport.CopySection(2)
            Dim firstImageCopy As Boolean = True

            ' Five names that match, by position, the five columns of data: operator, factor
            ' reference, factor value, associated load and associated capacity.
            Dim lcHeader() As String = New String() { _
                LOAD_COMBINATIONS_OPERATOR, _
                "FactorReference", _
                "FactorValue", _
                "AssociatedLoadType", _
                "AssociatedLoadCapacity"}

            Dim data(,) As String

            ' Combinations with no factors are skipped completely and get no pasted section.
            ' The bookmark number is still taken from the list position. For example, if
            ' combination 2 is empty, the template shows combinations 1 and 3.
            For index As Integer = 0 To Project.LoadCombinations.Count - 1
                With Project.LoadCombinations.Item(index)
                    If .LoadCombinationFactors.Count > 0 Then
                        ' The array is resized for each combination to hold exactly one row
                        ' per factor. Count is reset to 0 because the same counter was used
                        ' earlier for the load factor rows.
                        ReDim data(.LoadCombinationFactors.Count - 1, 4)
                        count = 0

                        For Each lcf As Projects.LoadCombinationFactor In .LoadCombinationFactors
                            Dim c As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(lcf.Operator)
                            data(count, 0) = CStr(c.ConvertTo(lcf.Operator, GetType(String)))
                            data(count, 1) = lcf.LoadFactorReference
                            data(count, 2) = String.Format("{0:0.000}", lcf.LoadFactorValue)

                            c = ComponentModel.TypeDescriptor.GetConverter(lcf.AssociatedLoad)
                            data(count, 3) = CStr(c.ConvertTo(lcf.AssociatedLoad, GetType(String)))
                            data(count, 4) = lcf.AssociatedCapacity.ToString

                            count += 1
                        Next


                        If firstImageCopy Then
                            firstImageCopy = False
                        Else
                            OutputReport.PasteClipboardToSection(0, True)
                        End If
                        OutputReport.PopulateBookMark("LoadCombination", CStr(index + 1), False)

                        OutputReport.PopulateBookMarksInTable(lcHeader, data)
                    End If
                End With
            Next

            OutputReport = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each call draws one page. The header is drawn every time. The unfactored loads and load
    ''' factors appear only on the first page because of their dirty flags. The load
    ''' combinations continue from _index. If Project is Nothing, the page stays blank and
    ''' HasMorePages keeps its default of False, so the job ends.
    ''' </summary>
    Private Sub LoadReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
        Static _UnfactoredLoadPrinted As Boolean = False
        Static _LoadFactorsPrinted As Boolean = False
        Static _LoadCombinationsPrinted As Boolean = False
        ' The origin starts at (10, 10) on every page. It is passed ByRef to each section, so
        ' each section moves it down and the next section starts below the previous one.
        Dim PointOfOrigin As New PointF(10, 10)
        Dim pageMultiplier As Integer = 1
        Dim hasMorePages As Boolean = False

        ' Incremented before the Project check, so even a blank page is counted.
        _Page += 1
        If Project IsNot Nothing Then
            PrintHeader(sender, e, _Page, PointOfOrigin)

            '=========================
            'Print the Unfactored Load
            '=========================
            _UnfactoredLoadPrinted = PrintUnfactoredLoad(e, PointOfOrigin)

            '========================
            'Print The load factores
            '========================
            _LoadFactorsPrinted = PrintLoadFactors(e, PointOfOrigin)

            '========================
            'Print the Load Combinations
            '========================
            _LoadCombinationsPrinted = PrintLoadCombinations(e, PointOfOrigin, pageMultiplier)
        End If
    End Sub

    ''' <summary>
    ''' Clears all state that carries across pages, so printing again, such as after a preview,
    ''' starts at page 1 and includes every section.
    ''' </summary>
    Private Sub LoadReport_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        DisposeFonts()
        _PrintUnfactoredLoadDirty = False
        _PrintLoadFactorsDirty = False
        _index = 0
        _Page = 0
    End Sub

    Private Sub LoadReport_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        ' Fonts are created once per job before the first page. EndPrint disposes them after
        ' the last page.
        CreateFonts()
    End Sub

    ''' <summary>
    ''' Draws the heading and a two-column list of labels and values. The value column begins 20
    ''' units to the right of the width of "Superimposed Load:", the label measured here as the
    ''' column's width.
    ''' </summary>
    Private Function PrintUnfactoredLoad(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As PointF) As Boolean
        Dim spacer As PointF

        ' Runs on the first page only. The flag is set to True below whether or not this block
        ' ran, and the method always returns True.
        If Not _PrintUnfactoredLoadDirty Then
            e.Graphics.DrawString(UNFACTORED_LOADS, F12B, Brushes.Black, PointOfOrigin)

            Dim spaceOffset As Single = e.Graphics.MeasureString(SUPERIMPOSED_LOAD, F10).Width
            ' Leaves two lines of space below the heading before the first label.
            PointOfOrigin.Y += (F10.Height * 2)
            spacer = PointOfOrigin
            spacer.X += spaceOffset + 20

            ' The label constants have no placeholder, so String.Format returns the label
            ' unchanged and the load value is not used on this side.
            e.Graphics.DrawString(String.Format(DEAD_LOAD, Project.GeneralLoads.UnfactoredDeadLoad_kNm2), F10, Brushes.Black, PointOfOrigin)
            e.Graphics.DrawString(String.Format(DEAD_LOAD_VALUE, Project.GeneralLoads.UnfactoredDeadLoad_kNm2), F10, Brushes.Black, spacer)
            PointOfOrigin.Y += F10.Height
            spacer.Y += F10.Height

            e.Graphics.DrawString(String.Format(SERVICE_LOAD, Project.GeneralLoads.UnfactoredServiceLoad_kNm2), F10, Brushes.Black, PointOfOrigin)
            e.Graphics.DrawString(String.Format(SERVICE_LOAD_VALUE, Project.GeneralLoads.UnfactoredServiceLoad_kNm2), F10, Brushes.Black, spacer)
            PointOfOrigin.Y += F10.Height
            spacer.Y += F10.Height

            e.Graphics.DrawString(String.Format(SUPERIMPOSED_LOAD, Project.GeneralLoads.UnfactoredSuperimposedLoad_kNm2), F10, Brushes.Black, PointOfOrigin)
            e.Graphics.DrawString(String.Format(SUPERIMPOSED_LOAD_VALUE, Project.GeneralLoads.UnfactoredSuperimposedLoad_kNm2), F10, Brushes.Black, spacer)
            ' Leaves a three-line gap before the load factor section, which starts at the
            ' updated origin.
            PointOfOrigin.Y += (F10.Height * 3)
            spacer.Y += F10.Height
        End If
        Me._PrintUnfactoredLoadDirty = True
        Return True
    End Function

    ''' <summary>
    ''' Draws a three-column table of reference, value and associated load. The columns are
    ''' placed from measured text widths, so the layout adapts to the longest reference.
    ''' </summary>
    Private Function PrintLoadFactors(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF) As Boolean
        If Not _PrintLoadFactorsDirty Then
            Dim loadFactorReferenceWidth As Single
            Dim loadFactorValueWidth As Single
            Dim associatedLoadWidth As Single

            Dim loadFactorReferenceColumn As Single
            Dim loadFactorValueColumn As Single
            Dim associatedLoadColumn As Single
            Dim maxLoadFactorReferenceWidth As Single = 0

            'Get the Max for the reference with...
            For Each loadFactor As Projects.LoadFactor In Project.LoadFactors
                ' Widths are measured in the bold font even though the rows are drawn in the
                ' regular font. The column is sized for the wider bold text.
                loadFactorReferenceWidth = e.Graphics.MeasureString(loadFactor.Reference, F10B).Width
                If loadFactorReferenceWidth > maxLoadFactorReferenceWidth Then
                    maxLoadFactorReferenceWidth = e.Graphics.MeasureString(loadFactor.Reference, F10B).Width
                End If
            Next

            e.Graphics.DrawString(LOAD_FACTORS, F12B, Brushes.Black, PointOfOrigin)
            PointOfOrigin.Y += F10.Height * 2

            'Place the Load Factor Reference
            Dim startPoint As PointF = PointOfOrigin
            e.Graphics.DrawString(LOAD_FACTOR_REFERENCE, F10B, Brushes.Black, startPoint)
            loadFactorReferenceWidth = e.Graphics.MeasureString(LOAD_FACTOR_REFERENCE, F10B).Width
            loadFactorReferenceColumn = startPoint.X
            'Set the reference column.
            If loadFactorReferenceWidth > maxLoadFactorReferenceWidth Then
                startPoint.X += loadFactorReferenceWidth + 40
            Else
                startPoint.X += maxLoadFactorReferenceWidth
            End If
            loadFactorValueColumn = startPoint.X

            e.Graphics.DrawString(LOAD_FACTOR_VALUE, F10B, Brushes.Black, startPoint)
            loadFactorValueWidth = e.Graphics.MeasureString(LOAD_FACTOR_VALUE, F10B).Width
            startPoint.X += loadFactorValueWidth + 20

            associatedLoadColumn = startPoint.X

            e.Graphics.DrawString(LOAD_FACTOR_ASSOCIATED_LOAD, F10B, Brushes.Black, startPoint)
            associatedLoadWidth = e.Graphics.MeasureString(LOAD_FACTOR_ASSOCIATED_LOAD, F10B).Width

            'Now move to the content.
            startPoint.Y += F10B.Height

            'Now draw the rest of the content
            For Each loadFactor As Projects.LoadFactor In Project.LoadFactors
                e.Graphics.DrawString(loadFactor.Reference, F10, Brushes.Black, loadFactorReferenceColumn, startPoint.Y)
                ' "#0.000" always shows at least one integer digit and three decimals, so 0.5
                ' prints as "0.500".
                e.Graphics.DrawString(String.Format("{0:#0.000}", loadFactor.Value), F10, Brushes.Black, loadFactorValueColumn, startPoint.Y)

                Dim c As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(loadFactor.AssociatedLoad)
                Dim text As String = CStr(c.ConvertTo(loadFactor.AssociatedLoad, GetType(String)))

                e.Graphics.DrawString(text, F10, Brushes.Black, associatedLoadColumn, startPoint.Y)

                startPoint.Y += F10.Height
            Next

            ' Moves the shared origin past the last row and adds two blank lines, so the load
            ' combinations start below the table.
            PointOfOrigin.Y = startPoint.Y
            PointOfOrigin.Y += F10.Height * 2
        End If
        _PrintLoadFactorsDirty = True
        Return True
    End Function

    ''' <summary>
    ''' Draws the load combinations heading on every page it runs. It then draws each
    ''' combination, starting from _index, as a small five-column table until the page is full.
    ''' </summary>
    Private Function PrintLoadCombinations( _
        ByVal e As PrintPageEventArgs, _
        ByRef PointOfOrigin As PointF, _
        ByVal pageMultiplier As Integer) As Boolean

        Dim LoadFactorReferenceWidth As Single
        Dim loadFactorReferenceColumn As Single
        Dim operatorColumn As Single
        Dim operatorText As String
        Dim maxLoadFactorReferenceWidth As Single = 0

        'Get the Max for the reference with...
        For Each loadFactor As Projects.LoadFactor In Project.LoadFactors
            LoadFactorReferenceWidth = e.Graphics.MeasureString(loadFactor.Reference, F10B).Width
            If LoadFactorReferenceWidth > maxLoadFactorReferenceWidth Then
                maxLoadFactorReferenceWidth = e.Graphics.MeasureString(loadFactor.Reference, F10B).Width
            End If
        Next

        e.Graphics.DrawString(LOAD_COMBINATIONS, F12B, Brushes.Black, PointOfOrigin)
        PointOfOrigin.Y += (F10.Height * 2)

        ' Column positions from left to right: operator at the origin, then each next column
        ' 20 units past its header's width. The exception is the factor value column, which
        ' uses the same rule as the load factor table: the header width plus 20, or the
        ' longest reference width if that is larger.
        operatorColumn = PointOfOrigin.X
        loadFactorReferenceColumn = operatorColumn + e.Graphics.MeasureString(LOAD_COMBINATIONS_OPERATOR, F10B).Width + 20
        Dim factorReferenceHeaderWidth As Single = e.Graphics.MeasureString(LOAD_COMBINATIONS_FACTOR_REFERENCE, F10B).Width
        Dim loadFactorValueColumn As Single
        If factorReferenceHeaderWidth > maxLoadFactorReferenceWidth Then
            loadFactorValueColumn = loadFactorReferenceColumn + (factorReferenceHeaderWidth + 20)
        Else
            loadFactorValueColumn = loadFactorReferenceColumn + maxLoadFactorReferenceWidth
        End If
        Dim associatedLoadColumn As Single = loadFactorValueColumn + e.Graphics.MeasureString(LOAD_COMBINATIONS_FACTOR_VALUE, F10B).Width + 20
        Dim associatedCapacityColumn As Single = associatedLoadColumn + e.Graphics.MeasureString(LOAD_COMBINATIONS_FACTOR_ASSOCIATED_LOAD, F10B).Width + 20


        ' Uses the _index field as the loop variable. If the loop exits early, the field keeps
        ' the index of the first combination not yet drawn, and the next page resumes from it.
        ' When the loop finishes, the field equals the count.
        For _index = Me._index To Project.LoadCombinations.Count - 1
            ' The check is made only before starting a combination. A combination that starts
            ' above the limit is drawn in full, even if its rows run below the limit.
            If PointOfOrigin.Y < (900 * pageMultiplier) Then
                With Project.LoadCombinations.Item(_index)
                    ' Combinations with no factors draw nothing and take no space, but the
                    ' later numbering still counts their position.
                    If .LoadCombinationFactors.Count > 0 Then
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_NUMBER, _index + 1), F10B, Brushes.Black, PointOfOrigin)
                        PointOfOrigin.Y += F10B.Height * 2

                        ' The header constants have no placeholder, so LoadCombinationNumber
                        ' does not appear and only the header text is drawn.
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_OPERATOR, .LoadCombinationNumber), F10B, Brushes.Black, operatorColumn, PointOfOrigin.Y)
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_FACTOR_REFERENCE, .LoadCombinationNumber), F10B, Brushes.Black, loadFactorReferenceColumn, PointOfOrigin.Y)
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_FACTOR_VALUE, .LoadCombinationNumber), F10B, Brushes.Black, loadFactorValueColumn, PointOfOrigin.Y)
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_FACTOR_ASSOCIATED_LOAD, .LoadCombinationNumber), F10B, Brushes.Black, associatedLoadColumn, PointOfOrigin.Y)
                        e.Graphics.DrawString(String.Format(LOAD_COMBINATIONS_FACTOR_ASSOCIATED_CAPACITY, .LoadCombinationNumber), F10B, Brushes.Black, associatedCapacityColumn, PointOfOrigin.Y)
                        ' Adds three extra units under the bold header row before the factor
                        ' rows begin.
                        PointOfOrigin.Y += F10B.Height + 3

                        For Each loadCombinationFactor As Projects.LoadCombinationFactor In .LoadCombinationFactors
                            Dim c As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(loadCombinationFactor.Operator)
                            operatorText = CStr(c.ConvertTo(loadCombinationFactor.Operator, GetType(String)))
                            e.Graphics.DrawString(operatorText, F10, Brushes.Black, operatorColumn, PointOfOrigin.Y)
                            e.Graphics.DrawString(loadCombinationFactor.LoadFactorReference, F10, Brushes.Black, loadFactorReferenceColumn, PointOfOrigin.Y)
                            e.Graphics.DrawString(String.Format("{0:0.000}", loadCombinationFactor.LoadFactorValue), F10, Brushes.Black, loadFactorValueColumn, PointOfOrigin.Y)
                            c = ComponentModel.TypeDescriptor.GetConverter(loadCombinationFactor.AssociatedLoad)
                            operatorText = CStr(c.ConvertTo(loadCombinationFactor.AssociatedLoad, GetType(String)))
                            e.Graphics.DrawString(operatorText, F10, Brushes.Black, associatedLoadColumn, PointOfOrigin.Y)
                            e.Graphics.DrawString(loadCombinationFactor.AssociatedCapacity.ToString, F10, Brushes.Black, associatedCapacityColumn, PointOfOrigin.Y)
                            PointOfOrigin.Y += F10.Height
                        Next
                        ' Leaves two blank lines between combinations.
                        PointOfOrigin.Y += (F10.Height * 2)
                    End If
                End With
            Else
                ' Asks the printing system for another page. The next PrintPage call skips the
                ' sections already printed and continues the combinations from _index. When
                ' the loop ends without reaching this branch, HasMorePages stays False and the
                ' job ends.
                e.HasMorePages = True
                pageMultiplier += 1
                Exit For
            End If
        Next
    End Function


End Class

Imports System.IO
Imports System.Text.RegularExpressions
Imports Evriria.Reporting
Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' The reports as ProjectExplorer runs them, for the project TestProject builds: each prints its
''' pages with the project's values on them, each fills its Word template through
''' ReportOutput.ToWordDocument and the Word stand-in, and the purlin and plan view drawing reports
''' draw the views they are given. Printing goes to the default printer's driver with its output
''' sent to a PostScript file, which Ghostscript reads back as text.
''' </summary>
Public Class ReportTests

    Private Shared Function NewReport(ByVal name As String, Optional ByVal view As TestView = Nothing) As ReportBase
        Dim report As ReportBase = CType(Activator.CreateInstance(GetType(ReportBase).Assembly.GetType("Evriria.Solrorel.Design.Reports." & name), ReportProject()), ReportBase)
        If view Is Nothing Then view = New TestView
        If TypeOf report Is PurlinReport Then
            With CType(report, PurlinReport)
                .PlanView = view
                .AlongView = view
                .AcrossView = view
            End With
        ElseIf TypeOf report Is PlanViewDrawingReport Then
            CType(report, PlanViewDrawingReport).PlanView = view
        End If
        Return report
    End Function

    ''' <summary>
    ''' A value of the project that the named report shows on paper and in Word. On paper the purlin
    ''' report is checked by a bay size: Mono prints each page larger than it is, and the purlin
    ''' table falls off the sheet.
    ''' </summary>
    Private Shared Function Shown(ByVal name As String, Optional ByVal onPaper As Boolean = False) As String
        Dim prj As Project = ReportProject()
        Dim alongBays As Bays = prj.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AlongTheBuildingBays
        Select Case name
            Case "BuildingReport"
                Return "30000 mm"
            Case "BayReport"
                Return alongBays(2).RunningDimensionFormattedText
            Case "LoadReport"
                Return "0.3 kN/m²"
            Case "SiteReport"
                Return prj.Site.GridReference
            Case "SnowReport"
                Return "20.00 metres"
            Case "DynamicWindPressuresReport", "WindLoadReports"
                Return prj.DynamicPressures.RoofDynamicPressureWindDirections.DataView.Table.Select("PropertyName LIKE 'Effective Wind Speed*'")(0)(1).ToString()
            Case "ExternalWindPressureCoEfficientsReport"
                Return prj.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(0).ExternalPressureCoefficientFaces(0).ExternalPressureCoefficientZones(0).ZoneDimensionsString
            Case "InternalWindPressureCoEfficientsReport"
                Return prj.InternalPressureCoefficients.InternalPressureCoefficientFrames(0).InternalPressureCoefficientFaces(0).InternalPressureCoefficientValues(0).InternalAppliedLoads
            Case "OverallAppliedWindLoadsReport"
                Return prj.OverallAppliedWindLoads.RoofOverallAppliedWindLoadFrames(0).OverallAppliedWindLoadFaces(0).OverallAppliedWindLoadZones(0).OverallAppliedLoads
            Case "PurlinReport"
                Return If(onPaper, alongBays(0).BaySize_mm & " mm", alongBays(0).BayPurlins(0).SelectedSectionName)
            Case Else
                Return Path.GetFileName(prj.ProjectPath)
        End Select
    End Function

    ''' <summary>Once a dialog is open, acts on it from a timer, as a user would.</summary>
    Private Shared Sub OnDialog(ByVal act As Action(Of Form))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   If Application.OpenForms.Count = 0 Then Return
                                   timer.Stop()
                                   act(Application.OpenForms(Application.OpenForms.Count - 1))
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso match(DirectCast(child, T)) Then Return DirectCast(child, T)
            Dim found As T = Find(child, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Theory>
    <InlineData("BuildingReport", 1)>
    <InlineData("BayReport", 1)>
    <InlineData("LoadReport", 2)>
    <InlineData("SiteReport", 1)>
    <InlineData("SnowReport", 1)>
    <InlineData("DynamicWindPressuresReport", 1)>
    <InlineData("ExternalWindPressureCoEfficientsReport", 8)>
    <InlineData("InternalWindPressureCoEfficientsReport", 2)>
    <InlineData("OverallAppliedWindLoadsReport", 8)>
    <InlineData("WindLoadReports", 19)>
    <InlineData("PurlinReport", 8)>
    <InlineData("PlanViewDrawingReport", 1)>
    Public Sub PrintsItsPagesWithTheProjectValues(ByVal name As String, ByVal pages As Integer)
        Dim report As ReportBase = NewReport(name)
        Dim postScriptFile As String = Path.Combine(Path.GetTempPath(), name & Guid.NewGuid().ToString("N") & ".ps")
        report.PrintController = New StandardPrintController
        report.PrinterSettings.PrintToFile = True
        report.PrinterSettings.PrintFileName = postScriptFile
        report.Print()

        Dim postScript As String = File.ReadAllText(postScriptFile)
        Dim gs As Process = Process.Start(New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -sDEVICE=txtwrite -sOutputFile=- """ & postScriptFile & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text As String = gs.StandardOutput.ReadToEnd()
        gs.WaitForExit()
        File.Delete(postScriptFile)

        Assert.Equal(pages, Regex.Matches(postScript, "^%%Page:", RegexOptions.Multiline).Count)
        Assert.Contains(Title, text)
        Assert.Contains(Shown(name, True), text)
    End Sub

    <Theory>
    <InlineData("BuildingReport", "DuoPitched.png")>
    <InlineData("LoadReport", "")>
    <InlineData("SiteReport", "")>
    <InlineData("SnowReport", "SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof.png")>
    <InlineData("DynamicWindPressuresReport", "")>
    <InlineData("ExternalWindPressureCoEfficientsReport", "DuoPlusFace1EndBay.png")>
    <InlineData("InternalWindPressureCoEfficientsReport", "")>
    <InlineData("OverallAppliedWindLoadsReport", "DuoPlusFace1EndBay.png")>
    <InlineData("WindLoadReports", "")>
    <InlineData("PurlinReport", "Frame.bmp")>
    Public Sub FillsItsWordTemplateWithTheProjectValues(ByVal name As String, ByVal picture As String)
        Dim report As ReportBase = NewReport(name)
        Dim template As String = report.GetWordTemplatePath(False)
        Dim saved As String = Path.Combine(Path.GetTempPath(), name & Guid.NewGuid().ToString("N") & ".doc")
        ' A template left on disk by an earlier run would be used in place of the built-in one.
        File.Delete(template)
        OnDialog(Sub(dialog)
                     Find(Of ComboBox)(dialog, Function(c) c.Text = Path.GetFileNameWithoutExtension(template)).Text = saved
                     dialog.AcceptButton.PerformClick()
                 End Sub)
        Dim output As New ReportOutput With {.Report = report}
        output.ToWordDocument()

        Dim text As String = File.ReadAllText(saved)
        File.Delete(saved)
        ' The header shows on the last page too, as Word's linked headers show it on every page.
        Assert.Contains(JobNumber, text.Substring(text.LastIndexOf(vbVerticalTab) + 1))
        Assert.Contains(Title, text)
        Assert.Contains(Shown(name), text)
        If picture <> "" Then Assert.Contains("[" & picture & "]", text)
    End Sub

    <Fact>
    Public Sub PurlinAndPlanViewDrawingReportsDrawTheViewsTheyAreGiven()
        Dim prj As Project = ReportProject()
        Dim purlinView As New TestView
        Dim planView As New TestView
        Dim expected As New List(Of Object)
        For Each frame As BuildingDimensionsFrame In prj.BuildingDimensions.BuildingDimensionsFrames
            expected.Add(frame)
            expected.AddRange(frame.BuildingBays.AlongTheBuildingBays.Cast(Of Object))
        Next

        For Each report As ReportBase In {NewReport("PurlinReport", purlinView), NewReport("PlanViewDrawingReport", planView)}
            Dim preview As New PreviewPrintController
            report.PrintController = preview
            report.Print()
            Assert.Contains(preview.GetPreviewPageInfo(), Function(page) ShowsRed(CType(page.Image, Bitmap)))
        Next
        Assert.Equal(expected, purlinView.Drawn)
        Assert.Equal(New Object() {Nothing}, planView.Drawn)
    End Sub

    ''' <summary>True when the page holds the red of the views' blocks.</summary>
    Private Shared Function ShowsRed(ByVal page As Bitmap) As Boolean
        For x As Integer = 0 To page.Width - 1 Step 4
            For y As Integer = 0 To page.Height - 1 Step 4
                If page.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

End Class

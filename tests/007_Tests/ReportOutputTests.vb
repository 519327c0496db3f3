Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' ReportOutput's jobs as ProjectExplorer starts them: print on the default printer (the CUPS PDF printer),
''' preview, page setup, and a Word document from a template through the Word stand-in. Each modal dialog the
''' code opens is answered by a timer, as a user would.
''' </summary>
Public Class ReportOutputTests

    ''' <summary>A two-page report with a one-header, one-table Word template.</summary>
    Private Class TestReport
        Inherits PrintDocument
        Implements IReport

        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "reporttest" & Guid.NewGuid().ToString("N"))
        Public PagesPrinted As Integer
        Public Word As Object

        Private Sub PrintPages(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Me.PrintPage
            PagesPrinted += 1
            e.Graphics.DrawString("Page " & PagesPrinted, SystemFonts.DefaultFont, Brushes.Black, e.MarginBounds.Location)
            e.HasMorePages = PagesPrinted Mod 2 = 1
        End Sub

        Public Function GetWordTemplatePath(ByRef cancel As Boolean) As String Implements IReport.GetWordTemplatePath
            Return Path.Combine(Folder, "Job.dot")
        End Function

        Public Function GetWordTemplateData(ByRef cancel As Boolean) As Byte() Implements IReport.GetWordTemplateData
            Return Text.Encoding.UTF8.GetBytes("Job {JobNumber}" & vbLf & "{Name}" & vbTab & "{Value}" & vbLf)
        End Function

        Public Function GetWordDestinationLocation(ByRef cancel As Boolean) As String Implements IReport.GetWordDestinationLocation
            Return Nothing
        End Function

        Public Sub PopulateWordTemplate(ByVal sender As Object) Implements IReport.PopulateWordTemplate
            Word = sender.WordObject
            sender.PopulateBookMark("JobNumber", "J-42")
            sender.PopulateBookMarksInTable({"Name", "Value"}, New String(,) {{"a", "1"}, {"b", "2"}})
        End Sub

        Public ReadOnly Property ShowReport As Boolean Implements IReport.ShowReport
            Get
                Return True
            End Get
        End Property
    End Class

    Private Const Filled As String = "Job J-42" & vbLf & "a" & vbTab & "1" & vbLf & "b" & vbTab & "2" & vbLf

    Private ReadOnly _report As New TestReport
    Private ReadOnly _output As New ReportOutput With {.Report = _report}

    ''' <summary>
    ''' Once ready holds (or after 30 s), acts on the modal dialog shown; if that fails, closes it, so the test
    ''' fails instead of hanging. Mono leaves its hidden page-rendering progress form among the open forms.
    ''' </summary>
    Private Shared Sub OnDialog(ByVal act As Action(Of Form), Optional ByVal ready As Func(Of Boolean) = Nothing)
        Dim deadline As Date = Now.AddSeconds(30)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                   If dialog Is Nothing OrElse ready IsNot Nothing AndAlso Not ready() AndAlso Now < deadline Then Return
                                   timer.Stop()
                                   Try
                                       act(dialog)
                                   Catch
                                       dialog.Close()
                                   End Try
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

    <Fact>
    Public Sub ToPrinterPrintsThePagesOnTheDefaultPrinter()
        ' A paper size of its own tells this job's PDF from others' (cups-pdf names every Mono job alike).
        _report.PrinterSettings.DefaultPageSettings.PaperSize = New PaperSize("Test", 500, 700)
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim started As Date = Now.AddSeconds(-1)
        OnDialog(Sub(dialog) dialog.AcceptButton.PerformClick())
        _output.ToPrinter()
        For wait As Integer = 1 To 120
            For Each pdf As String In If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf"), {})
                Dim content As String = If(File.GetLastWriteTime(pdf) >= started, File.ReadAllText(pdf, Text.Encoding.GetEncoding(28591)), "")
                If content.Contains("/MediaBox [0 0 360 504]") AndAlso content.TrimEnd().EndsWith("%%EOF") Then
                    File.Delete(pdf)
                    Assert.Equal(2, Regex.Matches(content, "/Type\s*/Page\b").Count)
                    Return
                End If
            Next
            Threading.Thread.Sleep(500)
        Next
        Assert.Fail("No PDF came from the default printer.")
    End Sub

    <Fact>
    Public Sub ToPrintPreviewRendersThePages()
        OnDialog(Sub(dialog) dialog.Close(), Function() _report.PagesPrinted = 2)
        _output.ToPrintPreview(New PrintPreviewDialog)
        Assert.Equal(2, _report.PagesPrinted)
    End Sub

    ''' <summary>
    ''' A preview leaves the report as it was: printed after it, its pages go to the printer, not to
    ''' another preview, and a second preview renders them again.
    ''' </summary>
    <Fact>
    Public Sub PrintAndPreviewAgainAfterAPreview()
        OnDialog(Sub(dialog) dialog.Close(), Function() _report.PagesPrinted = 2)
        _output.ToPrintPreview(Nothing)
        Dim controller As PrintController = Nothing
        AddHandler _report.BeginPrint, Sub() controller = _report.PrintController
        OnDialog(Sub(dialog) dialog.AcceptButton.PerformClick())
        _output.ToPrinter()
        Assert.Equal(4, _report.PagesPrinted)
        Assert.False(controller.IsPreview)
        OnDialog(Sub(dialog) dialog.Close(), Function() _report.PagesPrinted = 6)
        _output.ToPrintPreview(Nothing)
        Assert.Equal(6, _report.PagesPrinted)
    End Sub

    <Fact>
    Public Sub SetupCarriesTheChosenPaperSizeToTheReport()
        OnDialog(Sub(dialog)
                     Dim size As ComboBox = Find(Of ComboBox)(dialog, Function(c) c.FindStringExact("A5") >= 0)
                     size.SelectedIndex = size.FindStringExact("A5")
                     dialog.AcceptButton.PerformClick()
                 End Sub)
        _output.Setup()
        Assert.Equal("A5", _report.PrinterSettings.DefaultPageSettings.PaperSize.PaperName)
    End Sub

    <Fact>
    Public Sub ToWordDocumentSavesTheFilledTemplate()
        Dim saved As String = Path.Combine(_report.Folder, "Saved.doc")
        OnDialog(Sub(dialog)
                     Find(Of ComboBox)(dialog, Function(c) c.Text = "Job").Text = saved
                     dialog.AcceptButton.PerformClick()
                 End Sub)
        _output.ToWordDocument()
        Assert.Equal(Filled, File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub ToWordLeavesTheFilledDocumentOpenInWord()
        _output.ToWord()
        Assert.True(_report.Word.Visible)
        Assert.Equal(Filled, _report.Word.ActiveDocument.Sections.Item(1).Range.Text)
    End Sub

    <Fact>
    Public Sub WordIsAvailable()
        Assert.True(_output.IsWordAvailable)
    End Sub

End Class

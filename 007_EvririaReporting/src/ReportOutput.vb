Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' Sends an IReport to a printer, a print preview or a Word document built from the report's
''' template. The printing paths treat the report as a PrintDocument and reuse its
''' PrinterSettings, and one PageSetupDialog carries page setup between Setup and ToPrinter. The
''' Word paths go through DoWordOutput, which writes the template to disk, attaches to or starts
''' Word, opens a document on the template and then hands this object to the report's
''' PopulateWordTemplate. That callback drives the public bookmark, section, clipboard and table
''' methods. All of them act on the shared late-bound Word reference and its active document or
''' selection, so they only work between DoWordOutput and the point where ToWord or
''' ToWordDocument releases that reference. Most steps append a line to a per-user daily log.
''' </summary>
Public NotInheritable Class ReportOutput
    Private Const wdSeekMainDocument As Integer = 0
    Private Const wdPrintView As Integer = 3
    Private Const wdPaneNone As Integer = 0

    Private Shared _printerSettings As PrinterSettings

    ''' <summary>
    ''' One dialog instance lasts for the object's life: Setup fills it from the report, and
    ''' ToPrinter refreshes its PrinterSettings.
    ''' </summary>
    Private WithEvents _psd As New PageSetupDialog

    ''' <summary>
    ''' This is a late-bound Word Application, so its members are resolved at run time. It stays
    ''' Nothing until DoWordOutput succeeds, and it is set back to Nothing after ToWord shows
    ''' Word or ToWordDocument saves.
    ''' </summary>
    Private _objword As Object
    ''' <summary>
    ''' ToPrintPreview applies this to the preview dialog; by default the preview opens
    ''' maximized.
    ''' </summary>
    Private _previewDialogWindowState As FormWindowState = FormWindowState.Maximized

    Private _report As Evriria.Reporting.IReport


    ''' <summary>
    ''' Lets the report reach the Word application directly while PopulateWordTemplate runs;
    ''' assigning it replaces the reference that every helper method uses.
    ''' </summary>
    Public Property WordObject() As Object
        Get
            Return Me._objword
        End Get
        Set(ByVal Value As Object)
            Me._objword = Value
        End Set
    End Property

    Public Property PreviewDialogWindowState() As FormWindowState
        Get
            Return Me._previewDialogWindowState
        End Get
        Set(ByVal Value As FormWindowState)
            Me._previewDialogWindowState = Value
        End Set
    End Property


    ''' <summary>
    ''' The report drives every output path; for printing, preview and Setup it must also be a
    ''' PrintDocument.
    ''' </summary>
    Public Property Report() As Evriria.Reporting.IReport
        Get
            Return Me._report
        End Get
        Set(ByVal Value As Evriria.Reporting.IReport)
            Me._report = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string when no report is set. Otherwise the report must be a
    ''' PrintDocument, because the DirectCast throws for any other IReport.
    ''' </summary>
    Public ReadOnly Property SelectedPrinterName() As String
        Get
            If Report Is Nothing Then
                Return ""
            Else
                Dim strName As String = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings.PrinterName
                Return strName
            End If

        End Get
    End Property


    ''' <summary>
    ''' Tests availability by actually constructing a Word application through Interop; any
    ''' exception during construction yields False.
    ''' </summary>
    Public ReadOnly Property IsWordAvailable() As Boolean
        Get
            Try
                Dim objWord As Object = New Microsoft.Office.Interop.Word.ApplicationClass
                objWord = Nothing
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Shows page setup bound to the report's printer settings. After the dialog closes, the
    ''' chosen paper size is written back into the report's default page settings so later
    ''' printing and preview use it. Only the paper size is copied back here.
    ''' </summary>
    Public Sub Setup()
        _psd.Document = _report
        _psd.PageSettings = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings.DefaultPageSettings
        _psd.PrinterSettings = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings
        _psd.ShowDialog()
        DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings.DefaultPageSettings.PaperSize = _psd.PageSettings.PaperSize
    End Sub

    ''' <summary>
    ''' Points a print dialog at the report and loads the report's own printer settings into it,
    ''' so the dialog opens on them.
    ''' </summary>
    Public Sub ToPrinter()

        Dim pdlg As New PrintDialog()

        pdlg.Document = _report
        'The default PrinterSettings work best
        pdlg.Document.PrinterSettings = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings
        ' Page defaults are also taken from the printer settings, so a paper size stored by
        ' Setup carries into this print job.
        pdlg.Document.DefaultPageSettings = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings.DefaultPageSettings
        ' Keeps the page setup dialog pointed at the same settings object that the print
        ' dialog may change.
        _psd.PrinterSettings = DirectCast(_report, System.Drawing.Printing.PrintDocument).PrinterSettings

        ' Printing happens only when the user confirms the dialog; Cancel leaves the report
        ' unprinted.
        If pdlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            DirectCast(_report, System.Drawing.Printing.PrintDocument).Print()
        End If

    End Sub

    ''' <summary>
    ''' The parameter is an Object so a caller can pass its own dialog, but it is cast to
    ''' PrintPreviewDialog and so must be one or derive from one. Reports that are not
    ''' PrintDocuments are skipped, and nothing is shown.
    ''' </summary>
    Public Sub ToPrintPreview(<System.ComponentModel.Description("If this is set to nothing the default PrintPreviewDialog will be used")> ByVal printPreviewDialog As Object)

        ' When no dialog is passed, a new one is created on each call.
        If printPreviewDialog Is Nothing Then printPreviewDialog = New PrintPreviewDialog

        If TypeOf _report Is PrintDocument Then

            DirectCast(printPreviewDialog, PrintPreviewDialog).Document = _report

            'The default PrinterSettings work best
            DirectCast(printPreviewDialog, PrintPreviewDialog).Document.PrinterSettings = DirectCast(_report, PrintDocument).PrinterSettings
            ' As in ToPrinter, page defaults come from the printer settings, so Setup's paper
            ' size applies to the preview.
            DirectCast(printPreviewDialog, PrintPreviewDialog).Document.DefaultPageSettings = DirectCast(_report, PrintDocument).PrinterSettings.DefaultPageSettings

            DirectCast(printPreviewDialog, PrintPreviewDialog).WindowState = _previewDialogWindowState

            ' Mono's preview replaces the report's PrintController and leaves it replaced, so it is
            ' put back for the next print or preview.
            Dim printController As PrintController = DirectCast(_report, PrintDocument).PrintController

            'Only show the report if the ShowReport property is true on IReport
            If _report.ShowReport Then DirectCast(printPreviewDialog, PrintPreviewDialog).ShowDialog()

            DirectCast(_report, PrintDocument).PrintController = printController

        End If

    End Sub

    ''' <summary>
    ''' Builds the document, switches the window to print view and moves to the main document.
    ''' The view check runs again after SeekView so the window ends in print view whether or not
    ''' it is split. Word is then made visible and the reference released, which leaves Word
    ''' open for the user; any further helper call needs a new DoWordOutput.
    ''' </summary>
    Public Sub ToWord()
        Dim objSel As Object
        DoWordOutput()
        ' If no Word reference is held after DoWordOutput, there is nothing to show.
        If _objword Is Nothing Then
            Exit Sub
        End If
        objSel = _objword.ActiveWindow
        ' A SplitSpecial of wdPaneNone means the window is not split, so the active pane's
        ' view is set; otherwise the view is set at window level.
        If objSel.View.SplitSpecial = wdPaneNone Then
            objSel.ActivePane.View.Type = wdPrintView
        Else
            objSel.View.Type = wdPrintView
        End If
        objSel.ActivePane.View.SeekView = wdSeekMainDocument
        If objSel.View.SplitSpecial = wdPaneNone Then
            objSel.ActivePane.View.Type = wdPrintView
        Else
            objSel.View.Type = wdPrintView
        End If
        _objword.Visible = True
        _objword = Nothing
    End Sub

    ''' <summary>
    ''' Builds the document the same way as ToWord but saves it instead of showing it.
    ''' GetTemplatePath runs a second time here only to suggest a file name; the template file
    ''' already exists from DoWordOutput, so nothing is rewritten. Example: a template named
    ''' Invoice.dot gives a default name of Invoice, which AddExtension turns into Invoice.doc.
    ''' </summary>
    Public Sub ToWordDocument()
        Dim objSFD As New SaveFileDialog
        DoWordOutput()
        If _objword Is Nothing Then
            Exit Sub
        End If
        With objSFD
            .DefaultExt = "doc"
            .Title = "Save Word Document As"
            .Filter = "Word Document (*." & .DefaultExt & ")|*." & .DefaultExt & "|All Files (*.*)|*.*"
            .FileName = System.IO.Path.GetFileNameWithoutExtension(Me.GetTemplatePath)
            .AddExtension = True
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Repaginates before saving so the page layout reflects everything the report
                ' inserted. Word is hidden, and the document is not closed here.
                _objword.ActiveDocument.Repaginate()
                _objword.Visible = False
                _objword.ActiveDocument.SaveAs(.FileName)
                _objword = Nothing
            Else
                _objword.ActiveDocument.Close(False)
                If _objword.Documents.Count = 0 Then _objword.Quit()
                _objword = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Replaces the bookmark's range with the text, then deletes the bookmark, so a second call
    ''' with the same name finds nothing and returns True. A missing bookmark also returns True.
    ''' The result is False only when selecting or writing throws, and in that case the bookmark
    ''' is left in place.
    ''' </summary>
    Public Function PopulateBookMark(ByVal BookMarkName As String, ByVal BookMarkValue As String, Optional ByVal RemoveBlankBookMarkLines As Boolean = False) As Boolean
        Dim objBookmarks As Object
        objBookmarks = _objword.ActiveDocument.Bookmarks
        If objBookmarks.Exists(BookMarkName) Then
            With objBookmarks.Item(BookMarkName)
                Try
                    .Select()
                    .Range.Text = BookMarkValue
                Catch ex As Exception
                    Return False
                End Try
            End With
            objBookmarks.Item(BookMarkName).Delete()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Selects a whole section and copies it to the clipboard for a later paste method.
    ''' Sections are numbered from 1, as in Word's collections, and a number out of range throws
    ''' to the caller.
    ''' </summary>
    Public Function CopySection(ByVal Number As Integer) As Boolean
        _objword.ActiveDocument.Sections.Item(Number).Range.Select()
        _objword.ActiveDocument.Sections.Item(Number).Range.Copy()
        Return True
    End Function

    ''' <summary>
    ''' Deletes the content of the section's range; no return value is set, so the default False
    ''' is returned.
    ''' </summary>
    Public Function RemoveTextFromSection(ByVal Number As Integer) As Boolean
        _objword.ActiveDocument.Sections.Item(Number).Range.Delete()
    End Function

    ''' <summary>
    ''' Gives the number of sections in the active document; PasteClipboardToSection uses the
    ''' same count to find the last one.
    ''' </summary>
    Public Function GetSectionCount() As Integer
        Return _objword.ActiveDocument.Sections.Count
    End Function

    ''' <summary>
    ''' Moves the selection so that the positional paste and break methods below act from there.
    ''' It returns the number passed in, not a value read from Word.
    ''' </summary>
    Public Function GoToSection(ByVal Number As Integer) As Integer
        _objword.Selection.GoTo(What:=0, Which:=1, Count:=Number, Name:="")
        Return Number
    End Function

    ''' <summary>
    ''' Errors from a missing section or table are logged and swallowed, so the result is always
    ''' True whether or not a table was deleted.
    ''' </summary>
    Public Function DeleteTableInSection(ByVal SectionNumber As Integer, ByVal TableNumber As Integer) As Boolean
        Try
            Log("DeleteTableInSection A - SectionNumber [" & SectionNumber.ToString & "]")
            Log("DeleteTableInSection C - TableNumber [" & TableNumber.ToString & "]")
            _objword.ActiveDocument.Sections.Item(SectionNumber).Range.Tables.Item(TableNumber).Delete()
            Log("DeleteTableInSection C")
        Catch ex As Exception
            Log("DeleteTableInSection D")
        End Try
        Return True
    End Function

    Public Function GetSectionFromBookmark() As Integer

    End Function

    ''' <summary>
    ''' When PasteToLastSection is true, Number is ignored and the clipboard goes into the last
    ''' section. Otherwise a failed paste into Number adds one section and retries once. With
    ''' two sections, Number 3 fails, the added section becomes 3 and the paste succeeds; Number
    ''' 5 would still fail, and that second error is not caught.
    ''' </summary>
    Public Function PasteClipboardToSection(ByVal Number As Integer, ByVal PasteToLastSection As Boolean) As Boolean
        Log("PasteClipboardToSection A")
        If PasteToLastSection Then
            Log("PasteClipboardToSection B")
            Dim LastSection As Integer = _objword.ActiveDocument.Sections.Count
            Log("PasteClipboardToSection C")
            _objword.ActiveDocument.Sections.Item(LastSection).Range.Paste()
            Log("PasteClipboardToSection D")
        Else
            Log("PasteClipboardToSection E")
            Try
                _objword.ActiveDocument.Sections.Item(Number).Range.Paste()
                Log("PasteClipboardToSection F")
            Catch
                Log("PasteClipboardToSection G")
                _objword.ActiveDocument.Sections.Add()
                Log("PasteClipboardToSection H")
                _objword.ActiveDocument.Sections.Item(Number).Range.Paste()
                Log("PasteClipboardToSection I")
            End Try
        End If
        Log("PasteClipboardToSection J")
        Return True
    End Function

    Private Function TemplateAvailable(ByVal TemplateLocation As String) As Boolean
    End Function

    Public Function PopulateBookMarksInTableRow(ByVal Row As Integer, ByVal BookMarkNames() As String, ByVal BookMarkValues() As String) As Boolean
    End Function

    ''' <summary>
    ''' Merges the template file into the active document and repaginates. It uses the path
    ''' without writing the file, so it relies on GetTemplatePath having already created the
    ''' file during DoWordOutput.
    ''' </summary>
    Public Function AddDocument() As Boolean
        Dim TemplatePath As String = _report.GetWordTemplatePath(False)
        _objword.ActiveDocument.Merge(FileName:=TemplatePath, MergeTarget:=1, DetectFormatChanges:=True, UseFormattingFrom:=0, AddToRecentFiles:=False)
        _objword.ActiveDocument.Repaginate()
    End Function

    ''' <summary>
    ''' Works from the current Selection, so the outcome depends on where earlier calls such as
    ''' GoToSection or a previous paste left it.
    ''' </summary>
    Public Function PasteClipboardToNewSection() As Boolean
        Dim objword As Object = Me._objword
        Log("PasteClipboardToNewSection A")

        Log("PasteClipboardToNewSection B")
        objword.Selection.Move(8, 1)
        Log("PasteClipboardToNewSection C")
        objword.Selection.Paste()
        Log("PasteClipboardToNewSection D")
    End Function

    ''' <summary>
    ''' Also moves from the current Selection before inserting a break, so call order matters
    ''' here in the same way.
    ''' </summary>
    Public Function InsertPageBreakAfterSection() As Boolean
        Dim objword As Object = Me._objword
        objword.Selection.Move(8, 1)
        objword.Selection.InsertBreak(Type:=2)
    End Function

    ''' <summary>
    ''' Moves the selection back one unit before pasting, mirroring the forward move in
    ''' PasteClipboardToNewSection.
    ''' </summary>
    Public Function PasteClipboardBeforeSection() As Boolean
        Dim objword As Object = Me._objword
        objword.Selection.Move(8, -1)
        Me._objword.Selection.Paste()
    End Function

    ''' <summary>
    ''' Runs three steps: move to the end, insert a break, then paste. Each step has its own
    ''' Try, so a failure is logged and the later steps still run. The first step is retried
    ''' once after an error, nothing is rethrown, and no return value is set.
    ''' </summary>
    Public Function PasteToNewPage() As Boolean
        Dim objword As Object = _objword
        Try
            Log("PasteToNewPage [A]")
            ' Logs the selected text before the move; if reading it throws, the error path
            ' retries the move.
            Log("PasteToNewPage [A] - Selection.Text [" + objword.Selection.Text + "]")
            objword.Selection.EndKey(Unit:=6)
            Log("PasteToNewPage [A-OK]")
        Catch ex As Exception
            Log("PasteToNewPage [A-ERR=" & ex.Message & "]")
            Try
                Log("PasteToNewPage [A2]")
                objword.Selection.EndKey(Unit:=6)
                Log("PasteToNewPage [A2-OK]")
            Catch ex2 As Exception
                Log("PasteToNewPage [A2-ERR=" & ex2.Message & "]")
            End Try
        End Try

        Try
            Log("PasteToNewPage [B]")
            objword.Selection.InsertBreak(Type:=7)
            Log("PasteToNewPage [B-OK]")
        Catch ex As Exception
            Log("PasteToNewPage [B-ERR=" & ex.Message & "]")
        End Try

        Try
            Log("PasteToNewPage [C]")
            objword.Selection.Paste()
            Log("PasteToNewPage [C-OK]")
        Catch ex As Exception
            Log("PasteToNewPage [C-ERR=" & ex.Message & "]")
            ' This will happen if the clipboard has a page break on the end of it that
            ' consumes the insertion of the mail merge result (since Word thinks this
            ' IS multiple documents, even though we've told it not to separate)
        End Try

    End Function

    ''' <summary>
    ''' Activating the first pane makes WholeStory and Copy act on that pane's story rather than
    ''' on whichever pane was active. The result is left on the clipboard for a paste method.
    ''' </summary>
    Public Function CopyDocumentBody() As Boolean
        Log("CopyDocumentBody [A]")
        _objword.ActiveWindow.Panes.Item(1).Activate()
        Log("CopyDocumentBody [B]")
        With _objword.Selection
            Log("CopyDocumentBody [C]")
            .WholeStory()
            Log("CopyDocumentBody [D]")
            .Copy()
            Log("CopyDocumentBody [E]")
        End With
    End Function


    ''' <summary>
    ''' Fills a table from a 2D array whose first dimension is the data row and whose second
    ''' runs parallel to BookMarkNames. Each bookmark marks a column and a starting row. For
    ''' example, a bookmark in table row 2 with data rows 0 to 3 writes into table rows 2 to 5.
    ''' </summary>
    Public Function PopulateBookMarksInTable(ByVal BookMarkNames() As String, ByVal BookMarkValues(,) As String) As Boolean
        Dim objBookmarks As Object
        Dim i As Integer, row As Integer, Column As Integer
        Dim tableRow As Integer

        For row = LBound(BookMarkValues, 1) To UBound(BookMarkValues, 1)
            ' The bookmark collection is read again for each data row. The bookmarks
            ' themselves must survive until the loop ends, because they locate the columns on
            ' every pass.
            objBookmarks = _objword.ActiveDocument.Bookmarks
            For i = LBound(BookMarkNames) To UBound(BookMarkNames)
                If objBookmarks.Exists(BookMarkNames(i)) Then
                    objBookmarks.Item(BookMarkNames(i)).Select()
                    With _objword.Selection
                        Column = .Columns.Item(1).Index
                        ' Rows are counted from the bookmark's own row, so data row 0 lands on
                        ' the bookmark row itself.
                        tableRow = row + .Rows.Item(1).Index
                        With .Tables.Item(1)
                            With .Rows
                                ' Grows the table until it has exactly tableRow rows; a
                                ' three-row table asked for row 5 gets two new rows.
                                If tableRow > .Count Then
                                    Do
                                        .Add()
                                    Loop Until tableRow = .Count
                                End If
                            End With
                            .Cell(tableRow, Column).Range.Text = BookMarkValues(row, i)
                            If row = 0 Then _objword.ActiveDocument.Bookmarks.Add(BookMarkNames(i), .Cell(tableRow, Column).Range)
                        End With
                    End With
                End If
            Next
            objBookmarks = Nothing
        Next
        ' Bookmarks are deleted only after every row is written, so later rows can still find
        ' them; missing ones are skipped.
        For i = LBound(BookMarkNames) To UBound(BookMarkNames)
            objBookmarks = _objword.ActiveDocument.Bookmarks
            If objBookmarks.Exists(BookMarkNames(i)) Then
                objBookmarks.Item(BookMarkNames(i)).Delete()
            End If
        Next
        Return True
    End Function

    Private Sub CreateImage(ByVal ImageName As String)
        'http://msdn.microsoft.com/de-de/library/w68zc2s4(en-us,VS.85).aspx
    End Sub

    ''' <summary>
    ''' Writes the report's template bytes to the report's template path and returns that path.
    ''' It returns Nothing when the report has no template data, which stops Word output. The
    ''' directory is created if needed. An existing file is never overwritten, so a template
    ''' already on disk is used as it stands even if the report's bytes differ.
    ''' </summary>
    Private Function GetTemplatePath() As String
        Dim bytWord() As Byte = _report.GetWordTemplateData(False)
        Dim fs As System.IO.FileStream
        Dim bw As System.IO.BinaryWriter
        Dim strPath As String
        If bytWord Is Nothing Then
            Return Nothing
        End If
        strPath = _report.GetWordTemplatePath(False)
        If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strPath)) Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strPath))
        End If
        If Not System.IO.File.Exists(strPath) Then
            fs = New System.IO.FileStream(strPath, System.IO.FileMode.Create)
            bw = New System.IO.BinaryWriter(fs)
            bw.Write(bytWord)
            bw.Close()
            fs.Close()
        End If
        Return strPath
    End Function

    Private Sub DoWordOutput()
        Dim objApp As Object
        Dim strPath As String = GetTemplatePath()
        If strPath Is Nothing Then
            Exit Sub
        End If
        Log("DoWordOutput A")
        Try
            Log("DoWordOutput B")
            ' GetObject with no path attaches to a running Word; if none is running it throws,
            ' and a new instance is created instead.
            _objword = CType(GetObject(, "Word.Application"), Microsoft.Office.Interop.Word.Application)
            Log("DoWordOutput C")
        Catch ex As Exception
            Log("DoWordOutput D")
            ' A new instance is created only when no reference is held; a failed create leaves
            ' Nothing, which the check below and the callers handle.
            If _objword Is Nothing Then
                Log("DoWordOutput E")
                Try
                    _objword = CreateObject("Word.Application", "")
                Catch
                    _objword = Nothing
                End Try
                Log("DoWordOutput F")
            End If
            Log("DoWordOutput G")
        End Try
        Log("DoWordOutput H")
        If _objword Is Nothing Then
            Log("DoWordOutput I")
            Exit Sub
        End If
        Log("DoWordOutput J")
        Dim obj As Object
        With _objword
            Log("DoWordOutput K")
            ' Word is kept hidden while the report fills the document; ToWord makes it visible
            ' at the end.
            .Visible = False
            Log("DoWordOutput L")
            obj = New Object()
            Log("DoWordOutput M - strPath [" & strPath & "]")
            obj = strPath
            Log("DoWordOutput N - obj [" + obj + "]")
            ' Documents.Add with the template path creates a new document based on the
            ' template and leaves the template file unchanged.
            .Documents.Add(obj)
            Log("DoWordOutput O")
            .ActiveDocument.Repaginate()
            Log("DoWordOutput P")
            .ActiveWindow.View.Type = wdPrintView
            Log("DoWordOutput Q")
        End With
        Log("DoWordOutput R")
        ' The document is captured before the report runs, so it can be activated again
        ' afterwards even if the report's calls switch to another document.
        objApp = _objword.ActiveDocument
        ' The report calls back into the public methods here. _objword must already point at
        ' Word, because every helper reads it.
        _report.PopulateWordTemplate(Me)
        objApp.Activate()
        Log("DoWordOutput S")
    End Sub

    ''' <summary>
    ''' Inserts a picture inline at the bookmark, then sizes it. A non-negative LockAspect sets
    ''' both height and width from Size; a negative one sets only the width. LockAspectRatio is
    ''' then set to that same value. As in PopulateBookMark, the bookmark is deleted on success
    ''' and kept when insertion or sizing throws, and a missing bookmark still returns True.
    ''' </summary>
    Public Function PopulateBookMarkWithImage(ByVal BookMarkName As String, ByVal ImagePath As String, ByVal LockAspect As Integer, ByVal Size As SizeF, Optional ByVal RemoveBlankBookMarkLines As Boolean = False) As Boolean
        Dim Image As Object

        Log("PopulateBookMarkWithImage [First]")
        Log("PopulateBookMarkWithImage A - BookMarkName [" & BookMarkName & "]")
        Log("PopulateBookMarkWithImage B - ImagePath [" & ImagePath & "]")
        Log("PopulateBookMarkWithImage C - LockAspect [" & LockAspect.ToString & "]")
        Log("PopulateBookMarkWithImage D - Size [" & Size.ToString & "]")
        Log("PopulateBookMarkWithImage E - RemoveBlankBookMarkLines [" & RemoveBlankBookMarkLines.ToString & "]")

        Dim objBookmarks As Object = _objword.ActiveDocument.Bookmarks
        Log("PopulateBookMarkWithImage F")

        If objBookmarks.Exists(BookMarkName) Then
            Log("PopulateBookMarkWithImage G")
            With objBookmarks.Item(BookMarkName)
                Log("PopulateBookMarkWithImage H")
                Try
                    Log("PopulateBookMarkWithImage I")
                    .Select()
                    Log("PopulateBookMarkWithImage J")
                    ' The picture is not linked to the file and is saved with the document, so
                    ' the saved document does not need ImagePath later.
                    Image = .Range.InlineShapes.AddPicture(FileName:=ImagePath, LinkToFile:=False, SaveWithDocument:=True)
                    Log("PopulateBookMarkWithImage K")
                    If LockAspect >= 0 Then
                        Log("PopulateBookMarkWithImage L")
                        Image.Height = Size.Height
                        Log("PopulateBookMarkWithImage M")
                    End If
                    Log("PopulateBookMarkWithImage N")
                    Image.Width = Size.Width
                    Log("PopulateBookMarkWithImage O")
                    Image.LockAspectRatio = LockAspect
                    Log("PopulateBookMarkWithImage P")
                Catch ex As Exception
                    Log("PopulateBookMarkWithImage Q")
                    Return False
                End Try
            End With
            Log("PopulateBookMarkWithImage R")
            objBookmarks.Item(BookMarkName).Delete()
            Log("PopulateBookMarkWithImage S")
        End If
        Log("PopulateBookMarkWithImage T")
        Return True
    End Function


    ''' <summary>
    ''' Delegates with a LockAspect of 0, so both height and width come from Size.
    ''' </summary>
    Public Function PopulateBookMarkWithImage(ByVal BookMarkName As String, ByVal ImagePath As String, ByVal Size As SizeF, Optional ByVal RemoveBlankBookMarkLines As Boolean = False) As Boolean
        Log("PopulateBookMarkWithImage [Second]")

        Log("PopulateBookMarkWithImage 1 - BookMarkName [" & BookMarkName & "]")
        Log("PopulateBookMarkWithImage 2 - ImagePath [" & ImagePath & "]")
        Log("PopulateBookMarkWithImage 3 - Size [" & Size.ToString & "]")
        Log("PopulateBookMarkWithImage 4 - RemoveBlankBookMarkLines [" & RemoveBlankBookMarkLines.ToString & "]")

        Return PopulateBookMarkWithImage(BookMarkName, ImagePath, 0, Size, False)
    End Function

    ''' <summary>
    ''' Inserts the picture with no sizing applied; bookmark handling matches the other
    ''' overloads.
    ''' </summary>
    Public Function PopulateBookMarkWithImage(ByVal BookMarkName As String, ByVal ImagePath As String, Optional ByVal RemoveBlankBookMarkLines As Boolean = False) As Boolean
        Dim Image As Object

        Log("PopulateBookMarkWithImage [Third]")

        Dim objBookmarks As Object = _objword.ActiveDocument.Bookmarks
        If objBookmarks.Exists(BookMarkName) Then
            With objBookmarks.Item(BookMarkName)
                Try
                    .Select()
                    Image = .Range.InlineShapes.AddPicture(FileName:=ImagePath, LinkToFile:=False, SaveWithDocument:=True)
                Catch ex As Exception
                    Return False
                End Try
            End With
            objBookmarks.Item(BookMarkName).Delete()
        End If
        Return True
    End Function

    Public Function DeletePagesByBookMarks(ByVal BookMarkNames() As String) As Boolean

    End Function

    ''' <summary>
    ''' Appends one line to a log file in the application folder. The file name is the Windows
    ''' user name, a space, the date as yyyy-MM-dd, and .log, so each user gets a new file each
    ''' day. The file is opened and closed on every call, so each line is on disk before the
    ''' next step runs.
    ''' </summary>
    Private Sub Log(ByVal logText As String)
        Dim s As New System.IO.StreamWriter(System.Windows.Forms.Application.StartupPath & "\" & System.Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
        s.WriteLine(Now.ToString & " : " & logText)
        s.Close()
    End Sub

End Class

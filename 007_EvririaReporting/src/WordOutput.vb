Imports Microsoft.Office.Interop.Word
Partial Public Class WordOutput

    ''' <summary>
    ''' Report provider that supplies template paths, template bytes, destination paths and the
    ''' report's content. ExecuteReport does nothing while this is Nothing.
    ''' </summary>
    Private _objreports As IWordReports
    ''' <summary>
    ''' Word instance shared by OutputToWord, ExecuteReport and OutputToWordDocument. OutputToWord
    ''' sets it, and OutputToWordDocument clears it after closing the document.
    ''' </summary>
    Private m_objword As Application
    ''' <summary>
    ''' Report name passed to the provider calls. TemplateCreated also uses it to fetch the template
    ''' bytes.
    ''' </summary>
    Private m_strReport As String
    Private m_strPathToWordTemplates As String
    Private bStayOpen As Boolean = False
    ''' <summary>
    ''' True only when OutputToWord had to start a new Word instance instead of attaching to a
    ''' running one. It decides whether OutputToWordDocument quits Word.
    ''' </summary>
    Private blnCreated As Boolean = False

    Public Property Report() As String
        Get
            Return m_strReport
        End Get
        Set(ByVal Value As String)
            m_strReport = Value
        End Set
    End Property

    Public Property Reports() As IWordReports
        Get
            Return _objreports
        End Get
        Set(ByVal Value As IWordReports)
            _objreports = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the document through OutputToWord, saves it to the provider's destination, optionally
    ''' prints it, then closes it. Under On Error Resume Next a failing Word call is skipped and the
    ''' remaining steps still run, so the close steps are still reached after a failed save or
    ''' print.
    ''' </summary>
    Sub OutputToWordDocument(ByVal print As Boolean, ByVal showPrintDialog As Boolean)
        bStayOpen = True
        If OutputToWord() = False Then Exit Sub

        Dim blnCancel As Boolean
        Dim dlg As Dialog
        Dim strDestination As String
        Dim exSave As Exception = Nothing
        On Error Resume Next
        With m_objword
            strDestination = _objreports.GetDestinationLocation(m_strReport, blnCancel)
            If blnCancel = False Then

                'Changed after problems were encountered when trying to print
                'documents that had no printer set up in Windows.
                Err.Clear()
                If CSng(.Application.Version) >= 10 Then
                    .ActiveDocument.SaveAs(strDestination)
                Else
                    .ActiveDocument.SaveAs2000(strDestination)
                End If
                If Err.Number <> 0 Then exSave = Err.GetException()
                If print = True Then
                    If showPrintDialog = True Then
                        ' Use the Word Print dialog box to allow the
                        '  user to change the print options

                        .Activate()
                        ' Background printing is switched off before the dialog is shown.
                        .Options.PrintBackground = False

                        ' Word's own print dialog lets the user pick the printer and options, and
                        ' any printing happens from there.
                        dlg = .Dialogs(WdWordDialog.wdDialogFilePrint)
                        dlg.Show()
                    Else
                        If CSng(.Application.Version) >= 10 Then
                            ' False is the Background argument, so Word prints in the foreground.
                            .ActiveDocument.PrintOut(False)
                        Else
                            .ActiveDocument.PrintOut2000(False)
                        End If
                    End If

                End If
            End If
            ' Word is quit only when this class started it. A Word instance that was already
            ' running stays open with only this document closed.
            If blnCreated = True Then
                'If previously created, close the document so it doesn't re-open the document on the print queue
                .ActiveDocument.Close()
                .Quit(0)
                m_objword = Nothing
            Else
                .ActiveDocument.Close()
                m_objword = Nothing
            End If
        End With
        On Error GoTo 0
        If exSave IsNot Nothing Then Throw exSave
        Exit Sub
    End Sub

    Function OutputToWord() As Boolean
        Dim blnCancelled As Boolean
        Try
            ' GetObject with no path attaches to a running Word and throws when none is running.
            ' The Catch then starts a new instance and records that it did so.
            m_objword = GetObject(, "Word.Application")
            blnCreated = False
        Catch e As Exception
            If m_objword Is Nothing Then
                m_objword = New ApplicationClass
                blnCreated = True
            End If
        End Try
        If m_objword Is Nothing Then
            Return False
        End If
        ' A Word instance started here stays hidden while the template is filled.
        If blnCreated = True Then m_objword.Visible = False
        ExecuteReport(m_strReport, blnCancelled)
        With m_objword
        End With
        ' True unless the provider or the template lookup set the cancel flag.
        Return Not blnCancelled
    End Function

    ''' <summary>
    ''' Adds a new document based on the template, then lets the provider fill it. Cancel is set by
    ''' the provider, or here when the template can neither be found nor rewritten. On a cancel
    ''' before the template check passes, no document is added.
    ''' </summary>
    Sub ExecuteReport(ByVal ReportName As String, ByRef Cancel As Boolean, Optional ByVal RemoveBlankBookMarkLines As Boolean = True)
        If _objreports Is Nothing Then
            Exit Sub
        End If
        Dim strPath1 As String
        Dim w As Window

        strPath1 = _objreports.GetTemplateLocation(ReportName, Cancel)
        If Cancel = True Then Exit Sub

        'Open the required template
        If TemplateAvailable(strPath1) = False Then
            Cancel = True
            Exit Sub
        End If
        With m_objword
            .Documents.Add(strPath1)
            ' Pagination is refreshed before the provider fills in values.
            .ActiveDocument.Repaginate()

            'Get values to be put into template
            _objreports.ExecuteReport(ReportName, Cancel)

            'Modify output to be Print Layout view.
            w = .ActiveWindow
            With w
                ' On an unsplit window the view type is set on the active pane, otherwise on the
                ' window's view. The same switch repeats after SeekView returns to the main
                ' document, so the window ends in Print Layout.
                If .View.SplitSpecial = WdSpecialPane.wdPaneNone Then
                    .ActivePane.View.Type = WdViewType.wdPrintView
                Else
                    .View.Type = WdViewType.wdPrintView
                End If
                .ActivePane.View.SeekView = WdSeekView.wdSeekMainDocument
                If .View.SplitSpecial = WdSpecialPane.wdPaneNone Then
                    .ActivePane.View.Type = WdViewType.wdPrintView
                Else
                    .View.Type = WdViewType.wdPrintView
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' True when the template file exists or could be written from the provider's copy. Otherwise
    ''' it falls through and returns the default, False.
    ''' </summary>
    Private Function TemplateAvailable(ByVal TemplateLocation As String) As Boolean
        If IO.File.Exists(TemplateLocation) Then
            Return True
        End If
        If TemplateCreated(TemplateLocation) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates the folder if it is missing, then writes the provider's bytes for m_strReport to
    ''' TemplateLocation. FileMode.Create overwrites any existing file. Returns False when the
    ''' provider cancels, leaving only the folder behind.
    ''' </summary>
    Private Function TemplateCreated(ByVal TemplateLocation As String) As Boolean
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(TemplateLocation)) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(TemplateLocation))
        End If
        Dim bytTemplate() As Byte
        Dim blnCancel As Boolean
        Dim fHandle As Integer
        Dim fs As IO.FileStream
        bytTemplate = _objreports.GetTemplateData(m_strReport, blnCancel)
        If blnCancel = False Then
            fHandle = FreeFile()
            fs = New IO.FileStream(TemplateLocation, IO.FileMode.Create)
            Dim bw As New IO.BinaryWriter(fs)
            bw.Write(bytTemplate)
            bw.Close()
            fs.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' ReportOutput's bookmark methods, pointed at this class's Word instance on each use.
    ''' </summary>
    Private ReadOnly _output As New ReportOutput

    Private ReadOnly Property Output() As ReportOutput
        Get
            _output.WordObject = m_objword
            Return _output
        End Get
    End Property

    ''' <summary>
    ''' Fills a bookmark through ReportOutput.PopulateBookMark.
    ''' </summary>
    Function PopulateBookMark(ByVal BookMarkName As String, ByVal BookMarkValue As String, Optional ByVal RemoveBlankBookMarkLines As Boolean = False) As Boolean
        Return Output.PopulateBookMark(BookMarkName, BookMarkValue, RemoveBlankBookMarkLines)
    End Function

    ''' <summary>
    ''' Fills a table through ReportOutput.PopulateBookMarksInTable.
    ''' </summary>
    Function PopulateBookMarksInTable(ByVal BookMarkNames() As String, _
      ByVal BookMarkValues(,) As String) As Boolean
        Return Output.PopulateBookMarksInTable(BookMarkNames, BookMarkValues)
    End Function

    ''' <summary>
    ''' Fills the header bookmarks by name, passing False as the third argument each time. Empty
    ''' optional design-file values are written as empty text.
    ''' </summary>
    Sub PopulateHeader(ByVal Version As String, _
                       ByVal JobNumber As String, _
                       ByVal JobTitle As String, _
                       ByVal ClientName As String, _
                       ByVal ClientAdd1 As String, _
                       ByVal ClientAdd2 As String, _
                       ByVal ClientAdd3 As String, _
                       ByVal ClientAdd4 As String, _
                       ByVal ClientTel As String, _
                       ByVal ClientFax As String, _
                       ByVal ClientEmail As String, _
                       Optional ByVal DesignFilePathName As String = "", _
                       Optional ByVal DesignFileName As String = "", _
                       Optional ByVal DesignFileCreated As String = "", _
                       Optional ByVal DesignFileModified As String = "", _
                       Optional ByVal OutputDateAndTime As String = "" _
        )

        PopulateBookMark("Version", Version, False)
        PopulateBookMark("JobNumber", JobNumber, False)
        PopulateBookMark("JobTitle", JobTitle, False)

        If DesignFileName = "" And _
        DesignFileCreated = "" And _
        DesignFileModified = "" AndAlso _
        DesignFilePathName <> "" Then
            Dim fi As IO.FileInfo
        End If

        PopulateBookMark("DesignFileName", DesignFileName, False)
        PopulateBookMark("DesignFileCreated", DesignFileCreated, False)
        PopulateBookMark("DesignFileModified", DesignFileModified, False)

        ' Without a supplied time, the current local time is used as day, full month name and
        ' four-digit year, then HH:mm:ss. Here HH is the 24-hour clock.
        If OutputDateAndTime = "" Then
            OutputDateAndTime = Format(Now, "dd MMMM yyyy HH:mm:ss")
        End If
        PopulateBookMark("OutputDateAndTime", OutputDateAndTime, False)
        PopulateBookMark("ClientName", ClientName, False)
        PopulateBookMark("ClientAdd1", ClientAdd1, False)
        PopulateBookMark("ClientAdd2", ClientAdd2, False)
        PopulateBookMark("ClientAdd3", ClientAdd3, False)
        PopulateBookMark("ClientAdd4", ClientAdd4, False)
        ' A label is added only when the value has non-blank text, so a blank telephone, fax or
        ' email leaves its bookmark unlabelled. For example, "0123" becomes "Telephone: 0123".
        If Trim(ClientTel) <> "" Then
            ClientTel = "Telephone: " & ClientTel
        End If
        PopulateBookMark("ClientTel", ClientTel, False)
        If Trim(ClientFax) <> "" Then
            ClientFax = "Fax: " & ClientFax
        End If
        PopulateBookMark("ClientFax", ClientFax, False)
        If Trim(ClientEmail) <> "" Then
            ClientEmail = "Email: " & ClientEmail
        End If
        PopulateBookMark("ClientEmail", ClientEmail, False)
    End Sub

End Class

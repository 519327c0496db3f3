' Stand-in for Microsoft Word (no COM here): the application, its windows, options and dialogs, and the
' Wd* values that part 007 names. Documents are plain text (see Document.vb). CreateObject("Word.Application")
' finds ApplicationClass by its ProgId among the program's assemblies; GetObject(, "Word.Application") finds no
' running Word, as on a machine where Word is not running.
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Word

    Public Enum WdWordDialog
        wdDialogFilePrint = 88
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
    End Enum

    Public Enum WdViewType
        wdPrintView = 3
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
    End Enum

    ''' <summary>
    ''' One Word instance: its open documents, the active one and its selection, one window.
    ''' </summary>
    Public Class Application
        Private ReadOnly _documents As New Documents(Me)

        Public Property Visible As Boolean
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Options As New Options
        Public ReadOnly Property ActiveWindow As New Window

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Documents As Documents
            Get
                Return _documents
            End Get
        End Property

        ''' <summary>The document added or activated last; throws when none is open, as Word does.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                If _documents.Open.Count = 0 Then Throw New COMException("This command is not available because no document is open.")
                Return _documents.Open(_documents.Open.Count - 1)
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Selection
            End Get
        End Property

        Public ReadOnly Property Dialogs(ByVal Index As WdWordDialog) As Dialog
            Get
                Return New Dialog(Me)
            End Get
        End Property

        ''' <summary>The one window is always the active one.</summary>
        Public Sub Activate()
        End Sub

        ''' <summary>Closes every document unsaved and hides the instance.</summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            _documents.Open.Clear()
            Visible = False
        End Sub
    End Class

    ''' <summary>The creatable Word application, found by CreateObject through its ProgId.</summary>
    <ProgId("Word.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    ''' <summary>The open documents, last one active.</summary>
    Public Class Documents
        Private ReadOnly _application As Application
        Friend ReadOnly Open As New List(Of Document)

        Friend Sub New(ByVal application As Application)
            _application = application
        End Sub

        ''' <summary>Opens a new document on the template file's text and makes it active.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Document
            Dim doc As New Document("", Me)
            If Template IsNot Nothing Then doc.Replace(0, 0, Document.Load(CStr(Template)))
            Open.Add(doc)
            Return doc
        End Function
    End Class

    Public Class Options
        Public Property PrintBackground As Boolean = True
    End Class

    ''' <summary>Word's print dialog: the printer dialog, then the active document printed on the printer chosen.</summary>
    Public Class Dialog
        Private ReadOnly _application As Application

        Friend Sub New(ByVal application As Application)
            _application = application
        End Sub

        Public Function Show() As Integer
            Using dlg As New System.Windows.Forms.PrintDialog With {.PrinterSettings = New PrinterSettings}
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return 0
                _application.ActiveDocument.Print(dlg.PrinterSettings)
                Return -1
            End Using
        End Function
    End Class

    ''' <summary>The document window: one pane and the view settings Word keeps for it.</summary>
    Public Class Window
        Public ReadOnly Property View As New View
        Public ReadOnly Property ActivePane As New Pane
        Public ReadOnly Property Panes As New Collection From {ActivePane}
    End Class

    Public Class Pane
        Public ReadOnly Property View As New View

        Public Sub Activate()
        End Sub
    End Class

    Public Class View
        Public Property Type As WdViewType
        Public Property SplitSpecial As WdSpecialPane = WdSpecialPane.wdPaneNone
        Public Property SeekView As WdSeekView = WdSeekView.wdSeekMainDocument
    End Class

End Namespace

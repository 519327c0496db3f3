' Stand-in for Microsoft Word: a document kept as plain text with named bookmarks, its sections and its
' bookmarks. A template file is UTF-8 text in which {Name} marks a bookmark (the marker itself is not part of
' the text), a form feed (Chr(12)) ends a section, a vertical tab (Chr(11)) is a page break, and a line
' whose cells are separated by tabs is a table row: consecutive such lines make one table.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Global.Microsoft.Office.Interop.Word

    ''' <summary>
    ''' A document's text and bookmark positions. A bookmark marks a point; text written at that point goes
    ''' after the bookmark (so two bookmarks at one point fill in reverse order), and deleting text around a
    ''' bookmark removes it. The same type carries a copied piece of text on the clipboard.
    ''' </summary>
    Public Class Document
        Friend Shared Clipboard As Document

        Private ReadOnly _documents As Documents
        Friend Text As String
        Friend ReadOnly Marks As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly Selection As New Selection(Me, 0, 0)

        Friend Sub New(Optional ByVal text As String = "", Optional ByVal documents As Documents = Nothing)
            Me.Text = text
            _documents = documents
        End Sub

        ''' <summary>Reads a template or document file, taking its {Name} markers out as bookmarks.</summary>
        Friend Shared Function Load(ByVal path As String) As Document
            Dim source As String = IO.File.ReadAllText(path).Replace(vbCr, "")
            Dim doc As New Document
            Dim text As New System.Text.StringBuilder
            Dim last As Integer = 0
            For Each m As Match In Regex.Matches(source, "\{(\w+)\}")
                text.Append(source, last, m.Index - last)
                doc.Marks(m.Groups(1).Value) = text.Length
                last = m.Index + m.Length
            Next
            doc.Text = text.Append(source.Substring(last)).ToString()
            Return doc
        End Function

        ''' <summary>
        ''' Replaces the text from start to finish with a piece, bringing in its bookmarks. A bookmark whose name
        ''' is taken comes in as a linked copy (named Name|n), which fills with it, as a header linked to the
        ''' previous section's does.
        ''' </summary>
        Friend Sub Replace(ByVal start As Integer, ByVal finish As Integer, ByVal piece As Document)
            For Each name As String In Marks.Keys.ToList()
                If Marks(name) > start AndAlso Marks(name) < finish Then
                    Marks.Remove(name)
                ElseIf Marks(name) > start Then
                    Marks(name) += piece.Text.Length - (finish - start)
                End If
            Next
            Text = Text.Remove(start, finish - start).Insert(start, piece.Text)
            For Each mark As KeyValuePair(Of String, Integer) In piece.Marks
                Marks.Add(If(Marks.ContainsKey(mark.Key), mark.Key & "|" & Guid.NewGuid().ToString("N"), mark.Key), start + mark.Value)
            Next
        End Sub

        ''' <summary>The text from start to finish with the bookmarks in it.</summary>
        Friend Function Slice(ByVal start As Integer, ByVal finish As Integer) As Document
            Dim piece As New Document(Text.Substring(start, finish - start))
            For Each mark As KeyValuePair(Of String, Integer) In Marks
                If mark.Value >= start AndAlso (mark.Value < finish OrElse mark.Value = Text.Length) Then piece.Marks.Add(mark.Key, mark.Value - start)
            Next
            Return piece
        End Function

        ''' <summary>Section n (from 1) runs from after the break that ends section n - 1 to its own break, which it includes.</summary>
        Friend Function SectionRange(ByVal n As Integer) As Range
            Dim start As Integer = 0
            For i As Integer = 2 To n
                start = Text.IndexOf(ControlChars.FormFeed, start) + 1
                If start = 0 Then Exit For
            Next
            If n < 1 OrElse start = 0 AndAlso n > 1 Then Throw New COMException("The requested member of the collection does not exist.")
            Dim finish As Integer = Text.IndexOf(ControlChars.FormFeed, start) + 1
            Return New Range(Me, start, If(finish = 0, Text.Length, finish))
        End Function

        Friend Function SectionAt(ByVal position As Integer) As Integer
            Return Text.Substring(0, position).Count(Function(c) c = ControlChars.FormFeed) + 1
        End Function

        Friend Function LineStart(ByVal position As Integer) As Integer
            Return If(position = 0, 0, Text.LastIndexOf(ControlChars.Lf, position - 1) + 1)
        End Function

        Friend Function LineEnd(ByVal position As Integer) As Integer
            Dim finish As Integer = Text.IndexOf(ControlChars.Lf, position)
            Return If(finish < 0, Text.Length, finish)
        End Function

        ''' <summary>True when the line starting here is a table row, that is, holds a tab.</summary>
        Friend Function IsRow(ByVal lineStart As Integer) As Boolean
            Return lineStart <= Text.Length AndAlso Text.IndexOf(ControlChars.Tab, lineStart, LineEnd(lineStart) - lineStart) >= 0
        End Function

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                Return New Bookmarks(Me)
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                Return New Sections(Me)
            End Get
        End Property

        ''' <summary>Makes this the active document.</summary>
        Public Sub Activate()
            _documents.Open.Remove(Me)
            _documents.Open.Add(Me)
        End Sub

        ''' <summary>Plain text has no page layout to bring up to date.</summary>
        Public Sub Repaginate()
        End Sub

        ''' <summary>Adds the named file's text and bookmarks at the end of this document.</summary>
        Public Sub Merge(ByVal FileName As String, Optional ByVal MergeTarget As Object = Nothing, Optional ByVal DetectFormatChanges As Object = Nothing, Optional ByVal UseFormattingFrom As Object = Nothing, Optional ByVal AddToRecentFiles As Object = Nothing)
            Replace(Text.Length, Text.Length, Load(FileName))
        End Sub

        ''' <summary>Writes the document's text to the file.</summary>
        Public Sub SaveAs(ByVal FileName As Object)
            IO.File.WriteAllText(CStr(FileName), Text)
        End Sub

        Public Sub SaveAs2000(ByVal FileName As Object)
            SaveAs(FileName)
        End Sub

        ''' <summary>Prints the text on the default printer.</summary>
        Public Sub PrintOut(Optional ByVal Background As Object = Nothing)
            Print(New PrinterSettings)
        End Sub

        Public Sub PrintOut2000(Optional ByVal Background As Object = Nothing)
            PrintOut(Background)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            _documents.Open.Remove(Me)
        End Sub

        ''' <summary>Prints the text line by line; section and page breaks start a new sheet.</summary>
        Friend Sub Print(ByVal settings As PrinterSettings)
            Dim lines As New Queue(Of String)
            For Each page As String In Text.Split(ControlChars.FormFeed, ControlChars.VerticalTab)
                If lines.Count > 0 Then lines.Enqueue(Nothing)
                For Each line As String In page.Split(ControlChars.Lf)
                    lines.Enqueue(line.Replace(ControlChars.Tab, "    "))
                Next
            Next
            Using pd As New PrintDocument With {.PrinterSettings = settings}, font As New Font(FontFamily.GenericMonospace, 10)
                AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                             Dim y As Single = e.MarginBounds.Top
                                             Do While lines.Count > 0 AndAlso y + font.Height <= e.MarginBounds.Bottom
                                                 Dim line As String = lines.Dequeue()
                                                 If line IsNot Nothing Then
                                                     e.Graphics.DrawString(line, font, Brushes.Black, e.MarginBounds.Left, y)
                                                     y += font.Height
                                                 ElseIf y > e.MarginBounds.Top Then
                                                     Exit Do
                                                 End If
                                             Loop
                                             e.HasMorePages = lines.Count > 0
                                         End Sub
                pd.Print()
            End Using
        End Sub
    End Class

    Public Class Bookmarks
        Private ReadOnly _document As Document

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public Function Exists(ByVal Name As String) As Boolean
            Return _document.Marks.ContainsKey(Name)
        End Function

        Public Function Item(ByVal Index As Object) As Bookmark
            If Not Exists(CStr(Index)) Then Throw New COMException("The requested member of the collection does not exist.")
            Return New Bookmark(_document, CStr(Index))
        End Function

        ''' <summary>Marks the start of the range under the name, in place of any bookmark of that name.</summary>
        Public Function Add(ByVal Name As String, ByVal Range As Range) As Bookmark
            _document.Marks(Name) = Range.Start
            Return New Bookmark(_document, Name)
        End Function
    End Class

    Public Class Bookmark
        Private ReadOnly _document As Document
        Private ReadOnly _name As String

        Friend Sub New(ByVal document As Document, ByVal name As String)
            _document = document
            _name = name
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(_document, _document.Marks(_name), _document.Marks(_name)) With {.Mark = _name}
            End Get
        End Property

        ''' <summary>The positions of the bookmark's linked copies.</summary>
        Friend Shared Function Links(ByVal document As Document, ByVal name As String) As List(Of String)
            Return document.Marks.Keys.Where(Function(key) key.StartsWith(name & "|", StringComparison.OrdinalIgnoreCase)).ToList()
        End Function

        Public Sub [Select]()
            Range.Select()
        End Sub

        ''' <summary>Removes the bookmark and its linked copies; the text stays.</summary>
        Public Sub Delete()
            For Each link As String In Links(_document, _name)
                _document.Marks.Remove(link)
            Next
            _document.Marks.Remove(_name)
        End Sub
    End Class

    Public Class Sections
        Private ReadOnly _document As Document

        Friend Sub New(ByVal document As Document)
            _document = document
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _document.SectionAt(_document.Text.Length)
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Section
            _document.SectionRange(Index)
            Return New Section(_document, Index)
        End Function

        ''' <summary>Ends the document's last section with a break, which starts a new empty one.</summary>
        Public Function Add() As Section
            _document.Replace(_document.Text.Length, _document.Text.Length, New Document(ControlChars.FormFeed))
            Return Item(Count)
        End Function
    End Class

    Public Class Section
        Private ReadOnly _document As Document
        Private ReadOnly _index As Integer

        Friend Sub New(ByVal document As Document, ByVal index As Integer)
            _document = document
            _index = index
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return _document.SectionRange(_index)
            End Get
        End Property
    End Class

End Namespace

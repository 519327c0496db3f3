' Stand-in for Microsoft Word: ranges of a plain text document, the selection, tables (lines of
' tab-separated cells) and inline pictures, as Document.vb describes them.
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Word

    ''' <summary>A stretch of a document's text, from Start up to End.</summary>
    Public Class Range
        Friend ReadOnly Document As Document
        Friend Start As Integer
        Friend [End] As Integer
        ''' <summary>The bookmark the range was taken from, whose linked copies take the text written to it.</summary>
        Friend Mark As String

        Friend Sub New(ByVal document As Document, ByVal start As Integer, ByVal finish As Integer)
            Me.Document = document
            Me.Start = start
            Me.End = finish
        End Sub

        Public Property Text As String
            Get
                Return Document.Text.Substring(Start, [End] - Start)
            End Get
            Set(ByVal value As String)
                Document.Replace(Start, [End], New Document(value))
                [End] = Start + value.Length
                If Mark Is Nothing Then Return
                For Each link As String In Bookmark.Links(Document, Mark)
                    Document.Replace(Document.Marks(link), Document.Marks(link), New Document(value))
                Next
            End Set
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Me)
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return New InlineShapes(Me)
            End Get
        End Property

        Public Sub [Select]()
            Document.Selection.Start = Start
            Document.Selection.End = [End]
        End Sub

        ''' <summary>Puts the text and its bookmarks on the clipboard.</summary>
        Public Sub Copy()
            Document.Clipboard = Document.Slice(Start, [End])
        End Sub

        ''' <summary>Replaces the range with the clipboard and ends up just after what was pasted.</summary>
        Public Sub Paste()
            If Document.Clipboard Is Nothing Then Throw New COMException("This method or property is not available because the Clipboard is empty or not valid.")
            Document.Replace(Start, [End], Document.Clipboard)
            Start += Document.Clipboard.Text.Length
            [End] = Start
        End Sub

        Public Sub Delete()
            Text = ""
        End Sub
    End Class

    ''' <summary>The document's insertion point or selected text.</summary>
    Public Class Selection
        Inherits Range

        Friend Sub New(ByVal document As Document, ByVal start As Integer, ByVal finish As Integer)
            MyBase.New(document, start, finish)
        End Sub

        ''' <summary>Goes to the start of section Count (What wdGoToSection, 0); past the last one, to the last.</summary>
        Public Sub [GoTo](Optional ByVal What As Object = 0, Optional ByVal Which As Object = 1, Optional ByVal Count As Object = 1, Optional ByVal Name As Object = "")
            Start = Document.SectionRange(Math.Min(CInt(Count), Document.SectionAt(Document.Text.Length))).Start
            [End] = Start
        End Sub

        ''' <summary>
        ''' Moves by Count sections (Unit wdSection, 8) to a section's start: forwards past the last one to the
        ''' end of the document; backwards, the start of the current section counts as the first step.
        ''' </summary>
        Public Sub Move(ByVal Unit As Object, ByVal Count As Object)
            Dim section As Integer = Document.SectionAt(Start)
            If Count < 0 AndAlso Start > Document.SectionRange(section).Start Then Count += 1
            section += Count
            Start = If(section > Document.SectionAt(Document.Text.Length), Document.Text.Length, Document.SectionRange(Math.Max(section, 1)).Start)
            [End] = Start
        End Sub

        ''' <summary>Goes to the end of the document (Unit wdStory, 6).</summary>
        Public Sub EndKey(Optional ByVal Unit As Object = 6)
            Start = Document.Text.Length
            [End] = Start
        End Sub

        Public Sub WholeStory()
            Start = 0
            [End] = Document.Text.Length
        End Sub

        ''' <summary>Puts a section break (Type wdSectionBreakNextPage, 2) or a page break (wdPageBreak, 7) in place of the selection.</summary>
        Public Sub InsertBreak(Optional ByVal Type As Object = 7)
            Text = If(CInt(Type) = 7, ControlChars.VerticalTab, ControlChars.FormFeed)
            Start = [End]
        End Sub

        ''' <summary>The rows from the selection's row on; Item(1).Index is that row's number in its table.</summary>
        Public ReadOnly Property Rows As Rows
            Get
                Dim table As Table = Tables.Item(1)
                Return New Rows(table, table.RowStarts.IndexOf(Document.LineStart(Start)) + 1)
            End Get
        End Property

        ''' <summary>The columns from the selection's cell on; Item(1).Index is that cell's column number.</summary>
        Public ReadOnly Property Columns As Columns
            Get
                Dim lineStart As Integer = Document.LineStart(Start)
                Return New Columns(Document.Text.Substring(lineStart, Start - lineStart).Count(Function(c) c = ControlChars.Tab) + 1)
            End Get
        End Property
    End Class

    ''' <summary>The tables that start in a range, or the one that holds its start.</summary>
    Public Class Tables
        Private ReadOnly _range As Range

        Friend Sub New(ByVal range As Range)
            _range = range
        End Sub

        Public Function Item(ByVal Index As Integer) As Table
            Dim doc As Document = _range.Document
            Dim line As Integer = doc.LineStart(_range.Start)
            Do While line <= _range.End AndAlso line <= doc.Text.Length
                If doc.IsRow(line) AndAlso (line = doc.LineStart(_range.Start) OrElse Not doc.IsRow(doc.LineStart(line - 1))) Then
                    Index -= 1
                    If Index = 0 Then Return New Table(doc, line)
                End If
                line = doc.LineEnd(line) + 1
            Loop
            Throw New COMException("The requested member of the collection does not exist.")
        End Function
    End Class

    Public Class Table
        Private ReadOnly _document As Document
        Private ReadOnly _first As Integer

        ''' <summary>The table is the run of row lines around the line that starts at lineStart.</summary>
        Friend Sub New(ByVal document As Document, ByVal lineStart As Integer)
            _document = document
            _first = lineStart
            Do While _first > 0 AndAlso document.IsRow(document.LineStart(_first - 1))
                _first = document.LineStart(_first - 1)
            Loop
        End Sub

        Friend Function RowStarts() As List(Of Integer)
            Dim starts As New List(Of Integer)
            Dim line As Integer = _first
            Do While _document.IsRow(line)
                starts.Add(line)
                line = _document.LineEnd(line) + 1
            Loop
            Return starts
        End Function

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me, 1)
            End Get
        End Property

        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            Dim start As Integer = RowStarts()(Row - 1)
            Dim finish As Integer = _document.LineEnd(start)
            For i As Integer = 2 To Column
                start = _document.Text.IndexOf(ControlChars.Tab, start, finish - start) + 1
                If start = 0 Then Throw New COMException("The requested member of the collection does not exist.")
            Next
            Dim tab As Integer = _document.Text.IndexOf(ControlChars.Tab, start, finish - start)
            Return New Cell(New Range(_document, start, If(tab < 0, finish, tab)))
        End Function

        ''' <summary>Adds an empty row with as many cells as the last one.</summary>
        Friend Sub AddRow()
            Dim last As Integer = RowStarts().Last()
            Dim finish As Integer = _document.LineEnd(last)
            Dim tabs As Integer = _document.Text.Substring(last, finish - last).Count(Function(c) c = ControlChars.Tab)
            _document.Replace(finish, finish, New Document(ControlChars.Lf & New String(ControlChars.Tab, tabs)))
        End Sub

        Public Sub Delete()
            Dim finish As Integer = Math.Min(_document.LineEnd(RowStarts().Last()) + 1, _document.Text.Length)
            _document.Replace(_first, finish, New Document)
        End Sub
    End Class

    Public Class Rows
        Private ReadOnly _table As Table
        Private ReadOnly _first As Integer

        Friend Sub New(ByVal table As Table, ByVal first As Integer)
            _table = table
            _first = first
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _table.RowStarts().Count - _first + 1
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Row
            Return New Row With {.Index = _first + Index - 1}
        End Function

        Public Function Add() As Row
            _table.AddRow()
            Return Item(Count)
        End Function
    End Class

    Public Class Row
        Public Property Index As Integer
    End Class

    Public Class Columns
        Private ReadOnly _first As Integer

        Friend Sub New(ByVal first As Integer)
            _first = first
        End Sub

        Public Function Item(ByVal Index As Integer) As Column
            Return New Column With {.Index = _first + Index - 1}
        End Function
    End Class

    Public Class Column
        Public Property Index As Integer
    End Class

    Public Class Cell
        Public ReadOnly Property Range As Range

        Friend Sub New(ByVal range As Range)
            Me.Range = range
        End Sub
    End Class

    Public Class InlineShapes
        Private ReadOnly _range As Range

        Friend Sub New(ByVal range As Range)
            _range = range
        End Sub

        ''' <summary>A text document holds a picture as its file name in brackets, put in place of the range.</summary>
        Public Function AddPicture(ByVal FileName As String, Optional ByVal LinkToFile As Object = False, Optional ByVal SaveWithDocument As Object = True) As InlineShape
            Using picture As Image = Image.FromFile(FileName)
                _range.Text = "[" & IO.Path.GetFileName(FileName) & "]"
                Return New InlineShape With {.Width = picture.Width, .Height = picture.Height}
            End Using
        End Function
    End Class

    Public Class InlineShape
        Public Property Width As Single
        Public Property Height As Single
        Public Property LockAspectRatio As Integer
    End Class

End Namespace

''' <summary>
''' Read-only grid column style that draws each cell's value as text, converted by the bound
''' property's converter and placed by the column's alignment. With UseBackColor or UseForeColor
''' every cell takes the column's own colours; with UseSelectedRow the row numbered SelectedRow is
''' drawn white on dark blue instead. Editing does nothing, and Commit has nothing to write.
''' </summary>
Public Class DataGridLabelColumn
    Inherits DataGridColumnStyle

    Private _backColor As Color = Color.Gray
    Private _useBackColor As Boolean = False
    Private _foreColor As Color = Color.Black
    Private _useForeColor As Boolean = False
    ''' <summary>
    ''' Kept for the callers that set it; painting does not read it.
    ''' </summary>
    Private _autoScale As Boolean = False
    ''' <summary>
    ''' -1 matches no row, so nothing is highlighted until a row number is set, and highlighting
    ''' also needs UseSelectedRow to be True.
    ''' </summary>
    Private _selectedRow As Integer = -1
    Private _useSelectedRow As Boolean = False

    Public Property AutoScale() As Boolean
        Get
            Return _autoScale
        End Get
        Set(ByVal value As Boolean)
            _autoScale = value
        End Set
    End Property

    Public Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
        End Set
    End Property

    Public Property UseBackColor() As Boolean
        Get
            Return _useBackColor
        End Get
        Set(ByVal value As Boolean)
            _useBackColor = value
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
        End Set
    End Property

    Public Property UseForeColor() As Boolean
        Get
            Return _useForeColor
        End Get
        Set(ByVal value As Boolean)
            _useForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Setting invalidates the column so the highlight moves at once.
    ''' </summary>
    Public Property SelectedRow() As Integer
        Get
            Return _selectedRow
        End Get
        Set(ByVal value As Integer)
            _selectedRow = value
            Me.Invalidate()
        End Set
    End Property

    Public Property UseSelectedRow() As Boolean
        Get
            Return _useSelectedRow
        End Get
        Set(ByVal value As Boolean)
            _useSelectedRow = value
        End Set
    End Property

    Protected Overrides Sub Abort(ByVal rowNum As Integer)
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        Return True
    End Function

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Return FontHeight + 8
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As Integer
        Return FontHeight + 8
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As Size
        Return New Size(100, FontHeight + 8)
    End Function

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)
        Paint(g, bounds, source, rowNum, False)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
        Paint(g, bounds, source, rowNum, SystemBrushes.Window, SystemBrushes.WindowText, alignToRight)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim back As Brush = backBrush
        Dim fore As Brush = foreBrush

        ' The selected row's colours win over the column's own.
        If _useSelectedRow AndAlso rowNum = _selectedRow Then
            back = New SolidBrush(Color.DarkBlue)
            fore = New SolidBrush(Color.White)
        Else
            If _useBackColor Then back = New SolidBrush(_backColor)
            If _useForeColor Then fore = New SolidBrush(_foreColor)
        End If
        g.FillRectangle(back, bounds)

        Dim format As New StringFormat(StringFormatFlags.NoWrap)
        Select Case Me.Alignment
            Case HorizontalAlignment.Right
                format.Alignment = StringAlignment.Far
            Case HorizontalAlignment.Center
                format.Alignment = StringAlignment.Center
        End Select
        Dim text As String = Me.PropertyDescriptor.Converter.ConvertToString(GetColumnValueAtRow(source, rowNum))
        ' The text starts 2 pixels down, as in the other label columns.
        g.DrawString(text, Me.DataGridTableStyle.DataGrid.Font, fore, RectangleF.FromLTRB(bounds.X, bounds.Y + 2, bounds.Right, bounds.Bottom), format)
        format.Dispose()

        ' Only brushes made here are disposed; those passed in belong to the caller.
        If back IsNot backBrush Then back.Dispose()
        If fore IsNot foreBrush Then fore.Dispose()
    End Sub

End Class

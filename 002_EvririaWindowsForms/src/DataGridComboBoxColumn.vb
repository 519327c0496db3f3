''' <summary>
''' Grid column style whose cells are edited through one shared ComboBox. Edit lays the box over
''' the cell with the item that shows the cell's value chosen; Commit converts the box's text
''' through the bound property's converter, writes it back and raises DataGridColumnCommittedEvent
''' when the text differs from the one the edit began with. With CommitOnSelectedIndexChanged,
''' choosing an item commits at once; with AllowEdit off, cells only show their values. Paint draws
''' the value as the converter shows it, with the SelectedRow white on dark blue when
''' UseSelectedRow is on.
''' </summary>
Public Class DataGridComboBoxColumn
    Inherits DataGridColumnStyle

    Private WithEvents _comboBox As New ComboBox
    Private _isEditing As Boolean
    ''' <summary>
    ''' The list and row of the edit in progress, for a commit started by the box itself.
    ''' </summary>
    Private _source As CurrencyManager
    Private _rowNum As Integer
    ''' <summary>
    ''' The box's text when the edit began; Commit writes only a different text.
    ''' </summary>
    Private _oldText As String
    Private _allowEdit As Boolean = True
    Private _commitOnSelectedIndexChanged As Boolean = False
    Private _selectedRow As Integer = -1
    Private _useSelectedRow As Boolean = False

    Public Event DataGridColumnCommittedEvent As DataGridColumnCommittedEventHandler

    Public Sub New()
        MyBase.New()
        _comboBox.Visible = False
    End Sub

    ''' <summary>
    ''' The editor, for callers to fill its items and set its style.
    ''' </summary>
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return _comboBox
        End Get
    End Property

    Public Property AllowEdit() As Boolean
        Get
            Return _allowEdit
        End Get
        Set(ByVal value As Boolean)
            _allowEdit = value
        End Set
    End Property

    Public Property CommitOnSelectedIndexChanged() As Boolean
        Get
            Return _commitOnSelectedIndexChanged
        End Get
        Set(ByVal value As Boolean)
            _commitOnSelectedIndexChanged = value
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
        _isEditing = False
        _comboBox.Hide()
        Me.Invalidate()
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        If Not _isEditing Then Return True
        _isEditing = False
        _comboBox.Hide()
        If _comboBox.Text <> _oldText Then
            ' The edited row is made current for SetColumnValueAtRow, and the user's current row
            ' is put back afterwards.
            Dim oldPos As Integer = dataSource.Position
            If dataSource.Position <> rowNum Then dataSource.Position = rowNum
            SetColumnValueAtRow(dataSource, rowNum, Me.PropertyDescriptor.Converter.ConvertFromString(_comboBox.Text))
            If dataSource.Position <> oldPos Then dataSource.Position = oldPos
            Me.Invalidate()
            RaiseEvent DataGridColumnCommittedEvent(Me, New DataGridColumnCommittedEventArgs(rowNum, Me))
        End If
        Return True
    End Function

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        If _isEditing OrElse Not _allowEdit OrElse [readOnly] OrElse Not cellIsVisible Then Exit Sub
        _source = source
        _rowNum = rowNum
        _comboBox.Bounds = bounds
        _comboBox.SelectedIndex = _comboBox.FindStringExact(Me.PropertyDescriptor.Converter.ConvertToString(GetColumnValueAtRow(source, rowNum)))
        _oldText = _comboBox.Text
        _isEditing = True
        _comboBox.Show()
        _comboBox.Focus()
        ' Tells the grid that editing began in the box.
        MyBase.ColumnStartedEditing(_comboBox)
    End Sub

    Private Sub _comboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _comboBox.SelectedIndexChanged
        If _isEditing AndAlso _commitOnSelectedIndexChanged Then Commit(_source, _rowNum)
    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Return _comboBox.PreferredHeight + 2
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As Integer
        Return _comboBox.PreferredHeight + 2
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As Size
        Return New Size(100, _comboBox.PreferredHeight + 2)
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
        If _useSelectedRow AndAlso rowNum = _selectedRow Then
            back = New SolidBrush(Color.DarkBlue)
            fore = New SolidBrush(Color.White)
        End If
        g.FillRectangle(back, bounds)
        Dim text As String = Me.PropertyDescriptor.Converter.ConvertToString(GetColumnValueAtRow(source, rowNum))
        g.DrawString(text, Me.DataGridTableStyle.DataGrid.Font, fore, RectangleF.FromLTRB(bounds.X, bounds.Y + 2, bounds.Right, bounds.Bottom))
        If back IsNot backBrush Then back.Dispose()
        If fore IsNot foreBrush Then fore.Dispose()
    End Sub

    ''' <summary>
    ''' Moves the shared box from its old grid into the new grid's controls; Nothing only removes
    ''' it.
    ''' </summary>
    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        If _comboBox.Parent IsNot Nothing Then _comboBox.Parent.Controls.Remove(_comboBox)
        If value IsNot Nothing Then value.Controls.Add(_comboBox)
    End Sub

End Class

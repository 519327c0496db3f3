Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Grid column style whose cells are edited through one shared numeric text box: Edit places it
''' over the cell and records the starting value, and Commit converts its text through the column's
''' converter and writes it back. Abort clears the editing state and collapses the editor. Paint draws the value itself,
''' using the editor's format string and the column's alignment.
''' </summary>
Public Class DataGridNumericTextBoxColumn
    Inherits DataGridColumnStyle

    ''' <summary>
    ''' One text box serves every row; SetDataGridInColumn adds it to the grid's controls, and it
    ''' stays hidden until Edit positions it over a visible cell.
    ''' </summary>
    Dim _numerictextbox As New NumericTextBoxEx
    Dim _isEditing As Boolean
    ''' <summary>
    ''' Set on every Edit call; when no edit is in progress, Commit returns True without writing
    ''' only if the last Edit was for a cell off screen.
    ''' </summary>
    Dim _cellIsVisible As Boolean

    ''' <summary>
    ''' -1 matches no row, so nothing is highlighted until a row number is set, and highlighting
    ''' also needs UseSelectedRow to be True.
    ''' </summary>
    Private _SelectedRow As Integer = -1
    Private _useSelectedRow As Boolean = False

    Private _SelectedRowBackColor As Color = Color.DarkBlue
    Private _SelectedRowForeColor As Color = Color.White

    ''' <summary>
    ''' Raw cell value captured when editing starts; Commit compares it with the committed text to
    ''' decide whether to raise the event.
    ''' </summary>
    Private _oldValue As String


    Public Event DataGridColumnCommittedEvent As DataGridColumnCommittedEventHandler

    ''' <summary>
    ''' Setting invalidates the column so the highlight moves at once; the other highlight
    ''' properties take effect only at the next repaint.
    ''' </summary>
    Public Property SelectedRow() As Integer
        Get
            Return _SelectedRow
        End Get
        Set(ByVal Value As Integer)
            _SelectedRow = Value
            Me.Invalidate()

        End Set
    End Property
    Public Property UseSelectedRow() As Boolean
        Get
            Return Me._useSelectedRow
        End Get
        Set(ByVal Value As Boolean)
            Me._useSelectedRow = Value
        End Set
    End Property

    Public Property SelectedRowBackColor() As Color
        Get
            Return Me._SelectedRowBackColor
        End Get
        Set(ByVal Value As Color)
            Me._SelectedRowBackColor = Value
        End Set
    End Property

    Public Property SelectedRowForeColor() As Color
        Get
            Return Me._SelectedRowForeColor
        End Get
        Set(ByVal Value As Color)
            Me._SelectedRowForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the inner editor under its base type so callers can set options such as Numeric and
    ''' FormatString, which Paint also reads.
    ''' </summary>
    Public ReadOnly Property NumericTextBox() As NumericTextBox
        Get
            Return Me._numerictextbox
        End Get
    End Property

    ''' <summary>
    ''' The editor starts hidden and numeric; while Numeric is True, Paint converts cell values with
    ''' CDbl.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _numerictextbox.Visible = False
        _numerictextbox.Numeric = True

    End Sub

    ''' <summary>
    ''' Ends the edit without writing anything back; after the flag is cleared, the next Commit
    ''' takes the not-editing path.
    ''' </summary>
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        _isEditing = False
        ' RemoveHandler with a new delegate still detaches the one added in Edit, because
        ' delegates are compared by target and method.
        RemoveHandler _numerictextbox.TextChanged, New EventHandler(AddressOf TextChanged)
        _numerictextbox.Bounds = Rectangle.Empty
        Me.Invalidate()
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean

        Dim v0 As Object
        Dim v As String


        If _isEditing Then
            RemoveHandler _numerictextbox.TextChanged, New EventHandler(AddressOf TextChanged)
            ' Empty bounds collapse the editor so it no longer covers the cell once the grid
            ' repaints.
            _numerictextbox.Bounds = Rectangle.Empty
            _isEditing = False
            v = _numerictextbox.Text
            ' An empty text is committed as zero, and the box shows "0" as well; clearing a cell
            ' and leaving it stores 0.
            If (v.Length = 0) Then
                _numerictextbox.Text = "0"
            End If
            If v = "" Then v = "0"
            ' Conversion uses the bound property's TypeConverter; if that converter cannot read a
            ' String, nothing is written, but Commit still returns True.
            With Me.PropertyDescriptor.Converter


                If (.CanConvertFrom(GetType(String))) Then
                    ' Position -1 means the currency manager has no current row; suspending and
                    ' resuming binding refreshes it, and the edited row is then made current if
                    ' rowNum is valid.
                    If (dataSource.Position = -1) Then
                        dataSource.SuspendBinding()
                        dataSource.ResumeBinding()
                        If (rowNum > -1) Then
                            dataSource.Position = rowNum
                        End If
                    End If
                    v0 = .ConvertFrom(v)

                    ' The edited row is made current for SetColumnValueAtRow, and the previous
                    ' position is restored afterwards, so committing does not move the user's
                    ' current row.
                    Dim oldPos As Integer = dataSource.Position

                    If dataSource.Position <> rowNum Then dataSource.Position = rowNum
                    SetColumnValueAtRow(dataSource, rowNum, v0)

                    If dataSource.Position <> oldPos Then dataSource.Position = oldPos
                End If
            End With

            Invalidate()
            'raise the required event
            If _numerictextbox.FormattedText(_oldValue).Equals(v) = False Then
                RaiseEvent DataGridColumnCommittedEvent(Me, New DataGridColumnCommittedEventArgs(rowNum, Me))
            End If
            Return True
        Else
            ' False tells the grid the commit did not succeed: the cell is visible but no edit was
            ' open.
            If Not _cellIsVisible Then
                Return True
            End If
        End If

        Return False


    End Function
    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        Dim v As String
        ' Stored before the early exit, so Commit sees the visibility from the latest call even
        ' while an edit is underway.
        _cellIsVisible = cellIsVisible

        ' A second Edit during an active edit leaves the box and _oldValue untouched.
        If _isEditing Then
            Exit Sub
        End If


        v = Me.GetColumnValueAtRow(source, rowNum)
        _oldValue = v

        If cellIsVisible Then
            With _numerictextbox
                .Bounds = New System.Drawing.Rectangle(bounds.X, bounds.Y, bounds.Width, bounds.Height)
                .Text = v
                .Visible = True
                ' All the text is selected so the first keystroke replaces the value.
                .SelectionStart = 0
                .SelectionLength = .TextLength
                AddHandler _numerictextbox.TextChanged, New EventHandler(AddressOf TextChanged)
                _isEditing = True
                .Focus()
            End With
            ' Tells the grid that editing began in the text box.
            MyBase.ColumnStartedEditing(_numerictextbox)

        Else
            ' For a cell off screen, the text is loaded but the box stays hidden and _isEditing
            ' stays False, so Commit writes nothing for it.
            With _numerictextbox
                .Text = v
                .Visible = False
            End With
        End If
        If (_numerictextbox.Visible) Then
            Me.DataGridTableStyle.DataGrid.Invalidate(bounds)
        End If

    End Sub

    ''' <summary>
    ''' Heights are the editor's preferred height plus 4 pixels, so a row fits the text box laid
    ''' over it; GetPreferredSize fixes the width at 100.
    ''' </summary>
    Protected Overrides Function GetMinimumHeight() As System.Int32
        Return _numerictextbox.PreferredHeight + 4
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As System.Int32
        Return _numerictextbox.PreferredHeight + 4
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As System.Drawing.Size
        Return New Size(100, _numerictextbox.PreferredHeight + 4)
    End Function

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)
        Paint(g, bounds, source, rowNum, False)

    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
        ' This overload, and the one above it, forward with red back and blue fore brushes.
        Paint(g, bounds, source, rowNum, Brushes.Red, Brushes.Blue, alignToRight)

    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim textBrush As Brush
        Dim cellValue As Object

        Dim rawValue As Object = GetColumnValueAtRow(source, rowNum)
        If rawValue Is DBNull.Value Then
            cellValue = String.Empty
        ElseIf (_numerictextbox.Numeric) Then
            cellValue = CDbl(rawValue)
        Else
            cellValue = CStr(rawValue)
        End If

        Dim rect As Rectangle
        Dim formatText As String
        ' A FormatString such as "N2" becomes the composite format "{0:N2}"; with no format, "{0}"
        ' uses the value's plain ToString.
        If _numerictextbox.FormatString.Length > 0 Then
            formatText = String.Format("{0}{1}{2}", "{0:", _numerictextbox.FormatString, "}")
        Else
            formatText = "{0}"
        End If
        Dim cellText As String = String.Format(formatText, cellValue)
        rect = bounds
        textBrush = foreBrush

        Dim textSize As SizeF
        ' The chosen row is filled and drawn in the selected colours only when UseSelectedRow is
        ' on; every other row uses the brushes passed in.
        If _useSelectedRow Then
            If rowNum = _SelectedRow Then
                Dim selectedBackBrush As New SolidBrush(SelectedRowBackColor)
                g.FillRectangle(selectedBackBrush, rect)
                textBrush = New SolidBrush(SelectedRowForeColor)
                selectedBackBrush.Dispose()
            Else
                g.FillRectangle(backBrush, rect)
            End If
        Else
            g.FillRectangle(backBrush, rect)
        End If

        ' The width is measured on the formatted string, which is what gets
        ' drawn.
        textSize = g.MeasureString(cellText, Me.DataGridTableStyle.DataGrid.Font)
        If Me.Alignment = HorizontalAlignment.Right Then
            Dim regions() As Region
            ' The text rectangle sits flush against the cell's right edge: a cell from X 0 to 100
            ' with text 30 pixels wide gives a rectangle from 70 to 100. Text wider than the cell
            ' would start left of X, so the whole cell is used instead.
            Dim textRect As RectangleF = RectangleF.FromLTRB((rect.X + rect.Width) - textSize.Width, rect.Y, rect.Right, rect.Bottom)
            Dim cellRect As RectangleF = RectangleF.FromLTRB(rect.X, rect.Y, rect.Right, rect.Bottom)
            regions = g.MeasureCharacterRanges(cellText, Me.DataGridTableStyle.DataGrid.Font, textRect, New StringFormat(StringFormatFlags.NoWrap))
            If textRect.X < cellRect.X Then
                g.DrawString(cellText, Me.DataGridTableStyle.DataGrid.Font, textBrush, cellRect, New StringFormat(StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap))
            Else
                g.DrawString(cellText, Me.DataGridTableStyle.DataGrid.Font, textBrush, textRect, New StringFormat(StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap))
            End If
        Else
            ' Any other alignment draws from the cell's left edge.
            g.DrawString(cellText, Me.DataGridTableStyle.DataGrid.Font, textBrush, RectangleF.FromLTRB(rect.X, rect.Y, rect.Right, rect.Bottom))
        End If

        ' Only the brush created for the selected row is disposed; the brushes passed in belong to
        ' the caller.
        If textBrush IsNot foreBrush Then
            textBrush.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Attached while editing and detached on commit or abort; it does nothing with the change.
    ''' </summary>
    Private Sub TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Moves the shared editor from its old parent into the new grid's controls so it can be laid
    ''' over cells; passing Nothing only removes it.
    ''' </summary>
    Protected Overrides Sub SetDataGridInColumn(ByVal value As System.Windows.Forms.DataGrid)
        If (_numerictextbox.Parent IsNot Nothing) Then
            _numerictextbox.Parent.Controls.Remove(_numerictextbox)
        End If
        If (value IsNot Nothing) Then
            value.Controls.Add(_numerictextbox)
        End If
    End Sub

    ''' <summary>
    ''' Editor that drops WM_KEYUP messages before the base text box sees them, while all other
    ''' messages pass through as usual.
    ''' </summary>
    Private Class NumericTextBoxEx
        Inherits NumericTextBox
        Const WM_KEYUP As Integer = &H101
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If (m.Msg <> WM_KEYUP) Then
                MyBase.WndProc(m)
            End If

        End Sub

    End Class
End Class

Namespace ComponentModel

    ''' <summary>
    ''' Column whose cells show a date and are edited with a DateTimePicker.
    ''' </summary>
    Public Class DataGridViewDateTimePickerColumn
        Inherits DataGridViewColumn

        ''' <summary>
        ''' Grid cells in this column are copies of the DataGridViewDateTimePickerCell template
        ''' passed to the base column here.
        ''' </summary>
        Public Sub New()
            MyBase.New(New DataGridViewDateTimePickerCell())
        End Sub

    End Class

    ''' <summary>
    ''' A text cell in short date format whose editor is a DateTimePicker; an empty cell opens the
    ''' picker on today.
    ''' </summary>
    Public Class DataGridViewDateTimePickerCell
        Inherits DataGridViewTextBoxCell

        Public Sub New()
            ' "d" is the current culture's short date pattern, the same one that the editing
            ' control's ToShortDateString produces, so the text the grid gets back can be parsed
            ' into a DateTime.
            Me.Style.Format = "d"
        End Sub

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            ' The grid creates the editing control before calling this, so after the base call
            ' EditingControl holds the EditType instance and the cast below succeeds.
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Dim picker As DataGridViewDateTimePickerEditingControl = CType(DataGridView.EditingControl, DataGridViewDateTimePickerEditingControl)
            ' Nothing, DBNull or any other non-DateTime value makes the picker open on today.
            ' Setting picker.Value to a different date goes through OnValueChanged in the editing
            ' control.
            If TypeOf Me.Value Is DateTime Then
                picker.Value = CType(Me.Value, DateTime)
            Else
                picker.Value = DateTime.Today
            End If
        End Sub

        Public Overrides ReadOnly Property EditType() As Type
            Get
                Return GetType(DataGridViewDateTimePickerEditingControl)
            End Get
        End Property

        ''' <summary>
        ''' Declaring DateTime tells the grid to convert the edited short-date text back to a
        ''' DateTime before storing it.
        ''' </summary>
        Public Overrides ReadOnly Property ValueType() As Type
            Get
                Return GetType(DateTime)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The DateTimePicker a date cell is edited in; each change of date tells the grid the cell is
    ''' dirty.
    ''' </summary>
    Public Class DataGridViewDateTimePickerEditingControl
        Inherits DateTimePicker
        Implements IDataGridViewEditingControl

        ''' <summary>
        ''' These fields back the IDataGridViewEditingControl properties below. _grid stays Nothing
        ''' until the grid assigns EditingControlDataGridView.
        ''' </summary>
        Private _grid As DataGridView
        Private _rowIndex As Integer
        Private _valueChanged As Boolean

        Public Sub New()
            Me.Format = DateTimePickerFormat.Short
        End Sub

        Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                ' The date part is formatted with the current culture, for example 3 March as
                ' "03/03/2024" in a day-month culture, matching the cell's "d" format.
                Return Me.Value.ToShortDateString()
            End Get
            Set(ByVal value As Object)
                ' Values that are not strings are ignored. A string that DateTime.Parse cannot
                ' read throws FormatException.
                If TypeOf value Is String Then Me.Value = DateTime.Parse(CStr(value))
            End Set
        End Property

        Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
            Return EditingControlFormattedValue
        End Function

        Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            ' Only the font and the drop-down calendar colours are taken from the cell style.
            Me.Font = dataGridViewCellStyle.Font
            Me.CalendarForeColor = dataGridViewCellStyle.ForeColor
            Me.CalendarMonthBackground = dataGridViewCellStyle.BackColor
        End Sub

        Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
            Get
                Return _rowIndex
            End Get
            Set(ByVal value As Integer)
                _rowIndex = value
            End Set
        End Property

        ''' <summary>
        ''' The arrow, paging and Home/End keys stay with the picker; other keys go to the grid.
        ''' </summary>
        Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            ' Masking with KeyCode strips Shift, Ctrl and Alt, so Shift+Left is treated as Left
            ' and stays with the picker.
            Select Case key And Keys.KeyCode
                Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                    Return True
                Case Else
                    ' For any other key, the picker takes it only when the grid does not want it.
                    Return Not dataGridViewWantsInputKey
            End Select
        End Function

        Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        End Sub

        ''' <summary>
        ''' False means the grid does not move or resize the control when the date changes.
        ''' </summary>
        Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                Return False
            End Get
        End Property

        Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
            Get
                Return _grid
            End Get
            Set(ByVal value As DataGridView)
                _grid = value
            End Set
        End Property

        ''' <summary>
        ''' OnValueChanged sets this flag. The grid reads it and resets it through the setter.
        ''' </summary>
        Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
            Get
                Return _valueChanged
            End Get
            Set(ByVal value As Boolean)
                _valueChanged = value
            End Set
        End Property

        ''' <summary>
        ''' The editing panel around the picker shows the picker's own cursor.
        ''' </summary>
        Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
            Get
                Return MyBase.Cursor
            End Get
        End Property

        Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
            ' The flag is set and the grid is told the cell is dirty before the base method raises
            ' ValueChanged, so handlers already see the cell as changed. Before a grid is
            ' attached, only the flag is set.
            _valueChanged = True
            If _grid IsNot Nothing Then _grid.NotifyCurrentCellDirty(True)
            MyBase.OnValueChanged(eventargs)
        End Sub

    End Class

End Namespace

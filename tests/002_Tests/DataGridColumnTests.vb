Imports System.ComponentModel

''' <summary>
''' The DataGrid column styles as 004's grids use them: bound to a list of objects through a table
''' style, edited in their own editors and drawn by the grid.
''' </summary>
Public Class DataGridColumnTests

    ''' <summary>
    ''' BayNumber has no setter, so its column is the read-only label column. Size and Position can
    ''' be edited.
    ''' </summary>
    Public Class Bay
        Private _number As Integer
        Private _size As Double
        Private _position As String
        Public Sub New(ByVal number As Integer, ByVal size As Double, ByVal position As String)
            _number = number
            _size = size
            _position = position
        End Sub
        Public ReadOnly Property BayNumber() As Integer
            Get
                Return _number
            End Get
        End Property
        Public Property BaySize_mm() As Double
            Get
                Return _size
            End Get
            Set(ByVal value As Double)
                _size = value
            End Set
        End Property
        Public Property Position() As String
            Get
                Return _position
            End Get
            Set(ByVal value As String)
                _position = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' These are instance fields, and xUnit creates a new test-class object for each test, so each
    ''' test gets its own list, form and grid and closes its own form.
    ''' </summary>
    Private ReadOnly _bays As New BindingList(Of Bay)
    Private ReadOnly _form As New Form With {.Size = New Size(500, 200)}
    Private ReadOnly _grid As New DataGrid With {.Dock = DockStyle.Fill}
    Private ReadOnly _number As New DataGridLabelColumn With {.MappingName = "BayNumber", .HeaderText = "Bay", .Width = 60, .ReadOnly = True, .UseBackColor = True, .BackColor = Color.LightBlue}
    Private ReadOnly _size As New DataGridNumericTextBoxColumn With {.MappingName = "BaySize_mm", .HeaderText = "Size", .Width = 100}
    Private ReadOnly _position As New DataGridComboBoxColumn With {.MappingName = "Position", .HeaderText = "Position", .Width = 120}
    ''' <summary>
    ''' Collects the row each committed event reports, in the order the events are raised.
    ''' </summary>
    Private ReadOnly _committed As New List(Of Integer)

    Public Sub New()
        _bays.Add(New Bay(1, 6000, "Left"))
        _bays.Add(New Bay(2, 7500, "Right"))
        _size.NumericTextBox.FormatString = "#####0.000"
        _position.ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        _position.ComboBox.Items.AddRange(New Object() {"Left", "Right"})
        ' A DataGrid uses a table style only when the style's MappingName matches the bound list's
        ' name, which for a list like this is its type name.
        Dim style As New DataGridTableStyle With {.MappingName = _bays.GetType().Name}
        style.GridColumnStyles.AddRange(New DataGridColumnStyle() {_number, _size, _position})
        _grid.TableStyles.Add(style)
        _grid.DataSource = _bays
        _form.Controls.Add(_grid)
        AddHandler _size.DataGridColumnCommittedEvent, Sub(sender, e) _committed.Add(e.Row)
        AddHandler _position.DataGridColumnCommittedEvent, Sub(sender, e) _committed.Add(e.Row)
        ' The form is shown and its messages pumped so that handles and layout exist before the
        ' tests move the current cell.
        _form.Show()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub NumericColumnWritesTheEditedNumberBackAndLabelsShowTheValues()
        ' DataGridCell takes the row first, so (1, 1) is the second bay's size.
        _grid.CurrentCell = New DataGridCell(1, 1)
        _size.NumericTextBox.Text = "8250"
        ' Moving off the cell commits the edit, which writes 8250 back and reports row 1 once.
        _grid.CurrentCell = New DataGridCell(0, 1)
        Assert.Equal(8250.0, _bays(1).BaySize_mm)
        Assert.Equal({1}, _committed)

        ' Leaving a cell whose text is unchanged writes nothing new and raises nothing.
        _grid.CurrentCell = New DataGridCell(1, 1)
        Assert.Equal(6000.0, _bays(0).BaySize_mm)
        Assert.Equal({1}, _committed)

        ' The label column was given UseBackColor with LightBlue. The pixel is sampled 3 px in
        ' from the cell's bottom-right corner to keep clear of the grid lines.
        Dim picture As New Bitmap(_grid.Width, _grid.Height)
        _grid.DrawToBitmap(picture, New Rectangle(Point.Empty, _grid.Size))
        Dim cell As Rectangle = _grid.GetCellBounds(0, 0)
        Assert.Equal(Color.LightBlue.ToArgb(), picture.GetPixel(cell.Right - 3, cell.Bottom - 3).ToArgb())
        _form.Close()
    End Sub

    <Fact>
    Public Sub ComboColumnWritesTheChosenItemAndCommitsOnSelectionWhenAsked()
        ' With this set, choosing an item commits at once, without leaving the cell.
        _position.CommitOnSelectedIndexChanged = True
        ' Row 0, column 2. On entering the cell, the box shows the row's current value.
        _grid.CurrentCell = New DataGridCell(0, 2)
        Assert.Equal("Left", _position.ComboBox.Text)
        _position.ComboBox.SelectedIndex = 1
        Assert.Equal("Right", _bays(0).Position)
        Assert.Equal({0}, _committed)

        ' With AllowEdit off the box is not offered.
        _position.AllowEdit = False
        _grid.CurrentCell = New DataGridCell(1, 2)
        Assert.False(_position.ComboBox.Visible)
        _form.Close()
    End Sub

End Class

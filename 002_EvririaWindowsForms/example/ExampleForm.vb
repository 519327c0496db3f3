Imports System.ComponentModel
Imports System.Collections.Specialized
Imports GenesisIT.ComponentModel

''' <summary>
''' Shows the part's stand-alone controls at work: a ruler whose tracker position shows in the
''' title bar, a masked TextBoxEx, a grid laid out by DataGridViewHelper whose column headers open
''' the AdvancedSearchForm on the column's values, and parts painted by ThemeControlPaint. Given a
''' file name, it saves a picture of itself there and closes.
''' </summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' Row type for the grid; its attributes travel with the property descriptors handed to
    ''' DataGridViewHelper.ConfigureColumns.
    ''' </summary>
    Public Class Purlin
        <DisplayIndex(0), Frozen(True)> Public Property Mark As String
        <CellStyle(DataGridViewContentAlignment.MiddleRight, "N1")> Public Property Span_m As Decimal
        <[ReadOnly](True)> Public Property Weight_kg As Decimal
        Public Property Sleeved As Boolean
    End Class

    ''' <summary>
    ''' Docked at the top and 30 pixels high, so the other controls start at y 40.
    ''' </summary>
    Private WithEvents _ruler As New Ruler With {.Dock = DockStyle.Top, .Height = 30, .MaxValue = 12}
    Private ReadOnly _code As New TextBoxEx With {.InputMask = "99-9", .validExpression = "^\d\d-\d$", .Location = New Point(10, 40)}
    Private ReadOnly _search As New Label With {.Location = New Point(120, 43), .AutoSize = True, .Text = "Click a column header to search it."}
    ''' <summary>
    ''' Automatic columns are off, so the grid shows only the columns that ConfigureColumns adds.
    ''' </summary>
    Private WithEvents _grid As New DataGridView With {.Name = "purlins", .Location = New Point(10, 70), .Size = New Size(460, 130), .AutoGenerateColumns = False}
    Private WithEvents _themed As New Panel With {.Location = New Point(10, 210), .Size = New Size(460, 30)}
    Private ReadOnly _purlins As New List(Of Purlin)

    Public Sub New()
        Me.Text = "Evriria.Windows.Forms example"
        Me.ClientSize = New Size(480, 250)
        Me.Controls.AddRange(New Control() {_code, _search, _grid, _themed, _ruler})
        For Each mark As String In New String() {"P1", "P2", "P3", "P4"}
            ' Count is read before each Add, so P1 to P4 get spans 6, 7.5, 9 and 10.5, weights 40,
            ' 47, 54 and 61, and Sleeved True, False, True, False.
            _purlins.Add(New Purlin With {.Mark = mark, .Span_m = 6 + _purlins.Count * 1.5D, .Weight_kg = 40 + _purlins.Count * 7, .Sleeved = _purlins.Count Mod 2 = 0})
        Next
        ' The SortedDictionary hands the descriptors over in property-name order, not in
        ' declaration order.
        Dim properties As New SortedDictionary(Of String, PropertyDescriptor)
        For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(Purlin))
            properties.Add(pd.Name, pd)
        Next
        DataGridViewHelper.ConfigureColumns(_grid, properties, Nothing, Me.Name, Nothing, Nothing)
        _grid.DataSource = New BindingSource(_purlins, Nothing)
        _ruler.MouseTracking = True
    End Sub

    Private Sub _ruler_TrackerMove(ByVal sender As Object, ByVal e As TrackerEventArgs) Handles _ruler.TrackerMove
        Me.Text = String.Format("Tracker at {0}", e.TrackerPosition)
    End Sub

    Private Sub _grid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles _grid.ColumnHeaderMouseClick
        Dim column As DataGridViewColumn = _grid.Columns(e.ColumnIndex)
        ' Each distinct value is kept once, in the order the rows show it; the Contains check is
        ' needed because adding an existing key throws.
        Dim values As New OrderedDictionary()
        For Each row As DataGridViewRow In _grid.Rows
            ' Values are taken as the grid formats them, not as the raw property values.
            Dim value As String = CStr(row.Cells(e.ColumnIndex).FormattedValue)
            If Not values.Contains(value) Then values.Add(value, Nothing)
        Next
        Using search As New AdvancedSearchForm With {.FilterColumn = column, .FilterList = values}
            ' The label changes only on OK; the Using block disposes the dialog either way.
            If search.ShowDialog(Me) = DialogResult.OK Then _search.Text = search.GetFilterCriteria()
        End Using
    End Sub

    Private Sub _themed_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _themed.Paint
        ' The three parts sit side by side in the 460 by 30 panel, at x 0, 160 and 270, each 24
        ' pixels high.
        ThemeControlPaint.DrawEdit(_themed, e.Graphics, New Rectangle(0, 0, 150, 24), ThemeEditState.ETS_FOCUSED, "Edit", New Rectangle(0, 0, 150, 24))
        ThemeControlPaint.DrawButton(_themed, e.Graphics, New Rectangle(160, 0, 100, 24), ThemeButtonState.PBS_NORMAL, New Rectangle(160, 0, 100, 24))
        ThemeControlPaint.DrawScrollButton(_themed, e.Graphics, New Rectangle(270, 0, 24, 24), ScrollButton.Down, ButtonState.Normal, New Rectangle(270, 0, 24, 24))
    End Sub

    Public Shared Sub Main(ByVal args As String())
        Dim form As New ExampleForm()
        ' With no arguments the form runs as a normal window; otherwise args(0) is the PNG file to
        ' write.
        If args.Length = 0 Then
            Application.Run(form)
        Else
            form.Show()
            form.Refresh()
            ' Show, Refresh and DoEvents get the form painted first, because CopyFromScreen copies
            ' whatever pixels are at that place on the screen.
            Application.DoEvents()
            Using picture As New Bitmap(form.ClientSize.Width, form.ClientSize.Height)
                Using g As Graphics = Graphics.FromImage(picture)
                    ' PointToScreen gives the client area's top-left in screen coordinates, so the
                    ' picture leaves out the title bar and border.
                    g.CopyFromScreen(form.PointToScreen(Point.Empty), Point.Empty, form.ClientSize)
                End Using
                picture.Save(args(0), Imaging.ImageFormat.Png)
            End Using
            ' Application.Run is never called on this path, so Main returns once the file is
            ' saved.
            form.Close()
        End If
    End Sub

End Class

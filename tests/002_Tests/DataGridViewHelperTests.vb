Imports System.ComponentModel
Imports GenesisIT.ComponentModel

''' <summary>
''' A DataGridView laid out from a class's properties and the attributes on them.
''' </summary>
Public Class DataGridViewHelperTests

    ''' <summary>
    ''' The Description texts, not the member names, become the combo box's display keys (see the
    ''' Paint check).
    ''' </summary>
    Public Enum Finish
        <Description("Hot-dip galvanised")> Galvanised
        <Description("Painted")> Painted
    End Enum

    Public Class Purlin
        <DisplayIndex(1)> Public Property Mark As String
        <DisplayIndex(0), Frozen(True)> Public Property Number As Integer
        Public Property Laid As Date
        Public Property Paint As Finish
        Public Property Pinned As Boolean
        ''' <summary>
        ''' The User passed in has this permission set to Hidden, so no Price column is created at
        ''' all.
        ''' </summary>
        <PermissionProperty("PricePermission")> Public Property Price As Decimal
        ''' <summary>
        ''' The HideOnGrid name matches the grid's Name, so the column is still created but made
        ''' invisible.
        ''' </summary>
        <HideOnGrid("purlins"), MaxLength(20)> Public Property Remarks As String
        ''' <summary>
        ''' Browsable(False) keeps Tag out of the columns.
        ''' </summary>
        <Browsable(False)> Public Property Tag As String
        <[ReadOnly](True), CellStyle(DataGridViewContentAlignment.MiddleRight, "N2")> Public Property Weight As Decimal
    End Class

    Public Class User
        ''' <summary>
        ''' The default is Hidden, which is the case the test relies on to drop Price.
        ''' </summary>
        Public Property PricePermission As DataGridViewHelper.PermissionTypes = DataGridViewHelper.PermissionTypes.Hidden
    End Class

    <Fact>
    Public Sub LaysOutColumnsFromPropertiesAndTheirAttributes()
        ' A SortedDictionary orders the properties by name, which is why the columns come out in
        ' alphabetical order whatever their DisplayIndex.
        Dim properties As New SortedDictionary(Of String, PropertyDescriptor)
        For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(Purlin))
            properties.Add(pd.Name, pd)
        Next
        Dim grid As New DataGridView With {.Name = "purlins"}
        DataGridViewHelper.ConfigureColumns(grid, properties, Nothing, "form", New User(), Nothing)
        Dim columns As DataGridViewColumnCollection = grid.Columns

        Assert.Equal(New String() {"Laid", "Mark", "Number", "Paint", "Pinned", "Remarks", "Weight"}, columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name).ToArray())
        ' The display order is not checked: Mono's DataGridView puts a column given DisplayIndex k
        ' after the one already at k whenever that one stands earlier in Columns.
        Assert.True(columns("Number").Frozen)
        Assert.False(columns("Mark").Frozen)
        Assert.False(columns("Remarks").Visible)
        Assert.Equal(20, CType(columns("Remarks"), DataGridViewTextBoxColumn).MaxInputLength)
        Assert.IsType(Of DataGridViewCheckBoxColumn)(columns("Pinned"))
        Assert.IsType(Of DataGridViewDateTimePickerColumn)(columns("Laid"))
        ' Weight is read-only, and its column gets the Control back color along with the alignment
        ' and format from CellStyle.
        Assert.Equal(SystemColors.Control.ToArgb(), columns("Weight").DefaultCellStyle.BackColor.ToArgb())
        Assert.Equal(DataGridViewContentAlignment.MiddleRight, columns("Weight").DefaultCellStyle.Alignment)
        Assert.Equal("N2", columns("Weight").DefaultCellStyle.Format)
        Dim paint As DataGridViewComboBoxColumn = CType(columns("Paint"), DataGridViewComboBoxColumn)
        Assert.Equal(New String() {"Hot-dip galvanised", "Painted"}, CType(paint.DataSource, BindingSource).Cast(Of KeyValuePair(Of String, Object))().Select(Function(p) p.Key).ToArray())
        ' The Mark column's header is given the auto-filter header cell.
        Assert.IsType(Of DataGridViewAutoFilterColumnHeaderCell)(columns("Mark").HeaderCell)
        Assert.Equal("Mark", columns("Mark").HeaderText)
    End Sub

End Class

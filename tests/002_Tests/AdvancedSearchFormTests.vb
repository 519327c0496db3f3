Imports System.Collections.Specialized

''' <summary>
''' The advanced search dialog of a grid column, given the column's values as the filter list.
''' </summary>
Public Class AdvancedSearchFormTests

    ''' <summary>
    ''' Searches nested controls too and takes the first match; a missing name makes the index into
    ''' the empty result throw.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub BuildsTheSearchOverTheChosenRangeAndRefusesABackwardRange()
        Dim values As New OrderedDictionary()
        ' The "(All)" and "(Advanced)" entries do not appear in FilterArray, so the choices
        ' offered are only the four names between them.
        For Each value As String In New String() {"(All)", "Alice", "Bob", "Carol", "Dave", "(Advanced)"}
            values.Add(value, Nothing)
        Next
        Dim column As New DataGridViewTextBoxColumn With {.DataPropertyName = "Name", .ValueType = GetType(String)}
        Dim form As New AdvancedSearchForm With {.FilterColumn = column, .FilterList = values}
        form.Show()
        Dim fromBox As ComboBox = Find(Of ComboBox)(form, "FromComboBox")
        Dim toBox As ComboBox = Find(Of ComboBox)(form, "ToComboBox")
        Dim ok As Button = Find(Of Button)(form, "OkDialogButton")
        Assert.Equal(New String() {"Alice", "Bob", "Carol", "Dave"}, form.FilterArray)

        ' From index 3 (Dave) with To index 1 (Bob) is a backward range, so OK leaves DialogResult
        ' at None and the form stays open.
        fromBox.SelectedIndex = 3
        toBox.SelectedIndex = 1
        ok.PerformClick()
        Assert.Equal(DialogResult.None, form.DialogResult)
        Assert.True(form.Visible)

        ' The indices point into FilterArray, so 1 to 2 is Bob to Carol, and both ends are
        ' included.
        fromBox.SelectedIndex = 1
        toBox.SelectedIndex = 2
        Assert.Equal(New String() {"Bob", "Carol"}, form.GetFilterValues())
        ok.PerformClick()
        Assert.Equal(DialogResult.OK, form.DialogResult)
        ' The criteria are built from the column's DataPropertyName, with the string values
        ' quoted.
        Assert.Equal("items[itemIndex].Name >= ""Bob"" && items[itemIndex].Name <= ""Carol""", form.GetFilterCriteria())
    End Sub

End Class

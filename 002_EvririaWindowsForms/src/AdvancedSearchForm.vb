#Region "Imports Statements"
#End Region

#Region "AdvancedSearchForm Class"
Partial Public Class AdvancedSearchForm

#Region "Private Fields"
    ''' <summary>
    ''' Starts False and is set to True only at the end of Load. The combo and date picker change
    ''' handlers check it, so seeding the controls during Load does not rebuild the two lists again
    ''' and again.
    ''' </summary>
    Private _isFormLoaded As Boolean = False
    ''' <summary>
    ''' Load sets this to True when the column's value type is DateTime or Nullable(Of DateTime). It
    ''' chooses between pickers and combos, between the two list rebuild methods, and between the
    ''' two selected-range paths in GetFilterCriteria. Load never sets it back to False, so a True
    ''' set by the caller beforehand stays.
    ''' </summary>
    Private _isDateRange As Boolean = False
    ''' <summary>
    ''' Keys are the display values shown in the combos and lists. A value that is not Nothing is
    ''' the raw value GetFilterCriteria puts into the expression in place of its key. It must be set
    ''' before the form loads, because Load reads it and removes entries from this same dictionary
    ''' instance.
    ''' </summary>
    Private _filterList As Specialized.OrderedDictionary
    ''' <summary>
    ''' Rebuilt by Load from the keys of _filterList, in dictionary order. That order defines combo
    ''' positions, the from/to index range and the order Add All and Remove All restore.
    ''' </summary>
    Private _filterArray As String()
    ''' <summary>
    ''' Written by the OK click. GetFilterCriteria reads these two values only when the Selected
    ''' list is empty.
    ''' </summary>
    Private _fromValue As String
    Private _toValue As String
    ''' <summary>
    ''' Must be set before the form is shown. Load reads its ValueType, and GetFilterCriteria reads
    ''' ValueType and DataPropertyName.
    ''' </summary>
    Private _filterColumn As DataGridViewColumn
#End Region

#Region "Public Properties"
    Public Property IsFormLoaded() As Boolean
        Get
            Return _isFormLoaded
        End Get
        Set(ByVal Value As Boolean)
            _isFormLoaded = Value
        End Set
    End Property

    Public Property IsDateRange() As Boolean
        Get
            Return _isDateRange
        End Get
        Set(ByVal Value As Boolean)
            _isDateRange = Value
        End Set
    End Property

    Public Property FilterList() As Specialized.OrderedDictionary
        Get
            Return _filterList
        End Get
        Set(ByVal Value As Specialized.OrderedDictionary)
            _filterList = Value
        End Set
    End Property

    ''' <summary>
    ''' Load replaces this array with one built from FilterList, so a value assigned before the form
    ''' is shown does not survive loading.
    ''' </summary>
    Public Property FilterArray() As String()
        Get
            Return _filterArray
        End Get
        Set(ByVal Value As String())
            _filterArray = Value
        End Set
    End Property

    Public Property FromValue() As String
        Get
            Return _fromValue
        End Get
        Set(ByVal Value As String)
            _fromValue = Value
        End Set
    End Property

    Public Property ToValue() As String
        Get
            Return _toValue
        End Get
        Set(ByVal Value As String)
            _toValue = Value
        End Set
    End Property

    Public Property FilterColumn() As DataGridViewColumn
        Get
            Return _filterColumn
        End Get
        Set(ByVal Value As DataGridViewColumn)
            _filterColumn = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Copies the Selected list in its current display order. With no items, the bound is -1 and
    ''' the result is a zero-length array.
    ''' </summary>
    Public Function GetFilterValues() As String()
        Dim collection As ListBox.ObjectCollection = SelectedListBox.Items
        Dim filterValues(collection.Count - 1) As String
        collection.CopyTo(filterValues, 0)
        Return filterValues
    End Function

    ''' <summary>
    ''' Returns one of three expression shapes. With nothing selected, it returns a from/to range
    ''' taken from the values the OK click stored. When the selected values have no gaps, it returns
    ''' a range from the smallest to the largest selected value. Otherwise it returns a chain of
    ''' tests over whichever of the two lists is shorter.
    ''' </summary>
    Public Function GetFilterCriteria() As String
        Dim filterCriteria As String = ""
        ' Backslash-escapes any closing bracket in the property name before the name is placed
        ' after "items[itemIndex].".
        Dim filterColumnName As String = _filterColumn.DataPropertyName.Replace("]", "\]")
        Dim selectedCount As Integer
        Dim fromRangeValue As String = _fromValue
        Dim toRangeValue As String = _toValue

        selectedCount = SelectedListBox.Items.Count

        ' These bounds come straight from the OK click. Unlike the branches below, they are not
        ' looked up in _filterList and "(Blanks)" is not mapped to empty text.
        If selectedCount = 0 Then
            'Filter the whole range
            Dim objectToken As String = ""
            Dim quote As String = ""
            Dim filterExpression1 As String
            Dim filterExpression2 As String
            Dim fromFilterValue As String = fromRangeValue
            Dim toFilterValue As String = toRangeValue
            Dim filterDataType As Type = _filterColumn.ValueType

            If filterDataType IsNot Nothing Then

                ' A Nullable(Of T) is unwrapped to T, so Nullable(Of Integer) takes the same
                ' formatting as Integer.
                If filterDataType.Name = "Nullable`1" Then
                    filterDataType = Nullable.GetUnderlyingType(filterDataType)
                End If

                ' String values are wrapped in double quotes, with any inner quote doubled. For
                ' example, a"b becomes "a""b".
                If filterDataType Is GetType(String) Then
                    quote = """"c
                    fromFilterValue = fromFilterValue.Replace(""""c, """"c & """"c)
                    toFilterValue = toFilterValue.Replace(""""c, """"c & """"c)
                ElseIf filterDataType Is GetType(Boolean) Then
                    fromFilterValue = fromFilterValue.Replace("False", "false")
                    fromFilterValue = fromFilterValue.Replace("True", "true")
                    toFilterValue = toFilterValue.Replace("False", "false")
                    toFilterValue = toFilterValue.Replace("True", "true")
                ElseIf filterDataType Is GetType(DateTime) Then
                    fromFilterValue = String.Format("DateTime.Parse(""{0}"")", fromFilterValue)
                    toFilterValue = String.Format("DateTime.Parse(""{0}"")", toFilterValue)
                ElseIf filterDataType.IsEnum Then
                    objectToken = "(string)"
                    quote = """"c
                End If

            End If

            ' Example: for an Integer column Age with bounds 5 and 9, the result is
            ' items[itemIndex].Age >= 5 && items[itemIndex].Age <= 9.
            filterExpression1 = String.Format("{0}items[itemIndex].{1} >= {2}{3}{2}", objectToken, filterColumnName, quote, fromFilterValue)
            filterExpression2 = String.Format("{0}items[itemIndex].{1} <= {2}{3}{2}", objectToken, filterColumnName, quote, toFilterValue)

            filterCriteria = String.Format("{0} && {1}", filterExpression1, filterExpression2)
        Else
            Dim startIndex As Integer
            Dim lastIndex As Integer
            Dim checkCount As Integer = 0

            startIndex = 0
            lastIndex = selectedCount - 1

            ' Every selected item is parsed as a date and sorted, so the first and last elements
            ' are the earliest and latest selected dates.
            If _isDateRange Then
                Dim selectedDates(lastIndex) As DateTime
                Dim i As Integer
                Dim dateValue As String
                Dim startDate, endDate As DateTime

                For i = 0 To lastIndex
                    selectedDates(i) = DateTime.Parse(SelectedListBox.Items(i).ToString)
                Next
                Array.Sort(selectedDates)

                startDate = selectedDates(0)
                endDate = selectedDates(lastIndex)

                ' These culture-formatted short date strings are used as keys into _filterList further down. When no
                ' key matches in that exact form, the formatted string itself becomes the bound.
                fromRangeValue = startDate.ToShortDateString
                toRangeValue = endDate.ToShortDateString

                ' Counts the filter values that parse as dates and fall within the selected span,
                ' inclusive. Example: values 1, 2, 3 and 4 Jan with 1 and 3 Jan selected give a
                ' count of 3, not 2, so the value list branch is used.
                For i = 0 To _filterArray.Count - 1
                    dateValue = _filterArray(i)

                    If IsDate(dateValue) Then
                        Dim dateFilter As DateTime = DateTime.Parse(dateValue)

                        If dateFilter >= startDate AndAlso dateFilter <= endDate Then
                            checkCount += 1
                        End If

                    End If

                Next
            Else
                ' Takes the smallest and largest selected strings after Array.Sort. Every
                ' _filterArray value between them counts. Example: with A, B, C, D and B, D
                ' selected, the count is 3 against 2 selected, so the selection has a gap.
                Dim selectedItems(lastIndex) As String
                SelectedListBox.Items.CopyTo(selectedItems, 0)
                Array.Sort(selectedItems)
                fromRangeValue = selectedItems(0)
                toRangeValue = selectedItems(lastIndex)

                For i As Integer = 0 To _filterArray.Count - 1
                    Dim textValue As String = _filterArray(i)

                    If textValue >= fromRangeValue AndAlso textValue <= toRangeValue Then
                        checkCount += 1
                    End If

                Next
            End If

            ' Equal counts mean the selection is exactly the span between its ends, so two
            ' comparisons can replace one test per value.
            If checkCount = selectedCount Then
                'Filter the whole range

                If _filterList(fromRangeValue) IsNot Nothing Then
                    fromRangeValue = CStr(_filterList(fromRangeValue))
                End If

                ' "(Blanks)" is a display key only and is compared as empty text.
                If fromRangeValue = "(Blanks)" Then
                    fromRangeValue = ""
                End If

                If _filterList(toRangeValue) IsNot Nothing Then
                    toRangeValue = CStr(_filterList(toRangeValue))
                End If

                If toRangeValue = "(Blanks)" Then
                    toRangeValue = ""
                End If

                Dim objectToken As String = ""
                Dim quote As String = ""
                Dim filterExpression1 As String
                Dim filterExpression2 As String
                Dim fromFilterValue As String = fromRangeValue
                Dim toFilterValue As String = toRangeValue
                Dim filterDataType As Type = _filterColumn.ValueType

                If filterDataType IsNot Nothing Then

                    If filterDataType.Name = "Nullable`1" Then
                        filterDataType = Nullable.GetUnderlyingType(filterDataType)
                    End If

                    If filterDataType Is GetType(String) Then
                        quote = """"c
                        fromFilterValue = fromFilterValue.Replace(""""c, """"c & """"c)
                        toFilterValue = toFilterValue.Replace(""""c, """"c & """"c)
                    ElseIf filterDataType Is GetType(Boolean) Then
                        fromFilterValue = fromFilterValue.Replace("False", "false")
                        fromFilterValue = fromFilterValue.Replace("True", "true")
                        toFilterValue = toFilterValue.Replace("False", "false")
                        toFilterValue = toFilterValue.Replace("True", "true")
                    ElseIf filterDataType Is GetType(DateTime) Then
                        fromFilterValue = String.Format("DateTime.Parse(""{0}"")", fromFilterValue)
                        toFilterValue = String.Format("DateTime.Parse(""{0}"")", toFilterValue)
                    ElseIf filterDataType.IsEnum Then
                        objectToken = "(string)"
                        quote = """"c
                    End If

                End If

                filterExpression1 = String.Format("{0}items[itemIndex].{1} >= {2}{3}{2}", objectToken, filterColumnName, quote, fromFilterValue)
                filterExpression2 = String.Format("{0}items[itemIndex].{1} <= {2}{3}{2}", objectToken, filterColumnName, quote, toFilterValue)

                filterCriteria = String.Format("{0} && {1}", filterExpression1, filterExpression2)

            Else

                ' The shorter list is chosen: when more values are selected than left available,
                ' excluding the available ones gives fewer terms. On a tie, the include branch
                ' runs.
                If selectedCount > AvailableListBox.Items.Count Then
                    'Exclude values

                    For Each item As String In AvailableListBox.Items
                        Dim filterValue As String = item
                        Dim objectToken As String = ""
                        Dim quote As String = ""
                        Dim filterExpression As String
                        Dim filterDataType As Type

                        ' Swaps the display key for its raw value when the dictionary holds one
                        ' that is not Nothing.
                        If _filterList(filterValue) IsNot Nothing Then
                            filterValue = CStr(_filterList(filterValue))
                        End If

                        If filterValue = "(Blanks)" Then
                            filterValue = ""
                        End If

                        filterDataType = _filterColumn.ValueType

                        If filterDataType IsNot Nothing Then

                            If filterDataType.Name = "Nullable`1" Then
                                filterDataType = Nullable.GetUnderlyingType(filterDataType)
                            End If

                            If filterDataType Is GetType(String) Then
                                quote = """"c
                                filterValue = filterValue.Replace(""""c, """"c & """"c)
                            ElseIf filterDataType Is GetType(Boolean) Then
                                filterValue = filterValue.Replace("False", "false")
                                filterValue = filterValue.Replace("True", "true")
                            ElseIf filterDataType Is GetType(DateTime) Then
                                filterValue = String.Format("DateTime.Parse(""{0}"")", filterValue)
                            ElseIf filterDataType.IsEnum Then
                                objectToken = "(string)"
                                quote = """"c
                            End If

                        End If

                        filterExpression = String.Format("{0}items[itemIndex].{1} != {2}{3}{2}", objectToken, filterColumnName, quote, filterValue)
                        ' Each term is prefixed with " && ". The leading separator is then cut off
                        ' by Substring. Example: "" becomes " && t1 && t2", which becomes "t1 &&
                        ' t2".
                        filterCriteria = String.Format("{0} && {1}", filterCriteria, filterExpression)
                    Next

                    filterCriteria = filterCriteria.Substring(Len(" && "))
                Else
                    'Include values

                    For Each item As String In SelectedListBox.Items
                        Dim filterValue As String = item
                        Dim objectToken As String = ""
                        Dim quote As String = ""
                        Dim filterExpression As String
                        Dim filterDataType As Type

                        ' Swaps the display key for its raw value when the dictionary holds one
                        ' that is not Nothing.
                        If _filterList(filterValue) IsNot Nothing Then
                            filterValue = CStr(_filterList(filterValue))
                        End If

                        If filterValue = "(Blanks)" Then
                            filterValue = ""
                        End If

                        filterDataType = _filterColumn.ValueType

                        If filterDataType IsNot Nothing Then

                            If filterDataType.Name = "Nullable`1" Then
                                filterDataType = Nullable.GetUnderlyingType(filterDataType)
                            End If

                            If filterDataType Is GetType(String) Then
                                quote = """"c
                                filterValue = filterValue.Replace(""""c, """"c & """"c)
                            ElseIf filterDataType Is GetType(Boolean) Then
                                filterValue = filterValue.Replace("False", "false")
                                filterValue = filterValue.Replace("True", "true")
                            ElseIf filterDataType Is GetType(DateTime) Then
                                filterValue = String.Format("DateTime.Parse(""{0}"")", filterValue)
                            ElseIf filterDataType.IsEnum Then
                                objectToken = "(string)"
                                quote = """"c
                            End If

                        End If

                        filterExpression = String.Format("{0}items[itemIndex].{1} == {2}{3}{2}", objectToken, filterColumnName, quote, filterValue)
                        filterCriteria = String.Format("{0} || {1}", filterCriteria, filterExpression)
                    Next
                    ' The OR chain is built the same way and then wrapped in parentheses. Example:
                    ' (items[itemIndex].Name == "B" || items[itemIndex].Name == "D").
                    filterCriteria = String.Format("({0})", filterCriteria.Substring(Len(" || ")))
                End If

            End If
        End If

        Return filterCriteria
    End Function
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Order matters here. Load decides date mode, removes the pseudo entries, builds _filterArray,
    ''' seeds the range controls, and fills the lists once. Only then does it set _isFormLoaded, so
    ''' the change events raised while seeding are ignored.
    ''' </summary>
    Private Sub AdvancedSearchForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim count As Integer

        If _filterColumn.ValueType.Name = "Nullable`1" Then
            If Nullable.GetUnderlyingType(_filterColumn.ValueType) Is GetType(DateTime) Then
                _isDateRange = True
            End If
        ElseIf _filterColumn.ValueType Is GetType(DateTime) Then
            _isDateRange = True
        End If

        FromDateTimePicker.Visible = _isDateRange
        ToDateTimePicker.Visible = _isDateRange
        FromComboBox.Visible = Not _isDateRange
        ToComboBox.Visible = Not _isDateRange

        ' Removing a key that is not present leaves the dictionary unchanged.
        _filterList.Remove("(All)")
        _filterList.Remove("(Advanced)")

        ' For text lists, "(Blanks)" moves to position 0, so it becomes the default From value and
        ' sorts with the range. Its value is reset to Nothing, so GetFilterCriteria keeps the key
        ' and maps it to empty text. Date lists drop it entirely.
        If _filterList.Contains("(Blanks)") Then
            _filterList.Remove("(Blanks)")
            If Not _isDateRange Then
                _filterList.Insert(0, "(Blanks)", Nothing)
            End If
        End If

        _filterList.Remove("(NonBlanks)")
        count = _filterList.Count

        ' With no entries, this makes a zero-length array, and every later loop over it does
        ' nothing.
        ReDim _filterArray(0 To count - 1)
        _filterList.Keys.CopyTo(_filterArray, 0)

        If _isDateRange Then
            ' The pickers take the first and last dictionary values, which are the raw values and
            ' not the keys. This gives the full span only when the entries are in ascending date
            ' order. VB passes each Value property by reference and writes it back after the call.
            Dim fromDate As String = DirectCast(_filterList.Values.Cast(Of Object)().ElementAtOrDefault(0), String)
            DateTime.TryParse(fromDate, FromDateTimePicker.Value)
            Dim toDate As String = DirectCast(_filterList.Values.Cast(Of Object)().ElementAtOrDefault(count - 1), String)
            DateTime.TryParse(toDate, ToDateTimePicker.Value)
            UpdateListsFromDateRange()
        Else

            FromComboBox.Items.Clear()
            FromComboBox.Items.AddRange(_filterArray)

            If count > 0 Then
                FromComboBox.SelectedIndex = 0
            End If

            ToComboBox.Items.Clear()
            ToComboBox.Items.AddRange(_filterArray)
            ' With no entries, the index is -1, which leaves the To combo with no selection.
            ToComboBox.SelectedIndex = count - 1

            ' From is the first entry and To is the last, so every value starts in the Selected
            ' list.
            UpdateListsFromComboBoxRange()
        End If

        _isFormLoaded = True
    End Sub

    ''' <summary>
    ''' An invalid range keeps the dialog open, and the error icon stays set. Only a valid range
    ''' stores the bounds and closes with OK.
    ''' </summary>
    Private Sub OkDialogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkDialogButton.Click
        If Not IsRangeValid() Then
            ToComboBox.Focus()
        Else
            RangeErrorProvider.SetError(ToComboBox, "")

            If _isDateRange Then
                ' The bounds are stored as culture-formatted short dates, without the time of day.
                _fromValue = FromDateTimePicker.Value.ToShortDateString
                _toValue = ToDateTimePicker.Value.ToShortDateString
            Else
                ' Text is used rather than SelectedItem, so a typed value is stored as typed.
                _fromValue = FromComboBox.Text
                _toValue = ToComboBox.Text
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Text mode compares combo positions, not values. Example: From at index 3 and To at index 1
    ''' is invalid, whatever the two strings are.
    ''' </summary>
    Private Function IsRangeValid() As Boolean
        Dim valid As Boolean = True

        If _isDateRange Then
            If FromDateTimePicker.Value > ToDateTimePicker.Value Then
                RangeErrorProvider.SetError(ToDateTimePicker, "The 'To' date must be greater than or equal to the 'From' date")
                valid = False
            End If
        Else
            If FromComboBox.SelectedIndex > ToComboBox.SelectedIndex Then
                RangeErrorProvider.SetError(ToComboBox, "The 'To' value must be greater than or equal to the 'From' value")
                valid = False
            End If
        End If

        Return valid
    End Function

    Private Sub UpdateLabelsAndButtons()
        AvailableLabel.Text = ListHeadingText(AvailableListBox, "Available")
        SelectedLabel.Text = ListHeadingText(SelectedListBox, "Selected")
        UpdateAddButtons()
        UpdateRemoveButtons()
    End Sub

    ''' <summary>
    ''' The denominator is always the total number of filter values, whichever list is measured.
    ''' Example: 5 of 12 gives "Available (5/12) :".
    ''' </summary>
    Private Function ListHeadingText(ByVal listBox As ListBox, ByVal headingText As String) As String
        Dim availableValueCount As Integer = _filterArray.Count
        Dim selectedValueCount As Integer = listBox.Items.Count

        If availableValueCount = 0 Then
            Return String.Format("{0} (None) :", headingText)
        Else
            Return String.Format("{0} ({1}/{2}) :", headingText, selectedValueCount, availableValueCount)
        End If
    End Function

    ''' <summary>
    ''' Add All counts every available item, while Add counts only the highlighted ones. Each button
    ''' is disabled at zero.
    ''' </summary>
    Private Sub UpdateAddButtons()
        Dim canAdd As Integer

        canAdd = AvailableListBox.Items.Count
        AddAllButton.Text = String.Format("A&dd All ({0}) >>", canAdd)
        AddAllButton.Enabled = canAdd > 0

        canAdd = AvailableListBox.SelectedItems.Count
        AddButton.Text = String.Format("&Add ({0}) >", canAdd)
        AddButton.Enabled = canAdd > 0
    End Sub

    Private Sub UpdateRemoveButtons()
        Dim canRemove As Integer

        canRemove = SelectedListBox.Items.Count
        RemoveAllButton.Text = String.Format("<< R&emove All ({0})", canRemove)
        RemoveAllButton.Enabled = canRemove > 0

        canRemove = SelectedListBox.SelectedItems.Count
        RemoveButton.Text = String.Format("< &Remove ({0})", canRemove)
        RemoveButton.Enabled = canRemove > 0
    End Sub

    ''' <summary>
    ''' Both lists are cleared first. If either combo text matches no value, both stay empty.
    ''' Otherwise each value goes by position: indices from fromIndex to toIndex go to Selected, in
    ''' _filterArray order. Example: with A to E, From B and To D, Selected holds B, C, D and
    ''' Available holds A, E. If From comes after To, every value stays available.
    ''' </summary>
    Private Sub UpdateListsFromComboBoxRange()
        AvailableListBox.Items.Clear()
        SelectedListBox.Items.Clear()

        Dim fromIndex As Integer = FindIndexOf(FromComboBox.Text)
        Dim toIndex As Integer = FindIndexOf(ToComboBox.Text)

        If fromIndex >= 0 AndAlso toIndex >= 0 Then
            Dim lastIndex As Integer = _filterArray.Count - 1

            If fromIndex = 0 AndAlso toIndex = lastIndex Then
                SelectedListBox.Items.AddRange(_filterArray)
            Else
                Dim i As Integer

                For i = 0 To lastIndex
                    If i < fromIndex OrElse i > toIndex Then
                        AvailableListBox.Items.Add(_filterArray(i))
                    Else
                        SelectedListBox.Items.Add(_filterArray(i))
                    End If
                Next
            End If

        End If

        UpdateLabelsAndButtons()
    End Sub

    ''' <summary>
    ''' Values inside the picker span, inclusive, go to Selected. Values that do not parse as dates
    ''' go into neither list.
    ''' </summary>
    Private Sub UpdateListsFromDateRange()
        Dim lastIndex As Integer
        Dim fromDate, toDate, selectedDate As DateTime
        Dim i As Integer
        Dim dateValue As String

        AvailableListBox.Items.Clear()
        SelectedListBox.Items.Clear()

        fromDate = FromDateTimePicker.Value
        toDate = ToDateTimePicker.Value
        lastIndex = _filterArray.Count - 1

        For i = 0 To lastIndex
            dateValue = _filterArray(i)

            If IsDate(dateValue) Then
                selectedDate = DateTime.Parse(dateValue)

                If selectedDate < fromDate OrElse selectedDate > toDate Then
                    AvailableListBox.Items.Add(_filterArray(i))
                Else
                    SelectedListBox.Items.Add(_filterArray(i))
                End If

            End If

        Next

        UpdateLabelsAndButtons()
    End Sub

    ''' <summary>
    ''' Searches a sorted copy because BinarySearch needs sorted input. The exact comparer is tried
    ''' first, then a case-insensitive one, and the match is mapped back to its position in
    ''' _filterArray. Example: typing "bob" against Alice, Bob finds "Bob" and returns 1. When
    ''' nothing matches, the result is negative.
    ''' </summary>
    Private Function FindIndexOf(ByVal value As Object) As Integer
        Dim lastIndex As Integer = _filterArray.Count - 1
        Dim tempArray(0 To lastIndex) As String
        Dim index As Integer

        _filterArray.CopyTo(tempArray, 0)
        Array.Sort(tempArray)
        index = Array.BinarySearch(tempArray, value)

        If index < 0 Then
            index = Array.BinarySearch(tempArray, value, New System.Collections.CaseInsensitiveComparer)
        End If

        If index >= 0 Then
            index = Array.IndexOf(_filterArray, tempArray(index))
        End If

        Return index
    End Function

    ''' <summary>
    ''' Several events fire for one combo change. Each one rebuilds the lists from the current combo
    ''' texts once loading is complete.
    ''' </summary>
    Private Sub ComboBox_SelectedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromComboBox.SelectedIndexChanged, FromComboBox.SelectedIndexChanged, FromComboBox.SelectedValueChanged, FromComboBox.TextChanged, ToComboBox.SelectedIndexChanged, ToComboBox.SelectedValueChanged, ToComboBox.TextChanged
        If _isFormLoaded Then
            UpdateListsFromComboBoxRange()
        End If
    End Sub

    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromDateTimePicker.ValueChanged, ToDateTimePicker.ValueChanged
        If _isFormLoaded Then
            UpdateListsFromDateRange()
        End If
    End Sub

    ''' <summary>
    ''' A change of highlight only changes the Add counts. List contents stay as they are.
    ''' </summary>
    Private Sub AvailableListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AvailableListBox.SelectedIndexChanged
        UpdateAddButtons()
    End Sub

    Private Sub SelectedListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedListBox.SelectedIndexChanged
        UpdateRemoveButtons()
    End Sub
#End Region

#Region "Button Event Handlers"
    ''' <summary>
    ''' The highlighted strings are copied first, because removing items changes SelectedItems. The
    ''' whole Selected list is then re-sorted with Array.Sort, so it no longer follows _filterArray
    ''' order. Each moved item is removed from Available by first match and highlighted in Selected.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim selectedItems(0 To AvailableListBox.SelectedItems.Count - 1) As String
        AvailableListBox.SelectedItems.CopyTo(selectedItems, 0)
        AvailableListBox.SuspendLayout()
        SelectedListBox.SuspendLayout()
        With SelectedListBox.Items
            .AddRange(selectedItems)
            Dim sortedItems(0 To .Count - 1) As String
            .CopyTo(sortedItems, 0)
            Array.Sort(sortedItems)
            .Clear()
            .AddRange(sortedItems)
        End With
        For Each item As Object In selectedItems
            AvailableListBox.Items.Remove(item)
            SelectedListBox.SelectedItems.Add(item)
        Next
        SelectedListBox.ResumeLayout()
        AvailableListBox.ResumeLayout()
        UpdateLabelsAndButtons()
    End Sub

    ''' <summary>
    ''' The lists are rebuilt from _filterArray instead of moving items, which restores the original
    ''' order.
    ''' </summary>
    Private Sub AddAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAllButton.Click
        AvailableListBox.Items.Clear()
        SelectedListBox.Items.Clear()
        SelectedListBox.Items.AddRange(_filterArray)
        UpdateLabelsAndButtons()
    End Sub

    ''' <summary>
    ''' Mirrors AddButton_Click in the other direction. Available is re-sorted and the returned
    ''' items stay highlighted there.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim selectedItems(0 To SelectedListBox.SelectedItems.Count - 1) As String
        SelectedListBox.SelectedItems.CopyTo(selectedItems, 0)
        AvailableListBox.SuspendLayout()
        SelectedListBox.SuspendLayout()
        With AvailableListBox.Items
            .AddRange(selectedItems)
            Dim sortedItems(0 To .Count - 1) As String
            .CopyTo(sortedItems, 0)
            Array.Sort(sortedItems)
            .Clear()
            .AddRange(sortedItems)
        End With
        For Each item As Object In selectedItems
            SelectedListBox.Items.Remove(item)
            AvailableListBox.SelectedItems.Add(item)
        Next
        SelectedListBox.ResumeLayout()
        AvailableListBox.ResumeLayout()
        UpdateLabelsAndButtons()
    End Sub

    ''' <summary>
    ''' The lists are rebuilt from _filterArray, so every value returns to Available in its original
    ''' order.
    ''' </summary>
    Private Sub RemoveAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        AvailableListBox.Items.Clear()
        SelectedListBox.Items.Clear()
        AvailableListBox.Items.AddRange(_filterArray)
        UpdateLabelsAndButtons()
    End Sub
#End Region

End Class
#End Region

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports GenesisIT.ComponentModel

Public Class DataGridViewHelper
	''' <summary>
	''' Values a user object can return for a property guarded by PermissionPropertyAttribute;
	''' Hidden drops the column entirely, Viewer makes it read-only and Editor keeps the
	''' attribute-driven behaviour.
	''' </summary>
	Public Enum PermissionTypes
		<Description("Viewer")> Viewer = 0
		<Description("Editor")> Editor = 1
		<Description("Hidden")> Hidden = 2
	End Enum

	''' <summary>
	''' Builds one column per browsable property that the user may see, then applies display
	''' order, frozen state, saved user settings and filter headers in that order. Each later
	''' step overrides the earlier one, so saved settings beat attribute defaults.
	''' </summary>
	Public Shared Sub ConfigureColumns(ByVal dgv As DataGridView, ByVal propertyDictionary As SortedDictionary(Of String, PropertyDescriptor), ByVal theSettings As System.Configuration.ApplicationSettingsBase, ByVal formName As String, currentUser As Object, dataGridViewComboBoxColumnDataSource As DataGridViewComboBoxColumnDataSourceHandler)
		Dim dgvcc = dgv.Columns

		' SortedDictionary values come out in key order, so columns are added in key order
		' before ConfigureColumnDisplayIndexes reorders them.
		For Each pd In propertyDictionary.Values
			If pd.IsBrowsable Then
				' --------------------------------------------------------------------------
				' set some vars
				' --------------------------------------------------------------------------
				Dim propertyName = pd.Name
				Dim propertyType = pd.PropertyType
				' Nullable types are unwrapped so a Nullable(Of Boolean) gets a check box and
				' a Nullable(Of DateTime) gets a date picker, just like the plain types.
				If propertyType.Name = "Nullable`1" Then
					propertyType = Nullable.GetUnderlyingType(propertyType)
				End If

				' get currentUser permission for this property
				Dim permission As PermissionTypes = PermissionTypes.Editor
				' With no user, or no PermissionPropertyAttribute on the property, permission
				' stays Editor.
				If currentUser IsNot Nothing Then
					Dim att = pd.Attributes(GetType(PermissionPropertyAttribute))
					If att IsNot Nothing Then
						Dim permissionProperty = (CType(att, PermissionPropertyAttribute)).PermissionProperty
						Dim currentUserType = currentUser.GetType()
						' The attribute names a property on the user's own type, and that
						' property's value is read through reflection as the permission for
						' this column.
						permission = DirectCast(currentUserType.GetProperty(permissionProperty).GetValue(currentUser, Nothing), PermissionTypes)
					End If
				End If

				' --------------------------------------------------------------------------
				' add the dummy columns - these are based on the master propertylist
				' --------------------------------------------------------------------------
				If permission <> PermissionTypes.Hidden Then
					Dim isReadOnlyColumn As Boolean = False
					' Viewer forces read-only whatever the ReadOnlyAttribute says; only an
					' Editor honours the attribute.
					If permission = PermissionTypes.Viewer Then
						isReadOnlyColumn = True
					Else
						Dim att = pd.Attributes(GetType(System.ComponentModel.ReadOnlyAttribute))
						If att IsNot Nothing Then
							isReadOnlyColumn = (CType(att, System.ComponentModel.ReadOnlyAttribute)).IsReadOnly
						End If
					End If

					' default cell type
					Dim cellTypeName = ""
					Dim att2 = pd.Attributes(GetType(CellTypeNameAttribute))
					' Without a CellTypeNameAttribute the cell type is inferred from the
					' unwrapped property type; numeric and other types leave the name empty
					' and fall to the plain column below.
					If att2 Is Nothing Then
						If propertyType.IsEnum Then
							cellTypeName = "DataGridViewComboBoxColumn"
						Else
							Select Case propertyType.Name
								Case "Boolean"
									cellTypeName = "DataGridViewCheckBoxColumn"
								Case "String"
									cellTypeName = "DataGridViewTextBoxColumn"
								Case "DateTime"
									cellTypeName = "DataGridViewDateTimePickerColumn"
								Case "Byte[]"
									cellTypeName = "DataGridViewImageColumn"
								Case Else
									' leave empty
							End Select
						End If
					Else
						' An explicit attribute wins even over an enum type; a name that
						' matches no case below also ends up as a plain column.
						cellTypeName = (CType(att2, CellTypeNameAttribute)).CellTypeName
					End If
					Select Case cellTypeName
						Case "DataGridViewCheckBoxColumn"
							Dim gridViewColumn As New DataGridViewCheckBoxColumn()
							gridViewColumn.Name = propertyName
							gridViewColumn.HeaderText = pd.DisplayName
							dgvcc.Add(gridViewColumn)

						Case "DataGridViewComboBoxColumn"
							Dim gridViewColumn As New DataGridViewComboBoxColumn()
							gridViewColumn.Name = propertyName
							gridViewColumn.HeaderText = pd.DisplayName

							' For enums each member is keyed by its description, so two
							' members with the same description make the dictionary Add throw.
							If propertyType.IsEnum Then
								Dim dctDataSource = New Dictionary(Of String, Object)()
								For Each value As Object In [Enum].GetValues(propertyType)
									dctDataSource.Add(DirectCast(value, [Enum]).GetDescription(), value)
								Next
								' The BindingSource over the dictionary yields KeyValuePair
								' items, so "Key" shows the description and "Value" stores the
								' enum value itself.
								gridViewColumn.DisplayMember = "Key"
								gridViewColumn.ValueMember = "Value"
								gridViewColumn.DataSource = New BindingSource(dctDataSource, Nothing)
							Else
								' Non-enum combo columns get whatever the caller's handler
								' returns for this grid and property; with no handler the
								' column has no data source.
								If dataGridViewComboBoxColumnDataSource IsNot Nothing Then
									gridViewColumn.DataSource = dataGridViewComboBoxColumnDataSource(dgv.Name, propertyName)
								End If
							End If

							' A read-only combo shows no drop-down button, so it looks like
							' plain text.
							If isReadOnlyColumn Then
								gridViewColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
							End If
							dgvcc.Add(gridViewColumn)

						Case "DataGridViewDateTimePickerColumn"
							Dim gridViewColumn As New DataGridViewDateTimePickerColumn()
							gridViewColumn.Name = propertyName
							gridViewColumn.HeaderText = pd.DisplayName
							dgvcc.Add(gridViewColumn)

						Case "DataGridViewImageColumn"
							Dim gridViewColumn As New DataGridViewImageColumn()
							gridViewColumn.Name = propertyName
							gridViewColumn.HeaderText = pd.DisplayName
							gridViewColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
							dgvcc.Add(gridViewColumn)

						Case "DataGridViewTextBoxColumn"
							Dim gridViewColumn As New DataGridViewTextBoxColumn()
							gridViewColumn.Name = propertyName
							gridViewColumn.HeaderText = pd.DisplayName
							' set maxlength
							Dim att3 = pd.Attributes(GetType(MaxLengthAttribute))
							If att3 IsNot Nothing Then
								' MaxLengthAttribute limits how many characters can be typed
								' into the cell.
								gridViewColumn.MaxInputLength = (CType(att3, MaxLengthAttribute)).MaxLength
							End If
							dgvcc.Add(gridViewColumn)

						Case Else
							' Case Else: the name/header overload of Add creates a plain text
							' box column.
							dgvcc.Add(propertyName, pd.DisplayName)
					End Select

					' --------------------------------------------------------------------------
					' set other column properties that should be set here, so the settings manager
					' can use them immediately
					' --------------------------------------------------------------------------
					dgvcc(propertyName).DataPropertyName = propertyName

					' Only alignment and format are copied from the attribute's style; other
					' style values such as colours are left to the BackColor step below.
					Dim style As DataGridViewCellStyle
					Dim att4 = pd.Attributes(GetType(CellStyleAttribute))
					If att4 IsNot Nothing Then
						style = (CType(att4, CellStyleAttribute)).CellStyle
						Dim cellStyle = dgvcc(propertyName).DefaultCellStyle
						cellStyle.Alignment = style.Alignment
						cellStyle.Format = style.Format
						cellStyle = Nothing
					End If
					' set the Visible property - including hidden on grid attribute
					' do this here, so if it's set here (which means from code, ie. hard set), it won't get overwritten by the Mysettings
					dgvcc(propertyName).Visible = GetColumnVisibleDefault(pd, dgv)

					' --------------------------------------------------------------------------
					' set the style after - after column creation
					' --------------------------------------------------------------------------
					Dim att5 = pd.Attributes(GetType(BackColorAttribute))
					' An explicit BackColor attribute wins and leaves the fore colour
					' untouched; otherwise read-only columns get the control colour with black
					' text, so they stand out from editable ones.
					If att5 IsNot Nothing Then
						dgvcc(propertyName).DefaultCellStyle.BackColor = (CType(att5, BackColorAttribute)).BackColor
					Else
						If isReadOnlyColumn Then
							dgvcc(propertyName).DefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.Control)
							dgvcc(propertyName).DefaultCellStyle.ForeColor = Color.Black
						End If
					End If
				End If
			End If
		Next

		' --------------------------------------------------------------------------
		' set the column Display order based on the masterpropertylist - before I call the settings
		' --------------------------------------------------------------------------
		Dim properties = New PropertyDescriptorCollection(propertyDictionary.Values.ToArray(), True)
		' The dictionary also holds non-browsable properties, but
		' ConfigureColumnDisplayIndexes skips them, so only the columns just created are
		' reordered.
		ConfigureColumnDisplayIndexes(dgvcc, properties)

		' --------------------------------------------------------------------------
		' now set frozen
		' --------------------------------------------------------------------------
		For Each pd In propertyDictionary.Values
			' Frozen is set only after the display order is fixed, because in a DataGridView
			' freezing a column also freezes every column to its left by display index.
			If pd.IsBrowsable Then
				Dim propertyName = pd.Name

				' frozen
				Dim att4 = pd.Attributes(GetType(FrozenAttribute))
				If att4 IsNot Nothing AndAlso dgvcc.Contains(propertyName) Then
					dgvcc(propertyName).Frozen = (CType(att4, FrozenAttribute)).Frozen
				End If
			End If
		Next

		' set the settings manager
		If theSettings IsNot Nothing Then
			' Saved widths, order and visibility are applied last so they override the
			' attribute defaults set above.
			GetMyDataGridViewSettings(dgv, theSettings, formName)
		End If

		' --------------------------------------------------------------------------
		' setup the autofilter header handler - this is done after the settings manager
		' --------------------------------------------------------------------------
		ConfigureAutoFilterColumnHeaders(dgv)
	End Sub


	''' <summary>
	''' Wraps each column's existing header cell in an autofilter header cell. It covers every
	''' column in the grid, including any added outside ConfigureColumns.
	''' </summary>
	Public Shared Sub ConfigureAutoFilterColumnHeaders(dgv As DataGridView)
		For Each column As DataGridViewColumn In dgv.Columns
			Dim filterHeader As DataGridViewColumnHeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
			column.HeaderCell = filterHeader
		Next

	End Sub

	''' <summary>
	''' Called once per non-enum combo column with the grid's Name and the property name; the
	''' returned object becomes that column's DataSource.
	''' </summary>
	Public Delegate Function DataGridViewComboBoxColumnDataSourceHandler(ByVal dataGridViewName As String, propertyName As String) As Object

	''' <summary>
	''' Restores column order, widths and visibility stored as "ColumnName|value" strings under
	''' the grid's name plus ColumnOrders, ColumnWidths or ColumnVisibles. SettingsKey is set to
	''' the form name first, so grids with the same name on different forms keep separate
	''' settings.
	''' </summary>
	Public Shared Sub GetMyDataGridViewSettings(dgv As DataGridView, ByVal theSettings As System.Configuration.ApplicationSettingsBase, formName As String)
		' hook up the settings object
		theSettings.SettingsKey = formName

		' now begin
		Dim dgvName = dgv.Name
		Dim dgvcc = dgv.Columns
		' The grid's DataSource must be a BindingSource, because the property list used for
		' defaults comes from its CurrencyManager.
		Dim currencyManager As CurrencyManager = CType(dgv.DataSource, BindingSource).CurrencyManager
		Dim properties As PropertyDescriptorCollection = currencyManager.GetItemProperties()

		' first set the Display order based on the masterpropertylist - before I call the settings
		ConfigureColumnDisplayIndexes(dgvcc, properties)

		' now set the others
		Dim theColumnDisplayIndexes = TryCast(theSettings.Item(dgvName & "ColumnOrders"), System.Collections.Specialized.StringCollection)
		' When no order has been saved, the attribute order set just above stays in place.
		If theColumnDisplayIndexes IsNot Nothing Then
			For Each item In theColumnDisplayIndexes
				Dim s = item.Split("|"c)
				' Looking up a column by a name not in the grid returns Nothing, so saved
				' entries for columns that no longer exist are skipped.
				Dim column As DataGridViewColumn = dgvcc(s(0))
				If column IsNot Nothing Then
					Dim displayIndex As Integer = CInt(s(1))
					Dim count = dgvcc.Count
					' A saved index past the end is clamped: with 5 columns, "Amount|7" puts
					' Amount at index 4.
					If displayIndex < count Then
						column.DisplayIndex = displayIndex
					Else
						column.DisplayIndex = count - 1
					End If
				End If
			Next
		End If

		Dim theColumnWidths = TryCast(theSettings.Item(dgvName & "ColumnWidths"), System.Collections.Specialized.StringCollection)
		' Widths are restored as saved, with no range check; columns without a saved entry
		' keep their current width.
		If theColumnWidths IsNot Nothing Then
			For Each item In theColumnWidths
				Dim s = item.Split("|"c)
				Dim column As DataGridViewColumn = dgvcc(s(0))
				If column IsNot Nothing Then
					column.Width = CInt(s(1))
				End If
			Next
		End If

		' next set column visibile
		For Each column As DataGridViewColumn In dgvcc
			' Visibility is first reset to the attribute default, so a column with no saved
			' entry still ends up with the right visibility.
			Dim pd = properties(column.Name)
			If pd IsNot Nothing Then
				' set visibility
				column.Visible = GetColumnVisibleDefault(pd, dgv)
			End If
		Next

		Dim theColumnVisibles = TryCast(theSettings.Item(dgvName & "ColumnVisibles"), System.Collections.Specialized.StringCollection)
		If theColumnVisibles IsNot Nothing Then
			For Each item In theColumnVisibles
				Dim s = item.Split("|"c)
				Dim column As DataGridViewColumn = dgvcc(s(0))
				If column IsNot Nothing Then
					' Entries were written by Boolean.ToString, so CBool reads back "True" or
					' "False".
					Dim visible As Boolean = CBool(s(1))

					' if set visible, ensure it's visible on the grid
					If visible = True AndAlso properties(column.Name) IsNot Nothing Then
						Dim pd = properties(column.Name)
						' First do this. The user may have forcibly set this column visible, but if it cannot be shown on the grid, it should remain hidden
						If pd.IsBrowsable = False Then
							visible = False
						Else
							' check for hide on grid
							Dim att = pd.Attributes(GetType(HideOnGridAttribute))
							If att IsNot Nothing Then
								If (CType(att, HideOnGridAttribute)).IsVisibleOn(dgv) = False Then
									visible = False
								End If
							End If
						End If
					End If
					column.Visible = visible
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Writes the grid's current order, widths and visibility into the three string collections
	''' under the form's settings key. It only changes the in-memory settings; nothing here
	''' calls Save, so the caller must persist them.
	''' </summary>
	Public Shared Sub SetMyDataGridViewSettings(dgv As DataGridView, ByVal theSettings As System.Configuration.ApplicationSettingsBase, formName As String)
		' hook up the settings object
		theSettings.SettingsKey = formName

		Dim dgvName = dgv.Name

		' now begin
		' set the column orders
		Dim theColumnDisplayIndexes = TryCast(theSettings.Item(dgvName & "ColumnOrders"), System.Collections.Specialized.StringCollection)
		' A missing collection is created and stored before it is filled; an existing one is
		' cleared, so columns that no longer exist drop out.
		If theColumnDisplayIndexes Is Nothing Then
			theSettings.Item(dgvName & "ColumnOrders") = New System.Collections.Specialized.StringCollection()
			theColumnDisplayIndexes = CType(theSettings.Item(dgvName & "ColumnOrders"), System.Collections.Specialized.StringCollection)
		Else
			theColumnDisplayIndexes.Clear()
		End If

		' set the column widths
		Dim theColumnWidths = TryCast(theSettings.Item(dgvName & "ColumnWidths"), System.Collections.Specialized.StringCollection)
		If theColumnWidths Is Nothing Then
			theSettings.Item(dgvName & "ColumnWidths") = New System.Collections.Specialized.StringCollection()
			theColumnWidths = CType(theSettings.Item(dgvName & "ColumnWidths"), System.Collections.Specialized.StringCollection)
		Else
			theColumnWidths.Clear()
		End If

		' set the column visible
		Dim theColumnVisibles = TryCast(theSettings.Item(dgvName & "ColumnVisibles"), System.Collections.Specialized.StringCollection)
		If theColumnVisibles Is Nothing Then
			theSettings.Item(dgvName & "ColumnVisibles") = New System.Collections.Specialized.StringCollection()
			theColumnVisibles = CType(theSettings.Item(dgvName & "ColumnVisibles"), System.Collections.Specialized.StringCollection)
		Else
			theColumnVisibles.Clear()
		End If

		' now loop the columns
		For Each column As DataGridViewColumn In dgv.Columns
			' Each column writes one entry per collection, e.g. "Amount|2", "Amount|120" and
			' "Amount|True", in the format GetMyDataGridViewSettings splits on "|".
			theColumnDisplayIndexes.Add(column.Name & "|" & column.DisplayIndex.ToString())
			theColumnWidths.Add(column.Name & "|" & column.Width.ToString())
			theColumnVisibles.Add(column.Name & "|" & column.Visible.ToString())
		Next

	End Sub

	''' <summary>
	''' Sets the display order of the columns currently in the grid from the DisplayIndex attribute of their properties
	''' </summary>
	Public Shared Sub ConfigureColumnDisplayIndexes(dgvcc As DataGridViewColumnCollection, properties As PropertyDescriptorCollection)
		' create set of sorted dictionary
		Dim dctColumnDisplayIndexes = New SortedDictionary(Of Integer, String)()
		' Two browsable properties with the same DisplayIndex make the SortedDictionary Add
		' throw.
		For Each pd As PropertyDescriptor In properties
			If pd.IsBrowsable Then
				Dim propertyName = pd.Name
				Dim att = pd.Attributes(GetType(DisplayIndexAttribute))
				If att IsNot Nothing Then
					Dim displayIndex = (CType(att, DisplayIndexAttribute)).DisplayIndex
					dctColumnDisplayIndexes.Add(displayIndex, propertyName)
				End If
			End If
		Next

		' only columns currently in the grid should be set
		Dim i As Integer = 0
		' Indexes are assigned 0, 1, 2 in attribute order, counting only columns present in
		' the grid, so gaps and missing columns don't leave holes. For example, A=5, B=2 and
		' C=9 with C absent give B index 0 and A index 1.
		For Each item In dctColumnDisplayIndexes
			Dim propertyName = item.Value
			If dgvcc.Contains(propertyName) Then
				dgvcc(propertyName).DisplayIndex = i
				i += 1
			End If
		Next

	End Sub

	''' <summary>
	''' Returns the DisplayIndexAttribute value, or -1 when the property has none.
	''' </summary>
	Public Shared Function GetColumnDisplayIndexDefault(pd As PropertyDescriptor, dgv As DataGridView) As Integer
		Dim displayIndex = -1
		Dim att = pd.Attributes(GetType(DisplayIndexAttribute))
		If att IsNot Nothing Then
			displayIndex = (CType(att, DisplayIndexAttribute)).DisplayIndex
		End If

		Return displayIndex
	End Function

	''' <summary>
	''' Starts visible, applies VisibleAttribute, then lets HideOnGridAttribute force hidden on
	''' this particular grid; HideOnGrid always wins over Visible.
	''' </summary>
	Public Shared Function GetColumnVisibleDefault(pd As PropertyDescriptor, dgv As DataGridView) As Boolean
		' determine if column should be visibile initially
		Dim visible As Boolean = True
		Dim att = pd.Attributes(GetType(VisibleAttribute))
		If att IsNot Nothing Then
			visible = (CType(att, VisibleAttribute)).Visible
		End If

		att = pd.Attributes(GetType(HideOnGridAttribute))
		If att IsNot Nothing Then
			If (CType(att, HideOnGridAttribute)).IsVisibleOn(dgv) = False Then
				visible = False
			End If
		End If

		Return visible
	End Function

	''' <summary>
	''' Rebuilds the show/hide columns menu: one checked or unchecked item per column, tagged
	''' with the column name, then a separator and a reset item. Nothing here attaches click
	''' handlers; the caller reacts to items by their Tag and text.
	''' </summary>
	Public Shared Sub SetupDataGridViewContextMenuStripItems(dgv As DataGridView, dataGridViewContextMenuStrip As ContextMenuStrip, propertyDescriptors As PropertyDescriptorCollection)
		dataGridViewContextMenuStrip.Items.Clear()

		' add columns
		For Each column As DataGridViewColumn In dgv.Columns
			' Columns with an empty header are left out of the menu.
			If Not String.IsNullOrEmpty(column.HeaderText) Then
				Dim propertyName = column.Name

				' check for hide on grid
				Dim pd = propertyDescriptors(propertyName)

				' determine if this column should be shown
				Dim isVisibleOn As Boolean = True

				' Every column name must have a matching descriptor in the collection passed
				' in.
				Dim att = pd.Attributes(GetType(HideOnGridAttribute))
				If att IsNot Nothing Then
					isVisibleOn = (CType(att, HideOnGridAttribute)).IsVisibleOn(dgv)
				End If

				' Columns that HideOnGridAttribute hides on this grid get no menu entry, so
				' the user cannot show them.
				If isVisibleOn Then
					Dim item = New ToolStripMenuItem(column.HeaderText)
					item.Tag = column.Name
					' The check mark mirrors current visibility, so the menu should be rebuilt
					' after visibility changes.
					item.Checked = column.Visible
					dataGridViewContextMenuStrip.Items.Add(item)
				End If
			End If
		Next

		' add separator and reset item
		dataGridViewContextMenuStrip.Items.Add(New ToolStripSeparator())
		' Added last, after the separator.
		dataGridViewContextMenuStrip.Items.Add(New ToolStripMenuItem("Reset User Settings"))
	End Sub

	''' <summary>
	''' Empty input in Int32, Decimal or Single cells becomes a zero of the matching type
	''' instead of failing conversion. ParsingApplied tells the grid to skip its own parsing.
	''' Other types and non-empty text fall through to normal parsing.
	''' </summary>
	Public Shared Sub CellParsing(sender As Object, e As DataGridViewCellParsingEventArgs)
		Select Case e.DesiredType.Name
			Case "Int32"
				If String.IsNullOrEmpty(e.Value.ToString()) Then
					e.Value = 0
					e.ParsingApplied = True
				End If
			Case "Decimal"
				If String.IsNullOrEmpty(e.Value.ToString()) Then
					e.Value = CDec(0)
					e.ParsingApplied = True
				End If
			Case "Single"
				If String.IsNullOrEmpty(e.Value.ToString()) Then
					e.Value = CSng(0)
					e.ParsingApplied = True
				End If
		End Select
	End Sub

	''' <summary>
	''' Cancelling keeps the user in the cell until the text is valid. The autocomplete match
	''' below runs whether the value passed or not.
	''' </summary>
	Public Shared Sub CellValidating(dgv As DataGridView, e As DataGridViewCellValidatingEventArgs)
		e.Cancel = Not CellValid(dgv, e)

		' automatch textbox
		Dim editingControl = dgv.EditingControl
		' Only text box editors backed by a custom autocomplete list are matched.
		If TypeOf editingControl Is DataGridViewTextBoxEditingControl Then
			Dim dataGridViewControl = DirectCast(editingControl, DataGridViewTextBoxEditingControl)
			If dataGridViewControl.AutoCompleteSource = AutoCompleteSource.CustomSource Then
				TextBoxHelper.MatchAutoCompleteEntry(dataGridViewControl)
			End If
		End If
	End Sub

	''' <summary>
	''' Checks the typed text (FormattedValue) against the column's ValueType, unwrapping
	''' Nullable types. Empty text is always accepted; for example, "12a" in an Int32 column
	''' fails IsNumeric and returns False.
	''' </summary>
	Private Shared Function CellValid(dgv As DataGridView, e As DataGridViewCellValidatingEventArgs) As Boolean
		Dim column = dgv.Columns(e.ColumnIndex)
		If column IsNot Nothing Then
			' Columns without a ValueType, and types other than DateTime, Int32, Decimal and
			' Single, are always valid.
			Dim valueType = column.ValueType
			If valueType IsNot Nothing Then
				If valueType.Name = "Nullable`1" Then
					valueType = Nullable.GetUnderlyingType(valueType)
				End If

				If valueType IsNot Nothing Then
					Select Case valueType.Name
						Case "DateTime"
							If String.IsNullOrEmpty(e.FormattedValue.ToString()) = False AndAlso IsDate(e.FormattedValue) = False Then
								Return False
							End If

						Case "Int32", "Decimal", "Single"
							If String.IsNullOrEmpty(e.FormattedValue.ToString()) = False AndAlso IsNumeric(e.FormattedValue) = False Then
								Return False
							End If
					End Select
				End If
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Resolves the property's type, unwrapping Nullable, before choosing per-type settings for
	''' the control and style.
	''' </summary>
	Public Shared Sub ConfigureCell(pd As PropertyDescriptor, control As Control, style As DataGridViewCellStyle)
		Dim propertyType = pd.PropertyType
		If propertyType.Name = "Nullable`1" Then
			propertyType = Nullable.GetUnderlyingType(propertyType)
		End If

		If propertyType IsNot Nothing Then
			Select Case propertyType.Name
			End Select
		End If
	End Sub

End Class

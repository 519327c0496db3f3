Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Windows.Forms

''' <summary>
''' Lets the user edit the shared project's general loads, load factors and load combinations, and
''' copies the loads onto every bay purlin once the page is accepted. The ShowWindow handler takes
''' GeneralLoads, LoadFactors and LoadCombinations from Project.SharedInstance, builds the two grid
''' table styles and fills the inputs. The three project fields are only assigned there, so the
''' other handlers rely on it having run. The combination count box drives the selector combo, and
''' the selector picks which combination's factors the lower grid shows. ProcessCmdKey replaces the
''' default Tab order with a route walked by hand through the text boxes and the grid cell editors.
''' NextValidation checks and stores the inputs, and OkValidation runs it and then starts the design
''' step.
''' </summary>
Public Class BuildingProjectWizardPage4
    Inherits WizardPageFormBase

    ''' <summary>
    ''' Read into the text boxes on every show, and written back only by NextValidation after all
    ''' checks pass.
    ''' </summary>
    Private prjGeneralLoads As GeneralLoads
    ''' <summary>
    ''' Declared WithEvents so that a ListChanged on the factor list rebuilds the combination grid
    ''' in prjLoadFactors_ListChanged.
    ''' </summary>
    Private WithEvents prjLoadFactors As LoadFactors
    ''' <summary>
    ''' Indexed by the zero-based selector index. Each item exposes the LoadCombinationFactors list
    ''' that the lower grid binds to.
    ''' </summary>
    Private WithEvents prjLoadCombinations As LoadCombinations


    Public Sub New()

        MyBase.New(4, 3, 5, "Building Project Wizard", "General Building Loads and Load Factor Combinations", "Enter the details of the building's general loads and load factor combinations")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Returning True marks Tab or Shift+Tab as handled, so the page's own route is used instead of
    ''' the default tab order. Me.Parent.Parent is treated as a WizardContainer (Back/Next) or,
    ''' failing that, as a PageContainer (Cancel/OK).
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData
            Case Keys.Tab
                Dim bIsBackTabPressed As Boolean

                bIsBackTabPressed = False

                ' When Tab is pressed while Back or Cancel has focus, focus wraps into the page at
                ' the dead load box.
                If TypeOf Me.Parent.Parent Is WizardContainer Then
                    If (CType(Me.Parent.Parent, WizardContainer).btnBack.Focused = True) Then bIsBackTabPressed = True
                Else
                    If (CType(Me.Parent.Parent, PageContainer).btnCancel.Focused = True) Then bIsBackTabPressed = True
                End If

                If bIsBackTabPressed = True Then
                    txtDeadLoad.Focus()
                    Return True
                End If

                ' Tab from the last load box enters the factor grid at row 0, column 0.
                ' CurrentCell is set before the column's hosted editor is focused, so that editing
                ' happens in the intended cell.
                If txtSuperImposedLoad.Focused = True Then
                    dgLoadFactors.Focus()
                    dgLoadFactors.CurrentCell = New DataGridCell(0, 0)
                    ' This cast and those below assume the style built by
                    ' CreateLoadFactorTableStyle: column 0 is a text box, column 1 a numeric text
                    ' box and column 2 a combo.
                    CType(dgLoadFactors.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Focus()
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Focused = True Then
                    dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber, 1)
                    CType(dgLoadFactors.TableStyles(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused = True Then
                    dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber, 2)
                    CType(dgLoadFactors.TableStyles(0).GridColumnStyles(2), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(2), DataGridComboBoxColumn).ComboBox.Focused = True Then

                    ' On the last factor row, Tab resets the current cell and leaves for the count
                    ' box; otherwise it moves to column 0 of the next row. With 3 factors, Count -
                    ' 1 = 2, so Tab from row 2's Associated Load leaves the grid.
                    If (dgLoadFactors.CurrentCell.RowNumber = CType(dgLoadFactors.DataSource, LoadFactors).Count - 1) Then
                        dgLoadFactors.CurrentCell = New DataGridCell(0, 0)
                        txtNumberOfLoadCombinations.Focus()
                    Else
                        dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber + 1, 0)
                        CType(dgLoadFactors.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Focus()
                    End If

                    Return True
                End If

                If txtNumberOfLoadCombinations.Focused = True Then

                    ' The selector is enabled and visited only when the count is above zero. With
                    ' zero there is no combination grid to walk, so focus jumps to the host's Next
                    ' or OK button.
                    If txtNumberOfLoadCombinations.Value > 0 Then
                        cmbSelectedLoadCombination.Enabled = True
                        cmbSelectedLoadCombination.Focus()
                    Else
                        cmbSelectedLoadCombination.Enabled = False

                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If

                    End If

                    Return True
                End If

                If cmbSelectedLoadCombination.Focused = True Then
                    dgLoadCombinations.Focus()
                    dgLoadCombinations.CurrentCell = New DataGridCell(0, 0)
                    CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(0), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If


                ' Combination cells are visited in the column order 0, 1, 4. Columns 2 and 3 are
                ' label columns that show the factor value and the load type, so Tab skips them.
                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(0), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber, 1)
                    CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(1), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If

                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(1), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber, 4)
                    CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(4), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If

                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(4), DataGridComboBoxColumn).ComboBox.Focused = True Then

                    ' On the last combination row, focus passes to Next or OK. With 4 factors in
                    ' the combination, Tab from row 3, column 4 leaves the grid.
                    If (dgLoadCombinations.CurrentCell.RowNumber = CType(dgLoadCombinations.DataSource, LoadCombinationFactors).Count - 1) Then
                        dgLoadCombinations.CurrentCell = New DataGridCell(0, 0)

                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If

                    Else
                        dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber + 1, 0)
                        CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(0), DataGridComboBoxColumn).ComboBox.Focus()
                    End If

                    Return True
                End If

            ' Shift+Tab walks the same route backwards. From the dead load box it leaves the page
            ' for Back or Cancel.
            Case Keys.Shift + Keys.Tab
                If txtDeadLoad.Focused = True Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If

                Dim bIsBackTabPressed As Boolean
                bIsBackTabPressed = False

                If TypeOf Me.Parent.Parent Is WizardContainer Then
                    If (CType(Me.Parent.Parent, WizardContainer).btnNext.Focused = True) Then bIsBackTabPressed = True
                Else
                    If (CType(Me.Parent.Parent, PageContainer).btnOK.Focused = True) Then bIsBackTabPressed = True
                End If

                ' Coming back from Next or OK, focus goes to the last editable cell of the
                ' combination grid. It goes to the count box instead when the count is zero or the
                ' bound list is empty.
                If bIsBackTabPressed = True Then
                    If CInt(txtNumberOfLoadCombinations.Value) = 0 Then
                        txtNumberOfLoadCombinations.Focus()
                    ElseIf (CInt(txtNumberOfLoadCombinations.Value) > 0) Then
                        If CType(dgLoadCombinations.DataSource, LoadCombinationFactors).Count = 0 Then
                            txtNumberOfLoadCombinations.Focus()
                        Else
                            dgLoadCombinations.Focus()
                            dgLoadCombinations.CurrentCell = New DataGridCell(CType(dgLoadCombinations.DataSource, LoadCombinationFactors).Count - 1, 4)
                            CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(4), DataGridComboBoxColumn).ComboBox.Focus()
                        End If
                    End If
                    Return True
                End If


                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(4), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber, 1)
                    CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(1), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If

                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(1), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber, 0)
                    CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(0), DataGridComboBoxColumn).ComboBox.Focus()
                    Return True
                End If

                ' From column 0, the first row goes back to the selector combo, and any other row
                ' goes to column 4 of the row above.
                If CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(0), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    If (dgLoadCombinations.CurrentCell.RowNumber = 0) Then
                        cmbSelectedLoadCombination.Focus()
                    Else
                        dgLoadCombinations.CurrentCell = New DataGridCell(dgLoadCombinations.CurrentCell.RowNumber - 1, 4)
                        CType(dgLoadCombinations.TableStyles(0).GridColumnStyles(4), DataGridComboBoxColumn).ComboBox.Focus()
                    End If
                    Return True
                End If

                If cmbSelectedLoadCombination.Focused = True Then
                    txtNumberOfLoadCombinations.Focus()
                    Return True
                End If

                ' From the count box, focus goes to column 2 of the factor grid's last row, or
                ' straight to the superimposed load box when there are no factors.
                If txtNumberOfLoadCombinations.Focused = True Then
                    If CType(dgLoadFactors.DataSource, LoadFactors).Count = 0 Then
                        txtSuperImposedLoad.Focus()
                    Else
                        dgLoadFactors.Focus()
                        dgLoadFactors.CurrentCell = New DataGridCell(CType(dgLoadFactors.DataSource, LoadFactors).Count - 1, 2)
                        CType(dgLoadFactors.TableStyles(0).GridColumnStyles(2), DataGridComboBoxColumn).ComboBox.Focus()
                    End If
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(2), DataGridComboBoxColumn).ComboBox.Focused = True Then
                    dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber, 1)
                    CType(dgLoadFactors.TableStyles(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused = True Then
                    dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber, 0)
                    CType(dgLoadFactors.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Focus()
                    Return True
                End If

                If CType(dgLoadFactors.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.Focused = True Then
                    If (dgLoadFactors.CurrentCell.RowNumber = 0) Then
                        txtSuperImposedLoad.Focus()
                    Else
                        dgLoadFactors.CurrentCell = New DataGridCell(dgLoadFactors.CurrentCell.RowNumber - 1, 2)
                        CType(dgLoadFactors.TableStyles(0).GridColumnStyles(2), DataGridComboBoxColumn).ComboBox.Focus()
                    End If

                    Return True
                End If

        End Select

        ' Other keys, and Tab or Shift+Tab from a control not listed above, are reported as
        ' unhandled.
        Return False

    End Function
    ''' <summary>
    ''' Runs each time the page is shown. It raises NextStateChanged asking for the Next button,
    ''' rebinds the shared project objects and reloads every input, so the values are read fresh
    ''' from the project on each visit.
    ''' </summary>
    Private Sub BuildingProjectWizardPage9_ShowWindow(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ShowWindow

        OnNextStateChanged(New NextStateChangedEventArgs(Windows.Forms.NextState.NextButton))

        prjGeneralLoads = Project.SharedInstance.GeneralLoads
        prjLoadFactors = Project.SharedInstance.LoadFactors
        prjLoadCombinations = Project.SharedInstance.LoadCombinations

        dgLoadFactors.DataSource = prjLoadFactors
        ' The combination style is built after prjLoadFactors is assigned, because its Factor
        ' Reference combo binds to that list.
        CreateLoadFactorTableStyle()
        CreateLoadCombinationsTableStyle()

        With prjGeneralLoads
            txtDeadLoad.Text = .UnfactoredDeadLoad_kNm2.ToString
            txtServiceLoad.Text = .UnfactoredServiceLoad_kNm2.ToString
            txtSuperImposedLoad.Text = .UnfactoredSuperimposedLoad_kNm2.ToString
        End With

        With prjLoadCombinations
            ' Setting Text does not rebuild the selector by itself. The LostFocus handler is
            ' called directly below to fill the combo and bind the grid.
            txtNumberOfLoadCombinations.Text = .NumberOfLoadCombinations.ToString
        End With

        ' With a zero count the selector is disabled and the combination grid unbound, which
        ' matches what the Tab route expects.
        If CInt(txtNumberOfLoadCombinations.Value) > 0 Then
            cmbSelectedLoadCombination.Enabled = True
            txtNumberOfLoadCombinations_LostFocus(Me, EventArgs.Empty)
        Else
            cmbSelectedLoadCombination.Enabled = False
            dgLoadCombinations.DataSource = Nothing
        End If

        txtDeadLoad.Focus()

    End Sub
    ''' <summary>
    ''' Rebuilds the selector items 1..N from the count box and keeps the old selection while it is
    ''' still in range. It then writes the count to the project and binds the selected combination's
    ''' factors. It runs on LostFocus and from the ShowWindow handler.
    ''' </summary>
    Private Sub txtNumberOfLoadCombinations_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumberOfLoadCombinations.LostFocus

        ' Captured before Items.Clear(), which resets SelectedIndex to -1.
        Dim iLoadCombination As Integer = cmbSelectedLoadCombination.SelectedIndex

        cmbSelectedLoadCombination.Items.Clear()

        If CInt(txtNumberOfLoadCombinations.Value) > 0 Then

            For i As Integer = 1 To CInt(txtNumberOfLoadCombinations.Value)
                cmbSelectedLoadCombination.Items.Add(i)
            Next

            ' The old index is kept only if it is above 0 and still within the new list. Index 3
            ' with the count cut to 2 (items 0..1) falls back to 0. Setting SelectedIndex raises
            ' SelectedIndexChanged while the project still holds the old count, so the binding is
            ' repeated after the count is written below.
            If iLoadCombination > 0 AndAlso iLoadCombination <= (cmbSelectedLoadCombination.Items.Count - 1) Then

                cmbSelectedLoadCombination.SelectedIndex = iLoadCombination

            Else
                cmbSelectedLoadCombination.SelectedIndex = 0
            End If

            ' The project's count is taken from the box. Item "1" in the selector is SelectedIndex
            ' 0, which indexes combination 0.
            prjLoadCombinations.NumberOfLoadCombinations = CInt(txtNumberOfLoadCombinations.Value)

            If prjLoadCombinations.NumberOfLoadCombinations > 0 Then
                dgLoadCombinations.DataSource = prjLoadCombinations(cmbSelectedLoadCombination.SelectedIndex).LoadCombinationFactors
            End If

            cmbSelectedLoadCombination.Enabled = True

        Else

            cmbSelectedLoadCombination.Enabled = False
            dgLoadCombinations.DataSource = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Rebinds the lower grid to the chosen combination's factors. It does nothing while the
    ''' project has no combinations.
    ''' </summary>
    Private Sub cmbSelectedLoadCombination_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectedLoadCombination.SelectedIndexChanged

        If prjLoadCombinations.NumberOfLoadCombinations > 0 Then
            dgLoadCombinations.DataSource = prjLoadCombinations(cmbSelectedLoadCombination.SelectedIndex).LoadCombinationFactors
        End If

    End Sub
    ''' <summary>
    ''' Clears first, so the repeated calls (each show, each factor list change) replace the style
    ''' instead of stacking a new one. The column order built here (0 Operator, 1 Factor Reference,
    ''' 2 Factor Value, 3 Associated Load Type, 4 Associated Capacity) is what ProcessCmdKey's
    ''' indexes rely on.
    ''' </summary>
    Private Sub CreateLoadCombinationsTableStyle()

        dgLoadCombinations.TableStyles.Clear()

        Dim dgTableStyle As New DataGridTableStyle

        Dim dgComboBoxColumnOperator As New DataGridComboBoxColumn
        Dim dgComboBoxColumnLoadFactorReference As New DataGridComboBoxColumn
        Dim dgLabelFactorValue As New DataGridLabelColumn
        Dim dgLabelColumnLoadType As New DataGridLabelColumn
        Dim dgComboBoxColumnCapacityType As New DataGridComboBoxColumn


        With dgComboBoxColumnOperator
            .MappingName = "Operator"
            .HeaderText = "Operator"
            .Width = 100

            With .ComboBox
                'ComboBox
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Items.AddRange(New Object() {"+", "-"})
            End With

        End With

        With dgComboBoxColumnLoadFactorReference
            .MappingName = "LoadFactorReference"
            .HeaderText = "Factor Reference"
            .Width = 200
            .CommitOnSelectedIndexChanged = True

            With .ComboBox
                .DropDownStyle = ComboBoxStyle.DropDownList
                ' The reference combo lists the project's load factors by their Reference, so its
                ' choices follow the factor grid above.
                .DataSource = prjLoadFactors
                .DisplayMember = "Reference"
            End With

        End With


        With dgLabelFactorValue
            .MappingName = "LoadFactorValue"
            .HeaderText = "Factor Value"
            .Width = 100
        End With

        With dgLabelColumnLoadType
            .MappingName = "AssociatedLoad"
            .HeaderText = "Associated Load Type"
            .Width = 150
        End With

        With dgComboBoxColumnCapacityType
            .MappingName = "AssociatedCapacity"
            .HeaderText = "Associated Capacity"
            .Width = 150

            With .ComboBox
                .DropDownStyle = ComboBoxStyle.DropDownList
                ' The capacity choices are the values of the LoadCombination.AssociatedCapacities
                ' enum.
                .DataSource = System.Enum.GetValues(GetType(LoadCombination.AssociatedCapacities))
            End With

        End With

        With dgTableStyle
            .RowHeadersVisible = False
            ' A DataGrid applies a table style only when its MappingName matches the bound list's
            ' mapping name, so this name is tied to the LoadCombinationFactors lists bound above.
            .MappingName = "LoadCombinationFactors"
            .GridColumnStyles.Add(dgComboBoxColumnOperator)
            .GridColumnStyles.Add(dgComboBoxColumnLoadFactorReference)
            .GridColumnStyles.Add(dgLabelFactorValue)
            .GridColumnStyles.Add(dgLabelColumnLoadType)
            .GridColumnStyles.Add(dgComboBoxColumnCapacityType)
        End With

        dgLoadCombinations.TableStyles.Add(dgTableStyle)

    End Sub
    ''' <summary>
    ''' Builds the factor grid's style with column 0 Reference, 1 Value and 2 Associated Load.
    ''' ProcessCmdKey casts the column editors by these indexes.
    ''' </summary>
    Private Sub CreateLoadFactorTableStyle()

        dgLoadFactors.TableStyles.Clear()

        Dim dgTableStyle As New DataGridTableStyle

        Dim dgTextBoxColumnReference As New DataGridTextBoxColumn
        Dim dgNumericTextBoxColumnValue As New DataGridNumericTextBoxColumn
        Dim dgComboBoxColumnLoadType As New DataGridComboBoxColumn

        With dgTextBoxColumnReference
            .MappingName = "Reference"
            .HeaderText = "Reference"
            .Width = 200
        End With

        With dgNumericTextBoxColumnValue
            .MappingName = "Value"
            .HeaderText = "Value"
            .Width = 100

            ' MaxLength 4 admits an entry such as 1.35, but not 12.35.
            With .NumericTextBox
                .Text = "0"
                .Numeric = True
                .FormatString = "0.00"
                .MaxLength = 4
            End With

        End With

        With dgComboBoxColumnLoadType
            .MappingName = "AssociatedLoad"
            .HeaderText = "Associated Load"
            .Width = 100

            With .ComboBox
                .DropDownStyle = ComboBoxStyle.DropDownList
                'ComboBox
                .Items.AddRange(New Object() {"Dead", "Service", "Superimposed", "Wind Pressure", "Wind Uplift", "Snow Drift"})
            End With

        End With


        With dgTableStyle
            .RowHeadersVisible = False
            ' Must match the mapping name of the bound LoadFactors list for these columns to be
            ' used.
            .MappingName = "LoadFactors"
            .GridColumnStyles.Add(dgTextBoxColumnReference)
            .GridColumnStyles.Add(dgNumericTextBoxColumnValue)
            .GridColumnStyles.Add(dgComboBoxColumnLoadType)
        End With

        dgLoadFactors.TableStyles.Add(dgTableStyle)

    End Sub
    ''' <summary>
    ''' Going back needs no checks, so Back is never blocked by this page.
    ''' </summary>
    Public Overrides Function BackValidation() As Boolean

        Return True

    End Function
    ''' <summary>
    ''' All four checks run before anything is shown, because each ValidateTextBox call updates the
    ''' shared error count and message. Only then are the loads stored and copied to the purlins.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean

        Dim iErrorCount As Integer = 0
        Dim strMessage As String = ""
        Dim ctlErrorControl As System.Windows.Forms.Control = Nothing

        ' Dead load must be from 0.001 to 99.999. The service and superimposed loads below allow
        ' 0.
        If (Not ValidateTextBox(iErrorCount, strMessage, Me.lblDeadLoad, Me.txtDeadLoad, 0.001, 99.999)) Then
            ctlErrorControl = Me.txtDeadLoad
        End If

        If (Not ValidateTextBox(iErrorCount, strMessage, Me.lblServiceLoad, Me.txtServiceLoad, 0, 99.999)) Then
            ctlErrorControl = Me.txtServiceLoad
        End If

        If (Not ValidateTextBox(iErrorCount, strMessage, Me.lblSuperimposedLoad, Me.txtSuperImposedLoad, 0, 99.999)) Then
            ctlErrorControl = Me.txtSuperImposedLoad
        End If

        ' The count is checked against the same 0 to 99.999 bounds as the loads. Its box uses the
        ' format "#0" and a MaxLength of 6.
        If (Not ValidateTextBox(iErrorCount, strMessage, Me.lblNumberOLoadCombinations, Me.txtNumberOfLoadCombinations, 0, 99.999)) Then
            ctlErrorControl = Me.txtNumberOfLoadCombinations
        End If

        ' ctlErrorControl holds the last control that failed. If the dead and service loads both
        ' fail, focus goes to the service box.
        If (iErrorCount > 0) Then
            MsgBox(strMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Incorrect Inputs")
            ctlErrorControl.Focus()
            Return False
        End If

        ' Stored only after every check passes, so a failed Next leaves the project loads
        ' unchanged.
        With prjGeneralLoads
            .UnfactoredDeadLoad_kNm2 = CDbl(txtDeadLoad.Value)
            .UnfactoredServiceLoad_kNm2 = CDbl(txtServiceLoad.Value)
            .UnfactoredSuperimposedLoad_kNm2 = CDbl(txtSuperImposedLoad.Value)
        End With

        ' Every purlin of every along-the-building bay in every frame gets the same three values,
        ' overwriting what it held. A dead load of 0.25 reaches each purlin as 0.25.
        For Each itemBuildingDimensionsFrame As BuildingDimensionsFrame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
            For Each itemBay As Bay In itemBuildingDimensionsFrame.BuildingBays.AlongTheBuildingBays
                For Each itemBayPurlin As BayPurlin In itemBay.BayPurlins
                    itemBayPurlin.UnfactoredDeadLoad_kNm2 = prjGeneralLoads.UnfactoredDeadLoad_kNm2
                    itemBayPurlin.UnfactoredServiceLoad_kNm2 = prjGeneralLoads.UnfactoredServiceLoad_kNm2
                    itemBayPurlin.UnfactoredSuperimposedLoad_kNm2 = prjGeneralLoads.UnfactoredSuperimposedLoad_kNm2
                Next
            Next
        Next

        Return True

    End Function
    ''' <summary>
    ''' Runs NextValidation, and only when it passes does it run the design calculations through the
    ''' owning ProjectExplorer or flag the project design as dirty. The wait cursor is reset to
    ''' Default whatever the result.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim blnNextValidation As Boolean = Me.NextValidation()

        If (blnNextValidation) Then

            With CType(Me.ParentForm.Owner, ProjectExplorer)

                If (.AutomaticDesignCalculations = True) Then
                    .DesignCalculations()
                Else
                    Project.SharedInstance.IsDesignDirty = True
                End If

            End With
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return blnNextValidation


    End Function
    ''' <summary>
    ''' When a load factor is added, removed or edited, the combination grid is unbound and rebound
    ''' and its style rebuilt, so the Factor Reference combo and the value labels show the current
    ''' factors. This only happens while the count box is above zero.
    ''' </summary>
    Private Sub prjLoadFactors_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles prjLoadFactors.ListChanged

        If CInt(txtNumberOfLoadCombinations.Value) > 0 Then
            dgLoadCombinations.DataSource = Nothing
            dgLoadCombinations.DataSource = prjLoadCombinations(cmbSelectedLoadCombination.SelectedIndex).LoadCombinationFactors
            dgLoadCombinations.Refresh()


            CreateLoadCombinationsTableStyle()

        End If

    End Sub
End Class

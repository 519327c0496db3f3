Imports Evriria.Solrorel.Design.Projects
''' <summary>
''' Lets the user set internal pressure coefficients for each frame of the shared project, and
''' recalculates the overall applied wind loads when the page is left. When the page is shown, the
''' frame list, the internal volume box and four face grids are filled from the project's
''' coefficient frames. Every edit writes to the frame picked in cmbFrame, then rebinds all four
''' grids so they show the frame's current values. ProcessCmdKey replaces the normal Tab order so
''' that focus passes through the two editable Cpi columns of the visible grid. It then moves on to
''' the option links and finally to the host container's buttons.
''' </summary>
Public Class BuildingProjectWizardPage8
    Inherits WizardPageFormBase
    ''' <summary>
    ''' Set each time the page is shown, and read by every handler afterwards; its frames are always
    ''' indexed by cmbFrame.SelectedIndex, so frame number N is element N-1.
    ''' </summary>
    Dim prjIPCO As InternalPressureCoefficients

    Public Sub New()
        MyBase.New(8, 7, 9, "Building Project Wizard", "Internal Wind Pressure Coefficients", "Enter the internal wind pressure coefficients of each frame")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returning True marks the key as handled. Each branch moves focus itself, giving the order
    ''' frame, volume, tabs, Cpi (Pressure), Cpi (Suction), option links, then the container's Next
    ''' or OK button.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                ' From the tab strip, Tab jumps straight into the Cpi (Pressure) cell of the first
                ' row of the grid on the selected tab.
                If tabFaces.Focused Then
                    Select Case tabFaces.SelectedIndex
                        Case 0
                            Return FocusForwardGrid(dgFace1)
                        Case 1
                            Return FocusForwardGrid(dgFace2)
                        Case 2
                            Return FocusForwardGrid(dgFace3)
                        Case 3
                            Return FocusForwardGrid(dgFace4)
                    End Select
                End If
                ' Inside a grid this moves from the pressure column to the suction column, and
                ' from the suction column out to the first option link.
                If CheckDataGridPositionForward(tabFaces.SelectedIndex) Then
                    Return True
                End If
                If lblMinus03plus0.Focused Then
                    ' The host buttons are reached through Parent.Parent, which is expected to be
                    ' either a WizardContainer or a PageContainer; any other host fails the cast.
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    Return True
                End If
            ' Shift+Tab follows the same order in reverse, ending at the Back or Cancel button.
            Case Keys.Tab + Keys.Shift
                If CheckDataGridPositionBackward(tabFaces.SelectedIndex) Then
                    Return True
                End If
                If txtInternalVolume.Focused Then
                    ' A disabled combo cannot take focus, so focus goes straight to the host's
                    ' back button.
                    If cmbFrame.Enabled Then
                        cmbFrame.Focus()
                    Else
                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            CType(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                        Else
                            CType(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                        End If
                    End If
                    Return True
                End If
                If cmbFrame.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
                If lblplus02.Focused Then
                    Select Case tabFaces.SelectedIndex
                        Case 0
                            Return FocusBackWardGrid(dgFace1)
                        Case 1
                            Return FocusBackWardGrid(dgFace2)
                        Case 2
                            Return FocusBackWardGrid(dgFace3)
                        Case 3
                            Return FocusBackWardGrid(dgFace4)
                    End Select
                End If

        End Select
        ' Keys that no branch above handled go on to normal processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    ''' <summary>
    ''' Signals that Next is available, then loads the coefficients. prjIPCO must be assigned before
    ''' cmbFrame.SelectedIndex is set, because that assignment raises SelectedIndexChanged, which
    ''' reads prjIPCO and binds the grids.
    ''' </summary>
    Private Sub BuildingProjectWizardPage6_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow
        OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))
        prjIPCO = Project.SharedInstance.InternalPressureCoefficients

        If prjIPCO.InternalPressureCoefficientFrames.Count > 0 Then
            cmbFrame.Items.Clear()
            txtInternalVolume.Enabled = True
            dgFace1.Enabled = True
            dgFace2.Enabled = True
            dgFace3.Enabled = True
            dgFace4.Enabled = True
            Panel1.Enabled = True
            ' Open (canopy) structures get no wall-permeability options, so the whole option panel is
            ' hidden.
            If Project.SharedInstance.BuildingDimensions.TypeOfStructure = BuildingDimensions.StructureTypes.OpenBuilding Then
                Panel1.Visible = False
            Else
                Panel1.Visible = True
            End If
            For i As Integer = 1 To Project.SharedInstance.BuildingDimensions.NumberOfFrames
                cmbFrame.Items.Add(i)
            Next
            cmbFrame.SelectedIndex = 0
            If cmbFrame.SelectedIndex > -1 Then
                txtInternalVolume.Text = prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).InternalVolume_m3.ToString
            End If
            ' Styles are built after the selection handler has already bound the grids, so the
            ' grids are bound a second time afterwards to pick up the styles.
            CreateTableStyles(dgFace1)
            CreateTableStyles(dgFace2)
            CreateTableStyles(dgFace3)
            CreateTableStyles(dgFace4)
            SetDataSource(dgFace1, 0)
            SetDataSource(dgFace2, 1)
            SetDataSource(dgFace3, 2)
            SetDataSource(dgFace4, 3)
            ' With one frame or a flat roof type, there is no frame to choose, so editing starts
            ' at the volume box.
            If cmbFrame.Items.Count = 1 Or Project.SharedInstance.BuildingDimensions.FlatRoofType Then
                cmbFrame.Enabled = False
                txtInternalVolume.Focus()
            Else
                cmbFrame.Enabled = True
                cmbFrame.Focus()
            End If

        Else
            ' With no coefficient frames there is nothing to bind, so every input is disabled and
            ' the grids are emptied.
            cmbFrame.Enabled = False
            txtInternalVolume.Enabled = False
            dgFace1.Enabled = False
            dgFace1.DataSource = Nothing
            dgFace2.Enabled = False
            dgFace2.DataSource = Nothing
            dgFace3.Enabled = False
            dgFace3.DataSource = Nothing
            dgFace4.Enabled = False
            dgFace4.DataSource = Nothing
            Panel1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The column order matters: indexes 3 and 4 must stay the two editable Cpi columns, because
    ''' the focus helpers below cast exactly those styles to DataGridNumericTextBoxColumn.
    ''' </summary>
    Private Sub CreateTableStyles(ByVal dg As System.Windows.Forms.DataGrid)

        dg.TableStyles.Clear()

        'Create our TableStyle.
        Dim ts1 As New DataGridTableStyle

        'The ALL-IMPORTANT line (to make the TableStyle show up)
        ts1.MappingName = "InternalPressureCoefficientValues"

        ' The remaining columns are read-only and only display values the frame computes.
        Dim colPressure As DataGridColumnStyle = DoPressureColumn("WorstCase_DynamicPressure_q", "Dynamic Pressure - q", 100)
        Dim colDiagonalDimension As DataGridColumnStyle = DoLabelColumn("CalculatedDiagonalDimension_a_m", "Diagonal Dimension - a", 150)
        Dim colSizeEffectFactor As DataGridColumnStyle = DoLabelColumn("WorstCase_SizeEffectFactor_Ca", "Size Effect Factor - Cai", 150)
        Dim colCpiPressure As DataGridColumnStyle = DoTextColumn("InternalCoefficientFactor_Cpi_Pressure", "Cpi (Pressure)", 100)
        Dim colCpiSuction As DataGridColumnStyle = DoTextColumn("InternalCoefficientFactor_Cpi_Suction", "Cpi (Suction)", 100)
        Dim colInternalAppliedLoads As DataGridColumnStyle = DoLabelColumn("InternalAppliedLoads", "Internal Applied Loads", 150)

        With ts1
            .AllowSorting = False
            .RowHeadersVisible = False
            .GridColumnStyles.Add(colPressure)
            .GridColumnStyles.Add(colDiagonalDimension)
            .GridColumnStyles.Add(colSizeEffectFactor)
            .GridColumnStyles.Add(colCpiPressure)
            .GridColumnStyles.Add(colCpiSuction)
            .GridColumnStyles.Add(colInternalAppliedLoads)

        End With

        With dg
            .CaptionVisible = False
            .AllowSorting = False
            .AllowNavigation = False
            'NOTE: we Add OUR Datagrid TableStyle to the DataGrid .TableStyles list
            .TableStyles.Add(ts1)
        End With
    End Sub

    ''' <summary>
    ''' Builds a read-only DataGridPressureLabelColumn for the dynamic pressure.
    ''' </summary>
    Private Function DoPressureColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As System.Windows.Forms.DataGridColumnStyle

        Dim col As New DataGridPressureLabelColumn
        With col
            .HeaderText = HeaderText
            .MappingName = MappingName
            .Width = Width
            .ReadOnly = True
        End With
        Return col

    End Function

    ''' <summary>
    ''' Builds the editable Cpi column. MaxLength 5 fits entries such as "-0.30", while the "0.000"
    ''' format controls how the value is displayed.
    ''' </summary>
    Private Function DoTextColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As System.Windows.Forms.DataGridColumnStyle

        Dim col As New Evriria.Windows.Forms.DataGridNumericTextBoxColumn
        With col
            .HeaderText = HeaderText
            .MappingName = MappingName
            .Width = Width
            .ReadOnly = False
            .NumericTextBox.MaxLength = 5
            .NumericTextBox.FormatString = "0.000"
        End With
        Return col

    End Function

    ''' <summary>
    ''' Builds a read-only label column for derived values.
    ''' </summary>
    Private Function DoLabelColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As System.Windows.Forms.DataGridColumnStyle

        Dim col As New Evriria.Windows.Forms.DataGridLabelColumn
        With col
            .HeaderText = HeaderText
            .MappingName = MappingName
            .Width = Width
            .ReadOnly = True
        End With
        Return col

    End Function

    ''' <summary>
    ''' Clearing the source first makes the grid drop its old binding, so that assigning a list
    ''' again shows the current values. Requires cmbFrame.SelectedIndex to be a valid frame index;
    ''' -1 would fail the lookup.
    ''' </summary>
    Private Sub SetDataSource(ByVal dg As System.Windows.Forms.DataGrid, ByVal Index As Integer)
        dg.DataSource = Nothing
        dg.DataSource = prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).InternalPressureCoefficientFaces(Index).InternalPressureCoefficientValues
        dg.Refresh()
    End Sub

    ''' <summary>
    ''' Each option link sets one case flag on the selected frame, then rebinds all four grids so
    ''' they show whatever the frame derives from that choice.
    ''' </summary>
    Private Sub lblplus02_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblplus02.LinkClicked
        prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).EnclosedBuilding_WindNormalToPermeableFace = True
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)

    End Sub

    Private Sub lblminus03_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblminus03.LinkClicked
        ' The first -0.3 link stands for wind normal to an impermeable face.
        prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).EnclosedBuilding_WindNormalToImpermeableFace = True
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    Private Sub lblminus03plus02_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblminus03plus02.LinkClicked
        ' -0.3 & +0.2 is the case for enclosed buildings split into rooms.
        prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).EnclosedBuilding_GeneralCase = True
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    Private Sub lblMinus03plus0_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblMinus03plus0.LinkClicked
        prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).EnclosedBuilding_NoPositiveInternalPressure = True
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    Private Sub lblminus03_1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblminus03_1.LinkClicked
        ' The second -0.3 link stands for four equally permeable walls.
        prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).EnclosedBuilding_FourWallsEquallyPermeable = True
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    ''' <summary>
    ''' The note turns blue while the volume is being edited and goes back to black on leaving.
    ''' </summary>
    Private Sub txtInternalVolume_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInternalVolume.GotFocus
        lblNote.ForeColor = Color.Blue
    End Sub

    ''' <summary>
    ''' Focus leaves the box before the combo's selection can change, so a typed volume is always
    ''' stored on the frame that was shown while it was typed.
    ''' </summary>
    Private Sub txtInternalVolume_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInternalVolume.LostFocus
        If cmbFrame.SelectedIndex > -1 Then
            prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).InternalVolume_m3 = txtInternalVolume.Value
        End If
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
        lblNote.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Shows the newly selected frame's stored volume and rebinds the grids to that frame's faces.
    ''' </summary>
    Private Sub cmbFrame_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFrame.SelectedIndexChanged
        If cmbFrame.SelectedIndex > -1 Then
            txtInternalVolume.Text = prjIPCO.InternalPressureCoefficientFrames(cmbFrame.SelectedIndex).InternalVolume_m3.ToString
        End If
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    ''' <summary>
    ''' Recalculates the overall applied wind loads from the coefficients entered on this page, and
    ''' never blocks moving on.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean
        Project.SharedInstance.OverallAppliedWindLoads.Calculate()
        Return True
    End Function

    ''' <summary>
    ''' Going back neither recalculates nor checks anything.
    ''' </summary>
    Public Overrides Function BackValidation() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Same recalculation as Next, under a wait cursor. The owner form is then treated as a
    ''' ProjectExplorer: it either runs the design calculations now or marks the design dirty so
    ''' they run later.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean
        Cursor.Current = Cursors.WaitCursor
        Project.SharedInstance.OverallAppliedWindLoads.Calculate()
        Dim PE As ProjectExplorer = ParentForm.Owner
        If PE.AutomaticDesignCalculations Then
            PE.DesignCalculations()
        Else
            Project.SharedInstance.IsDesignDirty = True
        End If
        Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Makes row 0 of column 3 the current cell and focuses that column's NumericTextBox editor, so
    ''' typing goes straight into the cell.
    ''' </summary>
    Private Function FocusForwardGrid(ByVal dgGrid As System.Windows.Forms.DataGrid) As Boolean
        dgGrid.Focus()
        dgGrid.CurrentCell = New DataGridCell(0, 3)
        CType(dgGrid.TableStyles(0).GridColumnStyles(3), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
        Return True
    End Function


    ''' <summary>
    ''' When neither Cpi editor has focus, no Return runs and the Boolean default, False, comes
    ''' back, so Tab is processed normally. Leaving the suction column resets the current cell to
    ''' row 0 before focus goes to the +0.2 link.
    ''' </summary>
    Private Function FocusForwardColumn(ByVal dgGrid As System.Windows.Forms.DataGrid) As Boolean
        If CType(dgGrid.TableStyles(0).GridColumnStyles(3), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
            Dim c As DataGridCell = dgGrid.CurrentCell
            dgGrid.CurrentCell = New DataGridCell(c.RowNumber, 4)
            CType(dgGrid.TableStyles(0).GridColumnStyles(4), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
            Return True
        ElseIf CType(dgGrid.TableStyles(0).GridColumnStyles(4), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
            dgGrid.CurrentCell = New DataGridCell(0, 4)
            If Panel1.Visible Then
                lblplus02.Focus()
            ElseIf TypeOf Me.Parent.Parent Is WizardContainer Then
                CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
            Else
                CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Chooses the grid by the selected tab's index; dgFace1 to dgFace4 match tabs 0 to 3.
    ''' </summary>
    Private Function CheckDataGridPositionForward(ByVal SelectedIndex As Integer) As Boolean
        Select Case tabFaces.SelectedIndex
            Case 0
                Return FocusForwardColumn(dgFace1)
            Case 1
                Return FocusForwardColumn(dgFace2)
            Case 2
                Return FocusForwardColumn(dgFace3)
            Case 3
                Return FocusForwardColumn(dgFace4)
        End Select
    End Function

    ''' <summary>
    ''' Reverse of FocusForwardColumn: from the pressure column focus goes to the tab strip, and
    ''' from the suction column to the pressure cell of row 0. Otherwise it returns False.
    ''' </summary>
    Private Function FocusBackwardColumn(ByVal dgGrid As System.Windows.Forms.DataGrid) As Boolean
        If CType(dgGrid.TableStyles(0).GridColumnStyles(3), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
            tabFaces.Focus()
            Return True
        ElseIf CType(dgGrid.TableStyles(0).GridColumnStyles(4), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
            dgGrid.CurrentCell = New DataGridCell(0, 3)
            CType(dgGrid.TableStyles(0).GridColumnStyles(3), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Entry point for Shift+Tab from the +0.2 link: focuses the suction cell of row 0 of the given
    ''' grid.
    ''' </summary>
    Private Function FocusBackWardGrid(ByVal dgGrid As System.Windows.Forms.DataGrid) As Boolean
        dgGrid.Focus()
        dgGrid.CurrentCell = New DataGridCell(0, 4)
        CType(dgGrid.TableStyles(0).GridColumnStyles(4), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
        Return True
    End Function

    ''' <summary>
    ''' Chooses the grid by the selected tab in the same way as the forward check.
    ''' </summary>
    Private Function CheckDataGridPositionBackward(ByVal SelectedIndex As Integer) As Boolean
        Select Case tabFaces.SelectedIndex
            Case 0
                Return FocusBackwardColumn(dgFace1)
            Case 1
                Return FocusBackwardColumn(dgFace2)
            Case 2
                Return FocusBackwardColumn(dgFace3)
            Case 3
                Return FocusBackwardColumn(dgFace4)
        End Select
    End Function
End Class

Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Windows.Forms

''' <summary>
''' Lets the user set how many bays run along and across the building, edit each bay's size in two
''' grids, and see a drawing of the layout. When the page is shown it reads the first frame's
''' BuildingBays from the shared project, and the RefreshAlongWindow/RefreshAcrossWindow pair writes
''' changed counts back to that model and rebinds the grids. DrawBays then redraws the preview from
''' the model. ProcessCmdKey keeps Tab and Shift+Tab moving in a fixed order through the count
''' boxes, the bay-size cells and the container's buttons. NextValidation and OkValidation refresh
''' everything once more, then update the building's bays and supports; OkValidation also reruns the
''' wind calculations.
''' </summary>
Public Class BuildingProjectWizardPage3
    Inherits WizardPageFormBase

#Region " Member Variables "
    ''' <summary>
    ''' Bays of the first frame in prjBD; set in the ShowWindow handler and read by the refresh and
    ''' draw routines, so those must not run before the page has been shown with at least one frame.
    ''' With no frames it stays Nothing, and Next and OK have nothing to write.
    ''' </summary>
    Private prjBB As BuildingBays
    ''' <summary>
    ''' The shared project's BuildingDimensions, re-read whenever the page is shown and on every
    ''' DrawBays call.
    ''' </summary>
    Private prjBD As BuildingDimensions
    Private WithEvents prjBays As Bays
#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New(3, 2, 4, "Building Project Wizard", "Bay Dimensions", "Enter the dimensions of the bays contained within this building")

        'This call is required by the Windows Form Designer.

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.CreateGridTableStyle(dgAlong)
        ' Table styles are built after InitializeComponent so dg.Width already holds the designer
        ' width: 501 gives size and running columns of (501-10)/3 = 163.67, rounded to 164 pixels.
        Me.CreateGridTableStyle(dgAcross)
    End Sub
#End Region

#Region " Overrides "
    ''' <summary>
    ''' Returning True swallows the key; returning False lets normal focus handling run. Column 1 of
    ''' each grid is the bay-size column. While a cell is being edited the focus sits in that
    ''' column's hosted NumericTextBox, which is why its Focused flag is tested rather than the
    ''' grid's.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                If txtBaysAlong.Focused Then
                    dgAlong.Focus()
                    ' DataGridCell takes row then column, so this opens the first row's bay-size
                    ' cell.
                    dgAlong.CurrentCell = New DataGridCell(0, 1)
                    Return True
                End If
                If CType(Me.dgAlong.TableStyles.Item(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    ' Rows are numbered from 0, so with 3 bays the last row is 2, and Tab there
                    ' leaves the grid.
                    If Me.dgAlong.CurrentCell.RowNumber = CType(Me.dgAlong.DataSource, Bays).Count - 1 Then
                        ' The across grid is disabled for roofs other than the duopitch gable, so
                        ' Tab skips straight to the container's Next or OK button.
                        If dgAcross.Enabled = False Then
                            If TypeOf Parent.Parent Is WizardContainer Then
                                CType(Parent.Parent, WizardContainer).btnNext.Focus()
                            Else
                                CType(Parent.Parent, PageContainer).btnOK.Focus()
                            End If
                        Else
                            txtBaysAcross.Focus()
                        End If
                    Else
                        dgAlong.CurrentCell = New DataGridCell(dgAlong.CurrentCell.RowNumber + 1, 1)
                    End If
                    ' Redrawing on every Tab out of a size cell keeps the preview in step with the
                    ' edited values.
                    Me.DrawBays()
                    Return True
                End If
                If txtBaysAcross.Focused Then
                    dgAcross.Focus()
                    dgAcross.CurrentCell = New DataGridCell(0, 1)
                    Return True
                End If
                If CType(Me.dgAcross.TableStyles.Item(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    ' Same last-row test as the along grid; after the last across bay the focus
                    ' always goes to the container's button.
                    If Me.dgAcross.CurrentCell.RowNumber = CType(Me.dgAcross.DataSource, Bays).Count - 1 Then
                        If TypeOf Parent.Parent Is WizardContainer Then
                            CType(Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            CType(Parent.Parent, PageContainer).btnOK.Focus()
                        End If
                    Else
                        dgAcross.CurrentCell = New DataGridCell(dgAcross.CurrentCell.RowNumber + 1, 1)
                    End If
                    Me.DrawBays()
                    Return True
                End If
            ' Shift+Tab walks the same order backwards: button, across grid, across count, along
            ' grid, along count, then the container's Back or Cancel button.
            Case Keys.Shift + Keys.Tab
                If txtBaysAlong.Focused Then
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
                ' Reverse from the Next or OK button lands on the last bay-size row of whichever
                ' grid is the final active one.
                If TypeOf Parent.Parent Is WizardContainer Then
                    If CType(Parent.Parent, WizardContainer).btnNext.Focused Then
                        If dgAcross.Enabled = False Then
                            dgAlong.Focus()
                            dgAlong.CurrentCell = New DataGridCell(CType(Me.dgAlong.DataSource, Bays).Count - 1, 1)
                        ElseIf dgAcross.Enabled Then
                            dgAcross.Focus()
                            dgAcross.CurrentCell = New DataGridCell(CType(Me.dgAcross.DataSource, Bays).Count - 1, 1)
                        End If
                        Return True
                    End If
                ElseIf TypeOf Parent.Parent Is PageContainer Then
                    If CType(Parent.Parent, PageContainer).btnOK.Focused Then
                        If dgAcross.Enabled = False Then
                            dgAlong.Focus()
                            dgAlong.CurrentCell = New DataGridCell(CType(Me.dgAlong.DataSource, Bays).Count - 1, 1)
                        ElseIf dgAcross.Enabled Then
                            dgAcross.Focus()
                            dgAcross.CurrentCell = New DataGridCell(CType(Me.dgAcross.DataSource, Bays).Count - 1, 1)
                        End If
                        Return True
                    End If
                End If
                If CType(Me.dgAlong.TableStyles.Item(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    ' From the first row, Shift+Tab returns to the count box that feeds this grid.
                    If Me.dgAlong.CurrentCell.RowNumber = 0 Then
                        txtBaysAlong.Focus()
                    Else
                        dgAlong.CurrentCell = New DataGridCell(dgAlong.CurrentCell.RowNumber - 1, 1)
                    End If
                    Return True
                End If
                If CType(Me.dgAcross.TableStyles.Item(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    If Me.dgAcross.CurrentCell.RowNumber = 0 Then
                        txtBaysAcross.Focus()
                    Else
                        dgAcross.CurrentCell = New DataGridCell(dgAcross.CurrentCell.RowNumber - 1, 1)
                    End If
                    Return True
                End If
                If txtBaysAcross.Focused Then
                    ' Going back from the across count lands on the last row of the along grid.
                    dgAlong.Focus()
                    dgAlong.CurrentCell = New DataGridCell(CType(Me.dgAlong.DataSource, Bays).Count - 1, 1)
                    Return True
                End If
        End Select
        Return False
    End Function
    Public Overrides Function BackValidation() As Boolean
        'Back button does not do any validation for this windows form.
        Return True
    End Function
    ''' <summary>
    ''' Each Validate call appends to MessageCount and MessageString. VB's And evaluates both sides,
    ''' so every check runs and all problems are reported in one message box. Focus goes to the
    ''' first failing control in check order: if both count boxes fail, txtBaysAcross gets it.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean
        Dim MessageCount As Integer = 0
        Dim MessageString As String = ""
        Dim FirstControlWithFocus As Control = Nothing
        If prjBB Is Nothing Then Return True


        ' Pushes the typed counts into the model and rebinds the grids before validating, so the
        ' checks and the drawing see current values.
        Me.RefreshAlongWindow()
        Me.RefreshAcrossWindow()
        Me.DrawBays()

        ' Bay counts must lie between 1 and 99.
        If Not ValidateTextBox(MessageCount, MessageString, Me.lblBaysAcross, Me.txtBaysAcross, 1, 99) And FirstControlWithFocus Is Nothing Then
            FirstControlWithFocus = txtBaysAcross
        End If

        If Not ValidateTextBox(MessageCount, MessageString, Me.lblBaysAlong, Me.txtBaysAlong, 1, 99) And FirstControlWithFocus Is Nothing Then
            FirstControlWithFocus = txtBaysAlong
        End If

        ' Checks the along grid's bay-size column against the limits 1 and 10000.
        If Not ValidateDataGrid(MessageCount, MessageString, dgAlong, "Bay Size (mm)", 1, 1, 10000) And FirstControlWithFocus Is Nothing Then
            FirstControlWithFocus = dgAlong
        End If

        ' The across grid likewise; ValidateDataGrid passes it while it is disabled, for every roof
        ' but the duopitch gable.
        If Not ValidateDataGrid(MessageCount, MessageString, dgAcross, "Bay Size (mm)", 1, 1, 10000) And FirstControlWithFocus Is Nothing Then
            FirstControlWithFocus = dgAcross
        End If

        If MessageCount = 0 Then
            ' The model is updated only when no message was collected; otherwise nothing is
            ' written and the page stays open.
            prjBD.UpdateAndDuplicateGeneralBays()
            prjBD.UpdateBaySupports()
            Return True
        Else
            MsgBox(MessageString, MsgBoxStyle.Critical, "Incorrect Inputs")
            FirstControlWithFocus.Focus()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Applies the page without validating. It refreshes the model from the controls, updates bays
    ''' and supports, then reruns the wind-load chain, with the overall applied wind loads last
    ''' after the pressures and coefficients.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean
        If prjBB Is Nothing Then Return True
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Me.RefreshAlongWindow()
        Me.RefreshAcrossWindow()
        Me.DrawBays()

        With Project.SharedInstance
            .BuildingDimensions.UpdateAndDuplicateGeneralBays()
            .BuildingDimensions.UpdateBaySupports()


            ' Calculate dynamic pressures
            .DynamicPressures.Calculate()

            ' Calculate external pressure coefficients
            .ExternalPressureCoefficients.Calculate()

            ' Calculate internal pressure coefficients
            .InternalPressureCoefficients.Calculate()

            ' Calculate overall applied wind loads (cps)
            .OverallAppliedWindLoads.Calculate()

            ' The owner of the hosting form is used as the ProjectExplorer, which decides whether
            ' design checks run now.
            Dim pe As ProjectExplorer = Me.ParentForm.Owner
            If pe.AutomaticDesignCalculations Then
                pe.DesignCalculations()

            Else
                ' Set Design Dirty Bit to True
                Project.SharedInstance.IsDesignDirty = True
            End If
        End With

        ' The wait cursor set at the start is restored only on this normal path.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return True
    End Function
#End Region

#Region " Member Procedures "
    ''' <summary>
    ''' Skipped while the across box is disabled (non-duopitch roofs), so across data in the model
    ''' is left unchanged for those roofs.
    ''' </summary>
    Private Sub RefreshAcrossWindow()
        If txtBaysAcross.Enabled Then
            ' Clearing DataSource first, before the model changes, forces the grid to rebind to the
            ' same collection, so added or removed rows and recomputed running dimensions appear.
            dgAcross.DataSource = Nothing
            ' The model is touched only when the count changed, so re-entering the same number
            ' keeps the user's edited sizes.
            If CInt(txtBaysAcross.Value) <> prjBB.NumberOfBaysAcrossTheBuilding Then
                prjBB.NumberOfBaysAcrossTheBuilding = CInt(txtBaysAcross.Value)
                ' Update the across the building bay dimensions
                prjBB.UpdateBaysAcrossTheBuilding()
                ' Echoes back the count the model holds after the update.
                txtBaysAcross.Text = prjBB.NumberOfBaysAcrossTheBuilding.ToString
            End If
            dgAcross.DataSource = prjBB.AcrossTheBuildingBays
            dgAcross.Refresh()
            dgAcross.Invalidate()
        End If
    End Sub

    Private Sub RefreshAlongWindow()
        ' Same pattern as RefreshAcrossWindow, but always runs because the along inputs are used
        ' for every roof type.
        dgAlong.DataSource = Nothing
        If CInt(txtBaysAlong.Value) <> prjBB.NumberOfBaysAlongTheBuilding Then
            prjBB.NumberOfBaysAlongTheBuilding = CInt(txtBaysAlong.Value)
            ' Update the along the building bay dimensions
            prjBB.UpdateBaysAlongTheBuilding()
            txtBaysAlong.Text = prjBB.NumberOfBaysAlongTheBuilding.ToString
        End If
        dgAlong.DataSource = prjBB.AlongTheBuildingBays
        dgAlong.Refresh()
        dgAlong.Invalidate()
    End Sub

    ''' <summary>
    ''' Builds three columns bound by name to the Bays items: a read-only bay number, the editable
    ''' BaySize_mm and the read-only running dimension. ProcessCmdKey and ResizeDataGridColumns rely
    ''' on this column order. The table style's MappingName "Bays" ties it to the bound list type.
    ''' </summary>
    Private Sub CreateGridTableStyle(ByVal dg As DataGrid)
        dg.TableStyles.Clear()

        Dim BayNumberColumn As DataGridLabelColumn
        Dim BaySizeColumn As DataGridNumericTextBoxColumn
        Dim RunningColumn As DataGridLabelColumn

        'Create the new tablestyle
        Dim gridTableStyle As DataGridTableStyle = New DataGridTableStyle()

        BayNumberColumn = New DataGridLabelColumn
        With BayNumberColumn
            .MappingName = "BayNumber"
            .HeaderText = "Bay Number"
            .Width = 70
            .ReadOnly = True
            .UseBackColor = True
            .UseForeColor = True
            .BackColor = Color.LightBlue
            .ForeColor = Color.Black
        End With

        BaySizeColumn = New DataGridNumericTextBoxColumn
        With BaySizeColumn
            .MappingName = "BaySize_mm"
            .HeaderText = "Bay Size (mm)"
            .Width = (dg.Width - 10) / 3
            .ReadOnly = False
            .NumericTextBox.MaxLength = 10
            ' Shows up to three decimals, so 6000 appears as 6000.000.
            .NumericTextBox.FormatString = "#####0.000"
        End With

        RunningColumn = New DataGridLabelColumn
        With RunningColumn
            .MappingName = "RunningDimensionFormattedText"
            .HeaderText = "Running (mm)"
            .Width = (dg.Width - 10) / 3
            .ReadOnly = True
        End With

        With gridTableStyle
            .MappingName = "Bays"
            .RowHeadersVisible = False
            'Now set the columnstyles
            .GridColumnStyles.Add(BayNumberColumn)
            .GridColumnStyles.Add(BaySizeColumn)
            .GridColumnStyles.Add(RunningColumn)
        End With

        'Finally add the style to the collection
        dg.TableStyles.Add(gridTableStyle)

    End Sub

    ''' <summary>
    ''' Raised by the wizard base each time this page is displayed, so the page reloads from the
    ''' shared project every time rather than holding its own state.
    ''' </summary>
    Private Sub BuildingProjectWizardPage3_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow

        Me.OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))

        prjBD = Project.SharedInstance.BuildingDimensions()

        ' With no frames there are no bays to edit; every input is disabled and prjBB is cleared.
        If prjBD.BuildingDimensionsFrames.Count > 0 Then
            prjBB = prjBD.BuildingDimensionsFrames(0).BuildingBays
            ' Only the duopitch gable roof has bays across the building; for other roofs the
            ' across count is shown as 0 and its grid is unbound.
            If prjBD.RoofType = BuildingDimensions.RoofTypes.DuoPitched Then
                txtBaysAcross.Enabled = True
                dgAcross.Enabled = True
                txtBaysAcross.Text = prjBB.NumberOfBaysAcrossTheBuilding.ToString
            Else
                txtBaysAcross.Enabled = False
                dgAcross.Enabled = False
                dgAcross.DataSource = Nothing
                txtBaysAcross.Text = "0"
            End If

            ' The along count is set before refreshing so RefreshAlongWindow sees no change and
            ' only rebinds the grid.
            txtBaysAlong.Text = prjBB.NumberOfBaysAlongTheBuilding.ToString
            RefreshAlongWindow()
            RefreshAcrossWindow()

            txtBaysAlong.Enabled = True
            dgAlong.Enabled = True
            DrawBays()
        Else
            prjBB = Nothing
            txtBaysAlong.Enabled = False
            dgAlong.Enabled = False
            txtBaysAcross.Enabled = False
            dgAcross.Enabled = False
            dgAcross.DataSource = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Refits the drawing and recomputes column widths whenever the page size changes.
    ''' </summary>
    Private Sub BuildingProjectWizardPage3_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.DesignView1.ZoomAll()
        Me.ResizeDataGridColumns()
    End Sub

    ''' <summary>
    ''' Only the drawing's panel changes size when the outer splitter moves, so only the zoom is
    ''' refit.
    ''' </summary>
    Private Sub OuterSplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles OuterSplitContainer.SplitterMoved
        Me.DesignView1.ZoomAll()
    End Sub

    Private Sub InnerSplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles InnerSplitContainer.SplitterMoved
        Me.ResizeDataGridColumns()
    End Sub

    ''' <summary>
    ''' Matches CreateGridTableStyle for the along grid: a fixed 70-pixel number column and the
    ''' other two at a third of the width less 10. Every column of the across grid takes that third;
    ''' for 471 pixels, (471-10)/3 = 153.67 becomes 154.
    ''' </summary>
    Private Sub ResizeDataGridColumns()
        If Me.dgAlong.TableStyles.Count > 0 Then
            Me.dgAlong.TableStyles(0).GridColumnStyles.Item(0).Width = 70
            Me.dgAlong.TableStyles(0).GridColumnStyles.Item(1).Width = (Me.dgAlong.Width - 10) / 3
            Me.dgAlong.TableStyles(0).GridColumnStyles.Item(2).Width = (Me.dgAlong.Width - 10) / 3
        End If

        If Me.dgAcross.TableStyles.Count > 0 Then
            Me.dgAcross.TableStyles(0).GridColumnStyles.Item(0).Width = (Me.dgAcross.Width - 10) / 3
            Me.dgAcross.TableStyles(0).GridColumnStyles.Item(1).Width = (Me.dgAcross.Width - 10) / 3
            Me.dgAcross.TableStyles(0).GridColumnStyles.Item(2).Width = (Me.dgAcross.Width - 10) / 3
        End If

    End Sub

    ''' <summary>
    ''' Copies the bay sizes from the model into plain arrays for BayGraphic, using the model's
    ''' counts rather than the text boxes for the array sizes. A count of 0 gives ReDim to -1, which
    ''' is an empty array, and the loop does not run.
    ''' </summary>
    Private Sub DrawBays()
        Dim ADimensions_mm() As Single
        ReDim ADimensions_mm(prjBB.NumberOfBaysAlongTheBuilding - 1)
        Dim BDimensions_mm() As Single
        Dim numberofrows As Integer
        Dim bg As Evriria.Solrorel.Design.Controls.BayGraphic

        For i As Integer = 0 To prjBB.NumberOfBaysAlongTheBuilding - 1
            ADimensions_mm(i) = prjBB.AlongTheBuildingBays(i).BaySize_mm
        Next

        numberofrows = prjBB.NumberOfBaysAcrossTheBuilding

        ReDim BDimensions_mm(numberofrows - 1)

        For i As Integer = 0 To prjBB.NumberOfBaysAcrossTheBuilding - 1
            BDimensions_mm(i) = prjBB.AcrossTheBuildingBays(i).BaySize_mm
        Next

        ' Re-read so the roof type, pitches and heights reflect the current project state.
        prjBD = Project.SharedInstance.BuildingDimensions()
        Select Case prjBD.RoofType
            Case BuildingDimensions.RoofTypes.MonoPitched
                bg = New Evriria.Solrorel.Design.Controls.BayGraphic(txtBaysAlong.Value, 0, BDimensions_mm, txtBaysAcross.Value, 0, ADimensions_mm, prjBD.BuildingDimensionsFrames.Item(0).Length_mm, prjBD.BuildingDimensionsFrames.Item(0).Width_mm, CInt(prjBD.RoofPitch_degrees), CInt(prjBD.Face1RoofPitch_degrees), CInt(prjBD.Face3RoofPitch_degrees), prjBD.WallHeight_mm, prjBD.ApexHeight_mm, prjBD.RoofType, prjBD.HippedRoofPitch_degrees)
            Case BuildingDimensions.RoofTypes.DuoPitched
                bg = New Evriria.Solrorel.Design.Controls.BayGraphic(txtBaysAlong.Value, 0, BDimensions_mm, txtBaysAcross.Value, 0, ADimensions_mm, prjBD.BuildingDimensionsFrames.Item(0).Length_mm, prjBD.BuildingDimensionsFrames.Item(0).Width_mm, CInt(prjBD.RoofPitch_degrees), CInt(prjBD.Face1RoofPitch_degrees), CInt(prjBD.Face3RoofPitch_degrees), prjBD.WallHeight_mm, prjBD.ApexHeight_mm, prjBD.RoofType, prjBD.HippedRoofPitch_degrees)
            Case Else
                bg = New Evriria.Solrorel.Design.Controls.BayGraphic(txtBaysAlong.Value, 0, BDimensions_mm, txtBaysAcross.Value, 0, ADimensions_mm, prjBD.BuildingDimensionsFrames.Item(0).Length_mm, prjBD.BuildingDimensionsFrames.Item(0).Width_mm, CInt(prjBD.RoofPitch_degrees), CInt(prjBD.Face1RoofPitch_degrees), CInt(prjBD.Face3RoofPitch_degrees), prjBD.WallHeight_mm, prjBD.ApexHeight_mm, prjBD.RoofType, prjBD.HippedRoofPitch_degrees)
        End Select

        ' The drawing surface is resized to the graphic's own size before ZoomAll, so the whole
        ' layout fits the view.
        If Not bg Is Nothing Then
            With Me.DesignView1
                .ShowGrid = False
                .SurfaceBounds = New Rectangle(0, 0, bg.Width, bg.Height)
                .DrawingObjects.Clear()
                .DrawingObjects.Add(bg)
                .ZoomAll()
                .SurfaceVisible = True
                .Invalidate()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Leaving a count box commits the new count to the model and redraws, even if the user never
    ''' tabs into the grid.
    ''' </summary>
    Private Sub txtBaysAlong_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBaysAlong.LostFocus
        Me.RefreshAlongWindow()
        Me.DrawBays()
    End Sub

    Private Sub txtBaysAcross_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBaysAcross.GotFocus
        If CType(Me.dgAlong.TableStyles.Item(0).GridColumnStyles(1), DataGridNumericTextBoxColumn).NumericTextBox.Focused Then

        End If
    End Sub

    Private Sub txtBaysAcross_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBaysAcross.LostFocus
        Me.RefreshAcrossWindow()
        Me.DrawBays()
    End Sub

#End Region

End Class

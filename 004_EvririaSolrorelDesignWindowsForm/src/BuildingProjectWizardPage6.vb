Imports Evriria.Solrorel.Sections.Fasteners.Information

''' <summary>
''' Shows the roof dynamic pressures for each wind direction in a grid and lets the user switch
''' between read-only calculated values and editable overrides. When the page is shown, it loads the
''' shared project's roof wind directions, binds their data view and builds column styles whose type
''' depends on the override flag. Toggling the check box flips that flag and rebuilds the grid.
''' Keyboard handling moves Tab and Shift+Tab between the check box, the editable grid cells and the
''' host's buttons, and leaving by Next or OK saves overrides, stops on errors and reruns the
''' project's wind calculations.
''' </summary>
Public Class BuildingProjectWizardPage6
    Inherits WizardPageFormBase

    ''' <summary>
    ''' Set in the show handler and read by every other method, so they all rely on that handler
    ''' having run first.
    ''' </summary>
    Private prjWinds As Projects.DynamicPressureWindDirections

    Public Sub New()
        MyBase.New(6, 5, 7, "Building Project Wizard", "Dynamic Wind Pressures", "View the roof dynamic wind pressures for each wind direction, or override them")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' wizard control handlers
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' keyData combines the key with its modifiers, so Tab and Shift+Tab are separate cases.
        ' Returning True marks the key as handled and stops the default focus move, while False
        ' lets Windows Forms process the key as usual.
        Select Case keyData
            Case Keys.Tab
                If chkOverride.Focused Then
                    If chkOverride.Checked Then
                        dgPressure.Focus()
                        ' Column 1 is the 0° column because column 0 is the read-only label
                        ' column, so Tab from the check box lands in row 0 at 0° and focuses that
                        ' cell's edit box.
                        dgPressure.CurrentCell = New DataGridCell(0, 1)
                        CType(dgPressure.TableStyles(0).GridColumnStyles(1), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    Else
                        ' The page's grandparent is either a wizard with Next and Back buttons or
                        ' a single-page container with OK and Cancel. The Else branch casts
                        ' directly and assumes the second.
                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If
                    End If
                    Return True
                ElseIf chkOverride.Checked AndAlso CType(dgPressure.TableStyles(0).GridColumnStyles(12), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    ' Row 1 is treated as the final row: Tab from 330° in row 1 leaves the grid
                    ' for Next or OK, while from row 0 it moves to 0° in row 1.
                    If dgPressure.CurrentCell.RowNumber = 1 Then
                        dgPressure.CurrentCell = New DataGridCell(0, 1)
                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If
                    Else
                        dgPressure.CurrentCell = New DataGridCell(dgPressure.CurrentCell.RowNumber + 1, 1)
                        CType(dgPressure.TableStyles(0).GridColumnStyles(1), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    End If
                    Return True
                ElseIf dgPressure.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    Return True
                End If
            Case Keys.Tab Or Keys.Shift
                Dim bok As Boolean = False

                If TypeOf Me.Parent.Parent Is WizardContainer Then
                    If DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focused Then bok = True
                Else
                    If DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focused Then bok = True
                End If

                ' Shift+Tab from Next or OK enters the grid at 330° in row 1 when editing is on,
                ' and otherwise goes back to the check box.
                If bok = True Then
                    If chkOverride.Checked Then
                        dgPressure.Focus()
                        dgPressure.CurrentCell = New DataGridCell(1, 12)
                        CType(dgPressure.TableStyles(0).GridColumnStyles(12), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    Else
                        chkOverride.Focus()
                    End If
                    Return True
                ElseIf chkOverride.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        DirectCast(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        DirectCast(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                ElseIf chkOverride.Checked AndAlso CType(dgPressure.TableStyles(0).GridColumnStyles(1), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focused Then
                    If dgPressure.CurrentCell.RowNumber = 1 Then
                        dgPressure.CurrentCell = New DataGridCell(0, 12)
                        CType(dgPressure.TableStyles(0).GridColumnStyles(12), Evriria.Windows.Forms.DataGridNumericTextBoxColumn).NumericTextBox.Focus()
                    Else
                        chkOverride.Focus()
                    End If
                    Return True
                ElseIf dgPressure.Focused Then
                    chkOverride.Focus()
                    Return True
                End If
        End Select

        Return False
    End Function

    Public Overrides Function NextValidation() As Boolean
        Dim RetCode As Integer
        Dim ErrMsg As String
        Dim Pressure As Projects.DynamicPressureWindDirection

        ' RetCode starts at 0, so when overrides are off nothing is saved and the check passes.
        ' SaveData reports failure through a positive RetCode and the message in ErrMsg.
        If prjWinds.OverrideCalculatedResults Then prjWinds.SaveData(RetCode, ErrMsg)
        If RetCode > 0 Then
            MsgBox(ErrMsg, MsgBoxStyle.Critical, "Invalid Entries")
            Return False
        End If

        ' Only the external coefficients are recalculated on Next; the full recalculation runs on
        ' OK.
        Projects.Project.SharedInstance.ExternalPressureCoefficients.Calculate()
        Return True
    End Function

    Public Overrides Function OkValidation() As Boolean
        Dim RetCode As Integer
        Dim ErrMsg As String
        Dim Pressure As Projects.DynamicPressureWindDirection

        If prjWinds.OverrideCalculatedResults Then prjWinds.SaveData(RetCode, ErrMsg)
        If RetCode > 0 Then
            MsgBox(ErrMsg, MsgBoxStyle.Critical, "Invalid Entries")
            Return False
        End If

        ' Shows the wait cursor while the calculations below run.
        Cursor.Current = Cursors.WaitCursor

        ' Recalculates the external coefficients, then the internal coefficients, then the overall
        ' applied wind loads, in that order.
        Projects.Project.SharedInstance.ExternalPressureCoefficients.Calculate()
        Projects.Project.SharedInstance.InternalPressureCoefficients.Calculate()
        Projects.Project.SharedInstance.OverallAppliedWindLoads.Calculate()

        ' The owner of the parent form is taken as the project explorer. It either runs the design
        ' calculations now or marks the design as needing them.
        Dim Explorer As ProjectExplorer = Me.ParentForm.Owner
        If Explorer.AutomaticDesignCalculations Then
            Explorer.DesignCalculations()
        Else
            Projects.Project.SharedInstance.IsDesignDirty = True
        End If

        Cursor.Current = Cursors.Default

        Return True

    End Function

    ''' <summary>
    ''' Going back never saves or validates edits.
    ''' </summary>
    Public Overrides Function BackValidation() As Boolean
        Return True
    End Function


    Private Sub chkOverride_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverride.CheckedChanged
        ' The flag must be set before CreateTableStyles, because DoWindColumns reads it to choose
        ' between label and editable columns. Clearing DataSource first forces the grid to rebind.
        prjWinds.OverrideCalculatedResults = chkOverride.Checked
        dgPressure.DataSource = Nothing
        dgPressure.DataSource = prjWinds.DataView()
        CreateTableStyles()
        dgPressure.Refresh()
    End Sub

    Private Sub CreateTableStyles()
        ' Rebuilds the single table style from scratch. The order of the Add calls below fixes the
        ' column indices that ProcessCmdKey relies on: 0 is the label column and 1 to 12 are 0°
        ' through 330°.
        dgPressure.TableStyles.Clear()

        Dim tsPressureDirections As DataGridTableStyle = New DataGridTableStyle()
        Dim colPropertyName As Evriria.Windows.Forms.DataGridLabelColumn = New Evriria.Windows.Forms.DataGridLabelColumn()


        Dim col0 As DataGridColumnStyle = DoWindColumns("0", "0°", "#0.000")
        Dim col30 As DataGridColumnStyle = DoWindColumns("30", "30°", "#0.000")
        Dim col60 As DataGridColumnStyle = DoWindColumns("60", "60°", "#0.000")
        Dim col90 As DataGridColumnStyle = DoWindColumns("90", "90°", "#0.000")
        Dim col120 As DataGridColumnStyle = DoWindColumns("120", "120°", "#0.000")
        Dim col150 As DataGridColumnStyle = DoWindColumns("150", "150°", "#0.000")
        Dim col180 As DataGridColumnStyle = DoWindColumns("180", "180°", "#0.000")
        Dim col210 As DataGridColumnStyle = DoWindColumns("210", "210°", "#0.000")
        Dim col240 As DataGridColumnStyle = DoWindColumns("240", "240°", "#0.000")
        Dim col270 As DataGridColumnStyle = DoWindColumns("270", "270°", "#0.000")
        Dim col300 As DataGridColumnStyle = DoWindColumns("300", "300°", "#0.000")
        Dim col330 As DataGridColumnStyle = DoWindColumns("330", "330°", "#0.000")

        With colPropertyName
            .MappingName = "PropertyName"
            .HeaderText = "Wind Direction"
            .UseBackColor = True
            .UseForeColor = True
            .Width = 200
            .BackColor = dgPressure.HeaderBackColor
            .ForeColor = dgPressure.HeaderForeColor
            .ReadOnly = True
        End With


        With tsPressureDirections
            .AllowSorting = False
            .RowHeadersVisible = False
            ' The style is applied only if the bound table is named Pressures.
            .MappingName = "Pressures"


            .GridColumnStyles.Add(colPropertyName)


            .GridColumnStyles.Add(col0)
            .GridColumnStyles.Add(col30)
            .GridColumnStyles.Add(col60)
            .GridColumnStyles.Add(col90)
            .GridColumnStyles.Add(col120)
            .GridColumnStyles.Add(col150)
            .GridColumnStyles.Add(col180)
            .GridColumnStyles.Add(col210)
            .GridColumnStyles.Add(col240)
            .GridColumnStyles.Add(col270)
            .GridColumnStyles.Add(col300)
            .GridColumnStyles.Add(col330)
        End With

        With dgPressure
            .AllowSorting = False
            .AllowNavigation = False
            .TableStyles.Add(tsPressureDirections)
        End With


    End Sub

    ''' <summary>
    ''' Returns a read-only label column when overrides are off, or an editable numeric text box
    ''' column when they are on. The editable column is limited to 6 characters and shown as #0.000.
    ''' MappingName must match a column name in the data view, such as "90".
    ''' </summary>
    Private Function DoWindColumns(ByVal MappingName As String, ByVal HeaderText As String, ByVal Mask As String) As DataGridColumnStyle
        If Not prjWinds Is Nothing Then
            If Not prjWinds.OverrideCalculatedResults Then
                DoWindColumns = New Evriria.Windows.Forms.DataGridLabelColumn
                With DirectCast(DoWindColumns, Evriria.Windows.Forms.DataGridLabelColumn)
                    .MappingName = MappingName
                    .HeaderText = HeaderText
                    .ReadOnly = True
                    .Alignment = HorizontalAlignment.Right
                    .AutoScale = True
                    .Width = 50
                End With
            ElseIf prjWinds.OverrideCalculatedResults Then
                DoWindColumns = New Evriria.Windows.Forms.DataGridNumericTextBoxColumn
                With DirectCast(DoWindColumns, Evriria.Windows.Forms.DataGridNumericTextBoxColumn)
                    .Alignment = HorizontalAlignment.Right
                    .HeaderText = HeaderText
                    .MappingName = MappingName
                    .ReadOnly = False
                    .Width = 50
                    .NumericTextBox.MaxLength = 6
                    .NumericTextBox.FormatString = "#0.000"
                End With
            End If
        End If
    End Function

    Private Sub BuildingProjectWizardPage5_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow
        ' Tells the host to show the Next button for this page.
        OnNextStateChanged(New NextStateChangedEventArgs(Windows.Forms.NextState.NextButton))

        prjWinds = Projects.Project.SharedInstance.DynamicPressures.RoofDynamicPressureWindDirections

        ' With no wind directions, the controls are disabled and the grid is unbound.
        If prjWinds.Count > 0 Then
            chkOverride.Enabled = True
            dgPressure.Enabled = True
            dgPressure.DataSource = prjWinds.DataView()
            CreateTableStyles()
            ' Setting Checked after the styles are built fires CheckedChanged only if the value
            ' changes. In that case the grid is rebuilt again with the same flag.
            chkOverride.Checked = prjWinds.OverrideCalculatedResults
            chkOverride.Focus()
        Else
            chkOverride.Enabled = False
            dgPressure.Enabled = False
            dgPressure.DataSource = Nothing
        End If
    End Sub

End Class

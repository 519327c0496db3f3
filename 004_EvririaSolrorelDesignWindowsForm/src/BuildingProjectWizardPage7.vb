#Region " Imports"

Imports System.IO
Imports System.Reflection

Imports Evriria.Reporting
Imports Evriria.Windows.Forms
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects

#End Region

''' <summary>
''' Wizard page that binds four DataGrids, one per wind direction, to the zone lists of the frame
''' chosen in cmbFrame. chkOverride switches the Cpe columns between read-only and editable, and
''' DesignView1 shows a roof diagram that matches the selected tab and frame. Tab and Shift+Tab are
''' steered through the editable Cpe cells and out to the host container's buttons.
''' </summary>
Public Class BuildingProjectWizardPage7
    Inherits WizardPageFormBase

#Region " Locals and Properties"

    ''' <summary>
    ''' Set from the shared project each time the page is shown. The binding, table-style and
    ''' override handlers all read it, so it must be assigned before cmbFrame's index is set.
    ''' </summary>
    Private prjEPCO As ExternalPressureCoefficients

    Public Sub New()
        MyBase.New(7, 6, 8, "Building Project Wizard", "External Wind Pressure Coefficients", "View the external wind pressure coefficients of each frame's roof zones, or override them")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returning True consumes the key so the default focus change does not happen; returning False
    ''' lets Windows Forms move focus normally.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                ' With override on, Tab from the tab strip enters the current face's grid at row 0
                ' in Cpe (Pressure). With override off it jumps straight to the host's Next or OK
                ' button, passing over the read-only grid.
                If chkOverride.Checked = True Then
                    If tabFaces.Focused = True Then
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
                    ' Inside a grid this moves between the two Cpe cells. It returns False when
                    ' neither Cpe editor has focus, so ordinary tabbing carries on.
                    If CheckDataGridPositionForward(tabFaces.SelectedIndex) = True Then
                        Return True
                    End If
                Else
                    If tabFaces.Focused = True Then
                        ' Parent.Parent is the hosting container: either a wizard, with Next and
                        ' Back, or a single-page container, with OK and Cancel.
                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If
                        Return True
                    End If
                End If

            ' Shift+Tab is handled in three stages, in this order: leaving the Next/OK button,
            ' stepping back through the grid, then leaving the check box for Back or Cancel.
            Case Keys.Shift Or Keys.Tab 'Shift Tab
                'First check the button
                If TypeOf Me.Parent.Parent Is WizardContainer Then
                    If DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focused = True Then
                        If chkOverride.Checked = True Then
                            ' Passing True enters the grid at the last row's Cpe (Suction) cell,
                            ' which is the reverse of where forward tabbing leaves it.
                            If CheckDataGridPositionBackward(tabFaces.SelectedIndex, True) Then
                                Return True
                            End If
                        Else
                            tabFaces.Focus()
                            Return True
                        End If
                    End If
                Else
                    If DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focused = True Then
                        If chkOverride.Checked = True Then
                            If CheckDataGridPositionBackward(tabFaces.SelectedIndex, True) Then
                                Return True
                            End If
                        Else
                            tabFaces.Focus()
                            Return True
                        End If
                    End If
                End If
                'Check the data grid
                If chkOverride.Checked = True Then
                    ' False means focus moves only if a Cpe editor already has it: from Suction to
                    ' Pressure, or up to the previous row.
                    If CheckDataGridPositionBackward(tabFaces.SelectedIndex, False) Then
                        Return True
                    End If
                End If
                'Check the chk box
                If chkOverride.Focused = True Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        DirectCast(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        DirectCast(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
        End Select

        Return False

    End Function

#End Region

#Region " Wizard Overrides"

    Public Overrides Function BackValidation() As Boolean
        ' Clears the pitch warning so it does not stay in the shared footer after leaving the
        ' page.
        FooterText = ""
        Return True
    End Function

    Public Overrides Function NextValidation() As Boolean
        'External values do not change therefore no need to calculate
        'We do need to call the internal calculations as the GCpi value is based on depth
        Project.SharedInstance.InternalPressureCoefficients.Calculate()
        FooterText = ""
        Return True
    End Function

    Public Overrides Function OkValidation() As Boolean

        ' The wait cursor stays up while the internal coefficients, the overall wind loads and
        ' possibly the design calculations run.
        Cursor.Current = Cursors.WaitCursor
        ' Reuses NextValidation, so OK does the same internal recalculation as Next before the
        ' overall applied wind loads are calculated.
        Dim IsValid As Boolean = NextValidation()
        If IsValid Then
            Project.SharedInstance.OverallAppliedWindLoads.Calculate()

            ' The owner of the hosting form is cast to ProjectExplorer. With automatic design off,
            ' the project is only flagged as needing design.
            Dim explorer As ProjectExplorer = DirectCast(ParentForm.Owner, ProjectExplorer)
            If explorer.AutomaticDesignCalculations = True Then
                explorer.DesignCalculations()
            Else
                Project.SharedInstance.IsDesignDirty = True
            End If
        End If
        Cursor.Current = Cursors.Default
        Return IsValid

    End Function

#End Region

#Region " Form Events"

    ''' <summary>
    ''' Prepares the page when it is shown. It sets Next as the next state, fills the frame list,
    ''' builds the table styles, picks the diagram, restores the override state and sets or clears
    ''' the pitch warning.
    ''' </summary>
    Private Sub BuildingProjectWizardPage6_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow

        OnNextStateChanged(New NextStateChangedEventArgs(Windows.Forms.NextState.NextButton))
        prjEPCO = Project.SharedInstance.ExternalPressureCoefficients

        ' With no roof frames, every control is disabled and the grids are unbound, because
        ' SetDataSource indexes the frame list by the combo's index.
        If prjEPCO.RoofExternalPressureCoefficientFrames.Count > 0 Then
            'Setup the frame control
            cmbFrame.Items.Clear()
            ' Adds one entry per frame, numbered from 1. Combo index i maps to frame list index i
            ' in SetDataSource.
            For FrameNumber As Integer = 1 To Project.SharedInstance.BuildingDimensions.NumberOfFrames
                cmbFrame.Items.Add(FrameNumber)
            Next

            ' The combo is disabled with a single frame or a flat roof, leaving index 0 as the
            ' only frame shown.
            If cmbFrame.Items.Count = 1 Or Project.SharedInstance.BuildingDimensions.FlatRoofType = True Then
                cmbFrame.Enabled = False
            Else
                cmbFrame.Enabled = True
            End If

            ' Clearing the items reset the index to -1, so this assignment raises
            ' SelectedIndexChanged. That binds all four grids and draws the diagram, which is why
            ' prjEPCO must be set first.
            cmbFrame.SelectedIndex = 0

            ' Styles are rebuilt after binding. CreateTableStyles reads the override flag kept on
            ' prjEPCO's frame collection.
            CreateTableStyles(dgFace1)
            CreateTableStyles(dgFace2)
            CreateTableStyles(dgFace3)
            CreateTableStyles(dgFace4)

            GetResourceName()

            ' Raises CheckedChanged only when this value differs from the box's current state. In
            ' that case the grids are restyled and rebound again.
            chkOverride.Checked = prjEPCO.OverrideCalculatedResults
            chkOverride.Focus()
        Else
            chkOverride.Enabled = False
            cmbFrame.Enabled = False
            dgFace1.Enabled = False
            dgFace1.DataSource = Nothing
            dgFace2.Enabled = False
            dgFace2.DataSource = Nothing
            dgFace3.Enabled = False
            dgFace3.DataSource = Nothing
            dgFace4.Enabled = False
            dgFace4.DataSource = Nothing
        End If

        ' The warning appears only for duo roofs with more than one frame whose face 1 and face 3
        ' pitches differ by more than 10 degrees. For example, 15 and 3 differ by 12 and show it,
        ' while 12 and 5 differ by 7 and clear it.
        If Project.SharedInstance.BuildingDimensions.RoofType = BuildingDimensions.RoofTypes.DuoPitched Then
            If (Project.SharedInstance.BuildingDimensions.NumberOfFrames <> 1 AndAlso
                Math.Abs(Project.SharedInstance.BuildingDimensions.Face1RoofPitch_degrees - Project.SharedInstance.BuildingDimensions.Face3RoofPitch_degrees) > 10.0F) Then
                FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ at the top of this screen."
            Else
                FooterText = ""
            End If
        Else
            FooterText = ""
        End If

    End Sub

    ''' <summary>
    ''' Walks from the page's host panel to its form, then to the control named Footer and its child
    ''' named FooterLabel. It returns Nothing if any link is missing, so FooterText then reads as
    ''' empty and ignores writes.
    ''' </summary>
    Private ReadOnly Property FooterControl() As Control
        Get
            Dim hostPanel As Panel = DirectCast(PageParent, Panel)
            If Not hostPanel Is Nothing Then
                Dim hostForm As Form = DirectCast(hostPanel.Parent, Form)
                If Not hostForm Is Nothing Then
                    For Each ctl As Control In hostForm.Controls
                        If ctl.Name = "Footer" Then
                            For Each child As Control In ctl.Controls
                                If child.Name = "FooterLabel" Then
                                    Return child
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            Return Nothing
        End Get
    End Property

    Private Property FooterText() As String
        Get
            Dim footer As Control = FooterControl
            If footer Is Nothing Then Return ""
            Return FooterControl.Text
        End Get
        Set(ByVal value As String)
            Dim footer As Control = FooterControl
            If Not footer Is Nothing Then footer.Text = value
        End Set
    End Property

#End Region

#Region " Table Styles"

    ''' <summary>
    ''' Rebuilds the single table style for one grid. Column order matters, because the focus
    ''' helpers find the Cpe (Pressure) and Cpe (Suction) editors at positions 4 and 5.
    ''' </summary>
    Private Sub CreateTableStyles(ByVal dg As DataGrid)

        dg.TableStyles.Clear()

        Dim tsFaces As New DataGridTableStyle()

        Dim ExternalPressureCoefficientColumn As DataGridColumnStyle

        Dim Cpe_P_Col As DataGridColumnStyle
        Dim Cpe_S_Col As DataGridColumnStyle

        Dim q_Col As DataGridColumnStyle
        Dim CaePressure_Col As DataGridColumnStyle
        Dim ApplyLoads As DataGridColumnStyle


        ExternalPressureCoefficientColumn = DoColumn("ZoneDimensionsString", "Zone Width And Depth", 150)

        q_Col = DoPressureColumn("WorstCase_DynamicPressure_q", "Dynamic Pressure q", 100)

        CaePressure_Col = DoDoubleColumn("WorstCase_SizeEffectFactor_Ca", "Size Effect Factor - Cae", 150)

        ApplyLoads = DoColumn("ExternalAppliedLoads", "External Applied Loads", 150)

        ' With override on, the two Cpe columns become editable text boxes; otherwise they are
        ' read-only double columns. The focus helpers cast columns 4 and 5 to
        ' DataGridTextBoxColumn, and their callers reach them only while chkOverride is checked.
        If Not prjEPCO.RoofExternalPressureCoefficientFrames.OverrideCalculatedResults Then
            Cpe_P_Col = DoDoubleColumn("ExternalCoefficientFactor_Cpe_Pressure", "Cpe (Pressure)", 100)
            Cpe_S_Col = DoDoubleColumn("ExternalCoefficientFactor_Cpe_Suction", "Cpe (Suction)", 100)
        Else
            Cpe_P_Col = DoTextColumn("ExternalCoefficientFactor_Cpe_Pressure", "Cpe (Pressure)", 100)
            Cpe_S_Col = DoTextColumn("ExternalCoefficientFactor_Cpe_Suction", "Cpe (Suction)", 100)
        End If

        Dim ZoneColumn As DataGridColumnStyle

        ' Duo roofs use their own zone label column type. Both variants are read-only, 50 wide and
        ' bound to ZoneString.
        If Project.SharedInstance.BuildingDimensions.RoofType = BuildingDimensions.RoofTypes.DuoPitched Then
            ZoneColumn = New DataGridDuoZoneLabelColumn()
            With ZoneColumn
                .MappingName = "ZoneString"
                .HeaderText = "Zone"
                .ReadOnly = True
                .Width = 50
            End With
        Else
            ZoneColumn = New DataGridZoneLabelColumn()
            With ZoneColumn
                .MappingName = "ZoneString"
                .HeaderText = "Zone"
                .ReadOnly = True
                .Width = 50
            End With
        End If

        With tsFaces
            .AllowSorting = False
            .RowHeadersVisible = False
            ' This must match the name the DataGrid reports for the bound
            ' ExternalPressureCoefficientZones list, or the grid ignores the style and shows its
            ' default columns.
            .MappingName = "ExternalPressureCoefficientZones"
            .GridColumnStyles.Add(ZoneColumn)
            .GridColumnStyles.Add(ExternalPressureCoefficientColumn)
            .GridColumnStyles.Add(q_Col)
            .GridColumnStyles.Add(CaePressure_Col)
            .GridColumnStyles.Add(Cpe_P_Col)
            .GridColumnStyles.Add(Cpe_S_Col)
            .GridColumnStyles.Add(ApplyLoads)
        End With

        ' Turning navigation off keeps users on the zone rows rather than letting them follow
        ' child links.
        With dg
            .CaptionVisible = False
            .AllowSorting = False
            .AllowNavigation = False
            .TableStyles.Add(tsFaces)
        End With

    End Sub

    ''' <summary>
    ''' Editable text column, used for the overridden Cpe values.
    ''' </summary>
    Private Function DoTextColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle

        Dim col As DataGridColumnStyle = New DataGridTextBoxColumn()

        With DirectCast(col, DataGridTextBoxColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = False
            .Width = Width
        End With

        Return col

    End Function

    Private Function DoTextNumberColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle

        Dim col As DataGridColumnStyle = New DataGridNumericTextBoxColumn()

        With DirectCast(col, DataGridNumericTextBoxColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = False
            .Width = Width
        End With

        Return col

    End Function

    ''' <summary>
    ''' Read-only label column, used for display-only values such as zone sizes and applied loads.
    ''' </summary>
    Private Function DoColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle

        Dim col As DataGridColumnStyle = New DataGridLabelColumn()

        With DirectCast(col, DataGridLabelColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = True
            .Width = Width
        End With

        Return col

    End Function

    ''' <summary>
    ''' Read-only column for the dynamic pressure q, drawn by the pressure label column type.
    ''' </summary>
    Private Function DoPressureColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle

        Dim col As DataGridColumnStyle = New DataGridPressureLabelColumn()

        With DirectCast(col, DataGridPressureLabelColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = True
            .Width = Width
        End With

        Return col

    End Function

    ''' <summary>
    ''' Read-only double column with RoundingPlaces set to 3, used for Cae and the calculated Cpe
    ''' values.
    ''' </summary>
    Private Function DoDoubleColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle

        Dim col As DataGridColumnStyle = New DataGridDoubleLabelColumn()

        With DirectCast(col, DataGridDoubleLabelColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = True
            .RoundingPlaces = 3
            .Width = Width
        End With

        Return col

    End Function

#End Region

#Region " Databinding"

    ''' <summary>
    ''' Clearing DataSource first makes the grid drop its old binding before it takes the new list.
    ''' Index is the face (0 to 3, one per tab) within the frame selected in cmbFrame.
    ''' </summary>
    Private Sub SetDataSource(ByVal dg As DataGrid, ByVal Index As Integer)
        With dg
            .DataSource = Nothing
            .DataSource = prjEPCO.RoofExternalPressureCoefficientFrames(cmbFrame.SelectedIndex).ExternalPressureCoefficientFaces(Index).ExternalPressureCoefficientZones
            .Refresh()
        End With
    End Sub

#End Region

#Region " Control Events"

    ''' <summary>
    ''' A new frame rebinds every face, not just the visible one. It also refreshes the diagram,
    ''' because the face 1 and face 3 diagrams depend on whether the frame is first or last.
    ''' </summary>
    Private Sub cmbFrame_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFrame.SelectedIndexChanged
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
        'Get correct image if required
        GetResourceName()
    End Sub

    ''' <summary>
    ''' Stores the flag on the frame collection, which CreateTableStyles reads. Styles are rebuilt
    ''' before the grids are rebound so the Cpe columns switch between editable and read-only.
    ''' </summary>
    Private Sub chkOverride_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverride.CheckedChanged
        prjEPCO.RoofExternalPressureCoefficientFrames.OverrideCalculatedResults = chkOverride.Checked
        CreateTableStyles(dgFace1)
        CreateTableStyles(dgFace2)
        CreateTableStyles(dgFace3)
        CreateTableStyles(dgFace4)
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)
    End Sub

    ''' <summary>
    ''' Each tab has its own diagram.
    ''' </summary>
    Private Sub tabFaces_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFaces.SelectedIndexChanged
        'Show Diagram
        GetResourceName()
    End Sub

    ''' <summary>
    ''' Builds a diagram file name from the roof type, the pitch sign, the selected face tab and the
    ''' frame position, then shows it. For example, a duo roof with both pitches at 5 degrees, tab 3
    ''' selected and the last of 4 frames chosen gives DuoPlusFace3EndBay.png.
    ''' </summary>
    Private Sub GetResourceName()
        Dim ResourceName As String

        Dim Project As Project = Evriria.Solrorel.Design.Projects.Project.SharedInstance

        If Project IsNot Nothing Then
            Select Case Project.BuildingDimensions.RoofType
                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.DuoPitched
                    ResourceName = "Duo"

                    'Project is negative pitch (upside down)
                    If Project.BuildingDimensions.Face1RoofPitch_degrees < 0 Then

                        ' Tabs are zero-based and faces are numbered from 1. Face 1 uses the
                        ' end-bay diagram for the first frame, and face 3 uses it for the last
                        ' frame.
                        Select Case tabFaces.SelectedIndex + 1
                            Case 1
                                If cmbFrame.SelectedIndex = 0 Then
                                    ResourceName = "DuoMinusFace1EndBay"
                                Else
                                    ResourceName = "DuoMinusFace1SecondPlusBay"
                                End If
                            Case 2
                                ResourceName = "DuoMinusFace2"
                            Case 3
                                If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                    ResourceName = "DuoMinusFace3EndBay"
                                Else
                                    ResourceName = "DuoMinusFace3SecondPlusBay"
                                End If
                            Case 4
                                ResourceName = "DuoMinusFace4"
                        End Select

                        'Project is positive pitch (right way around)
                    ElseIf Project.BuildingDimensions.Face1RoofPitch_degrees > 0 Then

                        ' A pitch difference of 10 degrees or more selects the Unequal diagrams
                        ' for faces 1 and 3, while faces 2 and 4 keep the equal-pitch ones. At
                        ' exactly 10 this picks Unequal, while the footer warning appears only
                        ' above 10.
                        If Math.Abs(Project.BuildingDimensions.Face1RoofPitch_degrees - Project.BuildingDimensions.Face3RoofPitch_degrees) >= 10.0F Then

                            Select Case tabFaces.SelectedIndex + 1
                                Case 1
                                    If cmbFrame.SelectedIndex = 0 Then
                                        ResourceName = "UnequalDuoPlusFace1EndBay"
                                    Else
                                        ResourceName = "UnequalDuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    ResourceName = "DuoPlusFace2"
                                Case 3
                                    If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                        ResourceName = "UnequalDuoPlusFace3EndBay"
                                    Else
                                        ResourceName = "UnequalDuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    ResourceName = "DuoPlusFace4"
                            End Select

                        Else
                            Select Case tabFaces.SelectedIndex + 1
                                Case 1
                                    If cmbFrame.SelectedIndex = 0 Then
                                        ResourceName = "DuoPlusFace1EndBay"
                                    Else
                                        ResourceName = "DuoPlusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    ResourceName = "DuoPlusFace2"
                                Case 3
                                    If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                        ResourceName = "DuoPlusFace3EndBay"
                                    Else
                                        ResourceName = "DuoPlusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    ResourceName = "DuoPlusFace4"
                            End Select
                        End If
                    End If

                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    ' Flat roof variants are named only by edge type and face number. For example,
                    ' tab 2 on a parapet roof gives FlatRoofParapetFace2.
                    ResourceName = String.Format("FlatRoofCurvedFace{0}", tabFaces.SelectedIndex + 1)
                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.FlatWithMansardEaves
                    ResourceName = String.Format("FlatRoofMansardFace{0}", tabFaces.SelectedIndex + 1)
                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.FlatWithParapets
                    ResourceName = String.Format("FlatRoofParapetFace{0}", tabFaces.SelectedIndex + 1)
                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    ResourceName = String.Format("FlatRoofSharpFace{0}", tabFaces.SelectedIndex + 1)
                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.Hipped
                    ResourceName = "Hipped"
                    ' A hipped pitch of zero leaves the name as Hipped, just as a duo face 1 pitch
                    ' of zero leaves Duo.
                    If Project.BuildingDimensions.HippedRoofPitch_degrees < 0 Then 'Upside down
                        ResourceName = String.Format("{0}MinusFace{1}", ResourceName, tabFaces.SelectedIndex + 1)
                    ElseIf Project.BuildingDimensions.HippedRoofPitch_degrees > 0 Then 'Upright
                        ResourceName = String.Format("{0}PlusFace{1}", ResourceName, tabFaces.SelectedIndex + 1)
                    End If

                Case Evriria.Solrorel.Design.Projects.BuildingDimensions.RoofTypes.MonoPitched
                    ResourceName = String.Format("MonoFace{0}", tabFaces.SelectedIndex + 1)

            End Select
            ' The extension is appended to every name before it is looked up among the embedded
            ' resources.
            ResourceName = String.Format("{0}.png", ResourceName)

            ShowImage(ResourceName)
        End If

    End Sub

#Region " Draw Image"

    ''' <summary>
    ''' Replaces any diagram already drawn, sizes the drawing surface to the image's position and
    ''' size, then repaints.
    ''' </summary>
    Private Sub ShowImage(ByVal ResourceName As String)
        If ResourceName IsNot Nothing Then
            ' The image is built from the stream that GetResource returns for the name.
            Dim igLogo As ImageGraphic = New Evriria.Solrorel.Design.Controls.ImageGraphic(GetResource(ResourceName))
            DesignView1.DrawingObjects.Clear()
            DesignView1.SurfaceBounds = New Rectangle(igLogo.Position, igLogo.Size)
            DesignView1.DrawingObjects.Add(igLogo)
            DesignView1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Searches this assembly's embedded resources for the namespace-prefixed name. For example,
    ''' DuoPlusFace2.png is looked up as Evriria.Solrorel.Design.Windows.Forms.DuoPlusFace2.png, and
    ''' the match must be exact. Returns Nothing when no resource matches.
    ''' </summary>
    Public Function GetResource(ByVal ResourceName As String) As IO.Stream

        Dim res() As String = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames()

        For i As Integer = 0 To res.Length - 1

            If res(i) = "Evriria.Solrorel.Design.Windows.Forms." & ResourceName Then _
                Return System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(res(i))

        Next

        Return Nothing

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Enters a grid at row 0 in the Cpe (Pressure) column and focuses that column's editing text
    ''' box, so typing changes the value at once.
    ''' </summary>
    Private Function FocusForwardGrid(ByVal dgGrid As DataGrid) As Boolean
        dgGrid.Focus()
        dgGrid.CurrentCell = New DataGridCell(0, 4)
        DirectCast(dgGrid.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn).TextBox.Focus()
        Return True
    End Function

    ''' <summary>
    ''' Forward order within a grid is Pressure then Suction for each row. For example, with 3
    ''' zones, Tab from row 2 Suction resets the current cell to row 0 Pressure and focuses Next or
    ''' OK. Returns False when neither Cpe editor is focused.
    ''' </summary>
    Private Function FocusForwardColumn(ByVal dgGrid As DataGrid) As Boolean

        If DirectCast(dgGrid.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn).TextBox.Focused = True Then
            dgGrid.CurrentCell = New DataGridCell(dgGrid.CurrentCell.RowNumber, 5)
            DirectCast(dgGrid.TableStyles(0).GridColumnStyles(5), DataGridTextBoxColumn).TextBox.Focus()
            Return True
        ElseIf DirectCast(dgGrid.TableStyles(0).GridColumnStyles(5), DataGridTextBoxColumn).TextBox.Focused = True Then
            ' The last row is Count - 1 of the zone list bound to this grid.
            If dgGrid.CurrentCell.RowNumber = DirectCast(dgGrid.DataSource, ExternalPressureCoefficientZones).Count - 1 Then
                dgGrid.CurrentCell = New DataGridCell(0, 4)
                If TypeOf Me.Parent.Parent Is WizardContainer Then
                    DirectCast(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                Else
                    DirectCast(Me.Parent.Parent, PageContainer).btnOK.Focus()
                End If
            Else
                dgGrid.CurrentCell = New DataGridCell(dgGrid.CurrentCell.RowNumber + 1, 4)
                DirectCast(dgGrid.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn).TextBox.Focus()
            End If
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Sends the forward step to the grid on the selected tab.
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
    ''' With ContainerFocus, the grid is entered from the button at the last row's Suction cell.
    ''' Otherwise Suction moves to the same row's Pressure, and Pressure moves to the previous row's
    ''' Suction or, on row 0, back to the tab strip. For example, with 3 zones, Shift+Tab from OK
    ''' lands on row 2 Suction.
    ''' </summary>
    Private Function FocusBackwardColumn(ByVal dgGrid As DataGrid, ByVal ContainerFocus As Boolean) As Boolean

        If ContainerFocus Then
            dgGrid.Focus()
            dgGrid.CurrentCell = New DataGridCell(DirectCast(dgGrid.DataSource, ExternalPressureCoefficientZones).Count - 1, 5)
            DirectCast(dgGrid.TableStyles(0).GridColumnStyles(5), DataGridTextBoxColumn).TextBox.Focus()
            Return True
        ElseIf DirectCast(dgGrid.TableStyles(0).GridColumnStyles(5), DataGridTextBoxColumn).TextBox.Focused = True Then
            dgGrid.CurrentCell = New DataGridCell(dgGrid.CurrentCell.RowNumber, 4)
            DirectCast(dgGrid.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn).TextBox.Focus()
            Return True
        ElseIf DirectCast(dgGrid.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn).TextBox.Focused = True Then
            If dgGrid.CurrentCell.RowNumber = 0 Then
                tabFaces.Focus()
            Else
                dgGrid.CurrentCell = New DataGridCell(dgGrid.CurrentCell.RowNumber - 1, 5)
                DirectCast(dgGrid.TableStyles(0).GridColumnStyles(5), DataGridTextBoxColumn).TextBox.Focus()
            End If
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Sends the backward step to the grid on the selected tab.
    ''' </summary>
    Private Function CheckDataGridPositionBackward(ByVal SelectedIndex As Integer, ByVal ContainerFocus As Boolean) As Boolean

        Select Case tabFaces.SelectedIndex
            Case 0
                Return FocusBackwardColumn(dgFace1, ContainerFocus)
            Case 1
                Return FocusBackwardColumn(dgFace2, ContainerFocus)
            Case 2
                Return FocusBackwardColumn(dgFace3, ContainerFocus)
            Case 3
                Return FocusBackwardColumn(dgFace4, ContainerFocus)
        End Select

    End Function

End Class

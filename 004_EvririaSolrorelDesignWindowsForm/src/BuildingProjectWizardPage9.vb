Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Reports
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Drawing

''' <summary>
''' Wizard page that shows the overall applied wind loads for one frame at a time, with one grid per
''' wind direction and a zone diagram picked from the roof geometry, the selected face tab and the
''' selected frame.
''' </summary>
Public Class BuildingProjectWizardPage9
    Inherits WizardPageFormBase

    ''' <summary>
    ''' Cached reference to the shared project's wind loads, set when the page is shown;
    ''' SetDataSource reads it, so the frame combo must not be changed before that assignment.
    ''' </summary>
    Dim prjRoof As OverallAppliedWindLoads

    Public Sub New()
        MyBase.New(9, 8, 10, "Building Project Wizard", "Overall Applied Wind Loads", "View the overall applied wind loads of each frame's roof zones")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Keeps Tab and Shift+Tab moving between this page and the host's buttons; in every other case
    ''' the key is passed on to the base class for normal processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                ' The tab strip is the last stop on the page, so Tab from it jumps to Next in a
                ' wizard or OK in a page container.
                If tabFaces.Focused Then
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        ' Any grandparent that is not a WizardContainer is treated as a
                        ' PageContainer.
                        CType(Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    Return True
                End If
            ' Matches exactly Shift+Tab; with Ctrl or Alt also held, keyData differs and this case
            ' is skipped.
            Case Keys.Tab Or Keys.Shift
                If cmbFrame.Focused Then
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                ElseIf tabFaces.Focused AndAlso Not cmbFrame.Enabled Then
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Always lets the wizard move on; this page holds no input that needs checking.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean
        Return True
    End Function

    Public Overrides Function BackValidation() As Boolean
        ' Clears the purlin note this page writes into the shared footer, so the previous page
        ' does not show it.
        FooterText = ""
        Return True
    End Function

    ''' <summary>
    ''' Writes the purlin choice into the shared project before any calculation runs, so that run
    ''' uses the current checkbox state.
    ''' </summary>
    Public Overrides Function FinishValidation() As Boolean
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'set the apply wind pressures to purlins , then calculate the design
        Project.SharedInstance.OverallAppliedWindLoads.ApplyWindPressuresToPurlins = ApplyWindPressuresToPurlinsCheckBox.Checked

        'Do the design calculations automatically, if that option is selected by the user
        Dim explorer As ProjectExplorer = CType(ParentForm.Owner, ProjectExplorer)
        ' ParentForm.Owner is cast to ProjectExplorer, so this page expects to be owned by one;
        ' without automatic calculation the design is only flagged as dirty.
        If explorer.AutomaticDesignCalculations Then
            explorer.DesignCalculations()
        Else
            'Otherwise, just set the IsDesignDirty property to True
            Project.SharedInstance.IsDesignDirty = True
        End If

        ' The cursor is reset only on this path; an exception from the calculation would leave the
        ' wait cursor showing.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return True
    End Function

    ''' <summary>
    ''' OK in a page container does the same work as Finish in the wizard.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean
        Return FinishValidation()
    End Function

    ''' <summary>
    ''' Prepares the page each time it is shown: Finish is offered, frames and grids are filled when
    ''' wind loads exist, and the checkbox and footer are synced from the project.
    ''' </summary>
    Private Sub BuildingProjectWizardPage6_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow

        ' set the Dialog Box Availability
        OnNextStateChanged(New NextStateChangedEventArgs(NextState.FinishButton))

        ' Must be assigned before cmbFrame.SelectedIndex is set below, because that raises the
        ' handler that binds the grids from this field.
        prjRoof = Project.SharedInstance.OverallAppliedWindLoads

        ' With no calculated frames there is nothing to bind, so the else branch disables and
        ' empties every grid instead.
        If prjRoof.RoofOverallAppliedWindLoadFrames.Count > 0 Then
            cmbFrame.Items.Clear()
            ' Frame numbers start at 1 while combo indexes start at 0; each index is used directly
            ' into RoofOverallAppliedWindLoadFrames, so that list needs at least NumberOfFrames
            ' entries.
            For i As Integer = 1 To Project.SharedInstance.BuildingDimensions.NumberOfFrames
                cmbFrame.Items.Add(i)
            Next
            ' After Clear the index is -1, so setting 0 raises SelectedIndexChanged, which binds
            ' all four grids to frame 1 and draws its diagram.
            cmbFrame.SelectedIndex = 0

            ' Table styles are built after binding; the grids pick them up when the mapping name
            ' matches.
            CreateTableStyles(dgFace1)
            CreateTableStyles(dgFace2)
            CreateTableStyles(dgFace3)
            CreateTableStyles(dgFace4)

            ' Redraws the diagram now that the combo has its final item count, which the end-bay
            ' checks in LoadResource rely on.
            LoadResource()

            ' A single frame, or a flat roof, leaves nothing to choose, so the combo is disabled
            ' and focus starts on the tab strip.
            If cmbFrame.Items.Count = 1 Or Project.SharedInstance.BuildingDimensions.FlatRoofType Then
                cmbFrame.Enabled = False
                tabFaces.Focus()
            Else
                cmbFrame.Enabled = True
                cmbFrame.Focus()
            End If
        Else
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

        ' Runs on both branches, so the checkbox always reflects the stored purlin setting.
        ApplyWindPressuresToPurlinsCheckBox.Checked = prjRoof.ApplyWindPressuresToPurlins

        FooterText = "Note: Wind suction values are applied automatically to purlins, to include pressure values see above."
    End Sub

    ''' <summary>
    ''' Finds the host's footer label by walking PageParent (a Panel), its parent Form, a control
    ''' named "Footer" and then its child named "FooterLabel"; returns Nothing if any step is
    ''' missing.
    ''' </summary>
    Private ReadOnly Property FooterControl() As Control
        Get
            Dim con As Control
            Dim paretForm As Form
            Dim pc As Panel = CType(PageParent, Panel)

            If Not pc Is Nothing Then
                paretForm = CType(pc.Parent, Form)
                If Not paretForm Is Nothing Then
                    For Each con In paretForm.Controls
                        If con.Name = "Footer" Then
                            For Each childCon As Control In con.Controls
                                If childCon.Name = "FooterLabel" Then
                                    Return childCon
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reading with no footer found gives an empty string and writing is silently ignored, so the
    ''' page also works in hosts without a footer.
    ''' </summary>
    Private Property FooterText() As String
        Get
            Dim fc As Control = FooterControl
            If fc Is Nothing Then
                Return ""
            Else
                Return FooterControl.Text
            End If
        End Get
        Set(ByVal value As String)
            Dim fc As Control = FooterControl
            If Not fc Is Nothing Then
                fc.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebinds all four grids for the newly chosen frame; grid n shows face index n-1, matching tab
    ''' n.
    ''' </summary>
    Private Sub cmbFrame_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFrame.SelectedIndexChanged
        SetDataSource(dgFace1, 0)
        SetDataSource(dgFace2, 1)
        SetDataSource(dgFace3, 2)
        SetDataSource(dgFace4, 3)

        LoadResource()
    End Sub

    ''' <summary>
    ''' Switching tabs changes only the diagram, because all four grids are already bound for the
    ''' current frame.
    ''' </summary>
    Private Sub tabFaces_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFaces.SelectedIndexChanged
        LoadResource()
    End Sub

    ''' <summary>
    ''' Builds a read-only, non-sortable style with columns for zone label, zone size, and external,
    ''' internal and overall loads, in that order.
    ''' </summary>
    Private Sub CreateTableStyles(ByVal dg As DataGrid)
        ' Adding a second style with the same mapping name would throw, and this runs every time
        ' the page is shown, so old styles are removed first.
        dg.TableStyles.Clear()

        Dim zonecol As DataGridColumnStyle
        Dim extcol As DataGridColumnStyle
        Dim intcol As DataGridColumnStyle
        Dim overallcol As DataGridColumnStyle
        Dim wizardHeaderStyle As DataGridTableStyle = New DataGridTableStyle()

        'Code to show the dimensions
        zonecol = DoColumn("ZoneDimensionsString", "Zone Width And Depth", 150)

        'External appliedLoad Column
        extcol = DoColumn("ExternalAppliedLoads", "External Applied Loads", 150)
        intcol = DoColumn("InternalAppliedLoads", "Internal Applied Loads", 150)
        overallcol = DoColumn("OverallAppliedLoads", "Overall Applied Loads", 150)

        Dim Dcol As DataGridColumnStyle
        ' Duo roofs get their own zone label column type; every other roof type uses the standard
        ' label column.
        If Project.SharedInstance.BuildingDimensions.RoofType = BuildingDimensions.RoofTypes.DuoPitched Then
            Dcol = New DataGridDuoZoneLabelColumn

            With Dcol
                .MappingName = "ZoneString"
                .HeaderText = "Zone"
                .ReadOnly = True
                .Width = 50
            End With
        Else
            Dcol = New DataGridZoneLabelColumn

            With Dcol
                .MappingName = "ZoneString"
                .HeaderText = "Zone"
                .ReadOnly = True
                .Width = 50
            End With
        End If


        'Now set the table style to it
        With wizardHeaderStyle
            .AllowSorting = False
            .RowHeadersVisible = False
            ' The style takes effect only when this name matches the list name the grid derives
            ' from the bound zone collection.
            .MappingName = "OverallAppliedWindLoadZones"

            .GridColumnStyles.Add(Dcol)
            .GridColumnStyles.Add(zonecol)
            .GridColumnStyles.Add(extcol)
            .GridColumnStyles.Add(intcol)
            .GridColumnStyles.Add(overallcol)
        End With

        ' set the table style
        With dg
            .CaptionVisible = False
            .AllowSorting = False
            .AllowNavigation = False
            .TableStyles.Add(wizardHeaderStyle)
        End With
    End Sub

    ''' <summary>
    ''' Creates a read-only label column bound to one property of a zone row.
    ''' </summary>
    Private Function DoColumn(ByVal MappingName As String, ByVal HeaderText As String, ByVal Width As Integer) As DataGridColumnStyle
        Dim column As DataGridColumnStyle

        column = New Evriria.Windows.Forms.DataGridLabelColumn

        With CType(column, Evriria.Windows.Forms.DataGridLabelColumn)
            .MappingName = MappingName
            .HeaderText = HeaderText
            .ReadOnly = True
            .Width = Width
        End With

        Return column
    End Function

    ''' <summary>
    ''' Clearing the source first forces the grid to drop its old binding before the zones of face
    ''' Index for the selected frame are attached.
    ''' </summary>
    Private Sub SetDataSource(ByVal dg As DataGrid, ByVal Index As Integer)
        dg.DataSource = Nothing
        dg.DataSource = prjRoof.RoofOverallAppliedWindLoadFrames(cmbFrame.SelectedIndex).OverallAppliedWindLoadFaces(Index).OverallAppliedWindLoadZones
        dg.Refresh()
    End Sub

    ''' <summary>
    ''' Picks the diagram file name from roof type, pitch sign, face tab and frame position, then
    ''' shows it.
    ''' </summary>
    Private Sub LoadResource()
        Dim prj As Project = Project.SharedInstance

        Dim resourceName As String
        If Not prj Is Nothing Then
            With prj.BuildingDimensions
                Select Case prj.BuildingDimensions.RoofType
                    Case BuildingDimensions.RoofTypes.DuoPitched
                        resourceName = "Duo"
                        ' A negative Face1 pitch selects the Minus set; zero pitch falls through
                        ' both tests and keeps the bare prefix, giving Duo.png.
                        If .Face1RoofPitch_degrees < 0 Then
                            Select Case tabFaces.SelectedIndex + 1
                                Case 1
                                    ' For face 1 the end bay is the first frame; for face 3 it is
                                    ' the last frame, checked further down.
                                    If cmbFrame.SelectedIndex = 0 Then
                                        resourceName = "DuoMinusFace1EndBay"
                                    Else
                                        resourceName = "DuoMinusFace1SecondPlusBay"
                                    End If
                                Case 2
                                    resourceName = "DuoMinusFace2"
                                Case 3
                                    If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                        resourceName = "DuoMinusFace3EndBay"
                                    Else
                                        resourceName = "DuoMinusFace3SecondPlusBay"
                                    End If
                                Case 4
                                    resourceName = "DuoMinusFace4"
                            End Select
                        ElseIf .Face1RoofPitch_degrees > 0 Then
                            ' Pitches differing by 10 degrees or more use the Unequal set for
                            ' faces 1 and 3; for example Face1 at 15 and Face3 at 3 differ by 12,
                            ' so tab 3 on the last of five frames gives
                            ' UnequalDuoPlusFace3EndBay.png. Faces 2 and 4 ignore the difference.
                            If Math.Abs(.Face1RoofPitch_degrees - .Face3RoofPitch_degrees) >= 10 Then
                                Select Case tabFaces.SelectedIndex + 1
                                    Case 1
                                        If cmbFrame.SelectedIndex = 0 Then
                                            resourceName = "UnequalDuoPlusFace1EndBay"
                                        Else
                                            resourceName = "UnequalDuoPlusFace1SecondPlusBay"
                                        End If
                                    Case 2
                                        resourceName = "DuoPlusFace2"
                                    Case 3
                                        If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                            resourceName = "UnequalDuoPlusFace3EndBay"
                                        Else
                                            resourceName = "UnequalDuoPlusFace3SecondPlusBay"
                                        End If
                                    Case 4
                                        resourceName = "DuoPlusFace4"
                                End Select
                            Else
                                Select Case tabFaces.SelectedIndex + 1
                                    Case 1
                                        If cmbFrame.SelectedIndex = 0 Then
                                            resourceName = "DuoPlusFace1EndBay"
                                        Else
                                            resourceName = "DuoPlusFace1SecondPlusBay"
                                        End If
                                    Case 2
                                        resourceName = "DuoPlusFace2"
                                    Case 3
                                        If cmbFrame.SelectedIndex = cmbFrame.Items.Count - 1 Then
                                            resourceName = "DuoPlusFace3EndBay"
                                        Else
                                            resourceName = "DuoPlusFace3SecondPlusBay"
                                        End If
                                    Case 4
                                        resourceName = "DuoPlusFace4"
                                End Select
                            End If
                        End If
                    Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                        ' Flat roof diagrams depend only on the face, e.g. tab 2 on a parapet roof
                        ' gives FlatRoofParapetFace2.png.
                        resourceName = String.Format("FlatRoofCurvedFace{0}", tabFaces.SelectedIndex + 1)
                    Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                        resourceName = String.Format("FlatRoofMansardFace{0}", tabFaces.SelectedIndex + 1)
                    Case BuildingDimensions.RoofTypes.FlatWithParapets
                        resourceName = String.Format("FlatRoofParapetFace{0}", tabFaces.SelectedIndex + 1)
                    Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                        resourceName = String.Format("FlatRoofSharpFace{0}", tabFaces.SelectedIndex + 1)
                    Case BuildingDimensions.RoofTypes.Hipped
                        resourceName = "Hipped"
                        ' A hipped roof with zero pitch keeps the plain Hipped name, giving
                        ' Hipped.png.
                        If .HippedRoofPitch_degrees < 0 Then
                            resourceName = String.Format("{0}MinusFace{1}", resourceName, tabFaces.SelectedIndex + 1)
                        ElseIf .HippedRoofPitch_degrees > 0 Then
                            resourceName = String.Format("{0}PlusFace{1}", resourceName, tabFaces.SelectedIndex + 1)
                        End If
                    Case BuildingDimensions.RoofTypes.MonoPitched
                        resourceName = String.Format("MonoFace{0}", tabFaces.SelectedIndex + 1)
                End Select
                ' The extension is added for every roof type after the Select.
                resourceName = String.Format("{0}.png", resourceName)
                ShowImage(resourceName)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Replaces whatever the view holds with the single image, sizes the drawing surface to it and
    ''' zooms so the whole diagram fits.
    ''' </summary>
    Private Sub ShowImage(ByVal ResourceName As String)
        If Not ResourceName Is Nothing Then
            Dim img As New ImageGraphic(GetResource(ResourceName))

            DesignView1.DrawingObjects.Clear()
            DesignView1.SurfaceBounds = New System.Drawing.Rectangle(img.Position, img.Size)
            DesignView1.DrawingObjects.Add(img)
            DesignView1.ZoomAll()
            DesignView1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Looks up an embedded resource by exact, case-sensitive comparison with the
    ''' namespace-prefixed name and returns its stream, or Nothing when no name matches.
    ''' </summary>
    Function GetResource(ByVal ResourceName As String) As System.IO.Stream
        Dim arr() As String = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames()
        Dim i As Integer

        For i = 0 To arr.Length - 1
            If arr(i) = "Evriria.Solrorel.Design.Windows.Forms." & ResourceName Then
                Return Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(arr(i))
            End If
        Next
        Return Nothing
    End Function

End Class

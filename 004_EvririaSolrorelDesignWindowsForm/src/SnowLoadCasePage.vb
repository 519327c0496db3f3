Imports System.Reflection
Imports System.IO
Imports Evriria.Solrorel.Design.Controls

''' <summary>
''' Wizard page that edits one entry of the shared project's snow load cases. Controls are filled
''' from the model by UpdateControls. They are pushed back by UpdateObjects on focus loss, on
''' selection changes and on OK. A read-only diagram or snow map is shown in DesignView1. Location
''' and basic snow load belong to the shared SnowLoadCases collection, so every case page reads and
''' writes the same values.
''' </summary>
Public Class SnowLoadCasePage : Inherits WizardPageFormBase
    ''' <summary>
    ''' Declared WithEvents so that prjSnowLoadCases_BasicSnowLoadChanged can refresh the site snow
    ''' load box whenever the collection's basic load changes.
    ''' </summary>
    Private WithEvents prjSnowLoadCases As Evriria.Solrorel.Design.Projects.SnowLoadCases
    ''' <summary>
    ''' The case this page edits. It is taken from prjSnowLoadCases at index CaseNumber - 1 when the
    ''' page is shown, and UpdateObjects and UpdateControls both work on it.
    ''' </summary>
    Private prjSnowLoadCase As Evriria.Solrorel.Design.Projects.SnowLoadCase

    ''' <summary>
    ''' Resource name of the diagram for the selected scenario. It stays Nothing until a scenario is
    ''' chosen, and ShowImage then just clears the view. txt_GotFocus reuses it to bring the diagram
    ''' back after the snow map was shown.
    ''' </summary>
    Private CurrentImage As String
    ''' <summary>
    ''' Zoom mode shared by ShowImage and the resize handler. True fits the whole scenario diagram
    ''' and disables the view. False fits the snow map to its width and enables the view.
    ''' </summary>
    Private ZoomAll As Boolean

    Public Sub New()
        MyBase.New(1, 0, 0, "Snow Load Case", "Snow Load Case", "Enter the details of the snow load case")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The location and drift type lists that the show handler selects from.
        SetLocations()
        SetDriftTypes()

    End Sub

#Region " Form Properties "
    ''' <summary>
    ''' False while the page loads its controls from the model. Setting combo text then raises
    ''' SelectedIndexChanged, and the handlers check this flag so half-loaded controls are not
    ''' written back into the model.
    ''' </summary>
    Private _controlsInitialized As Boolean

    Private _caseNumber As Integer
    ''' <summary>
    ''' One-based case number. The page reads case CaseNumber - 1 from the collection, so case 1
    ''' maps to index 0.
    ''' </summary>
    Public Property CaseNumber() As Integer
        Get
            Return _caseNumber
        End Get
        Set(ByVal Value As Integer)
            ' Setting the same number again leaves the page name and description untouched.
            If Value = _caseNumber Then Exit Property
            _caseNumber = Value

            ' Set the page title to the case number
            _PageName = "Snow Load Case " & _caseNumber.ToString
            _PageDescription = "Snow Load Case " & _caseNumber.ToString
        End Set
    End Property
#End Region

#Region " Model Access "
    Private Sub SetLocations()
        With cboLocation.Items
            .Add("Aberdeen")
            .Add("Aberystwyth")
            .Add("Athlone")
            .Add("Bedford")
            .Add("Belfast")
            .Add("Birmingham")
            .Add("Bournemouth")
            .Add("Brighton")
            .Add("Bristol")
            .Add("Cardiff")
            .Add("Carlisle")
            .Add("Cork")
            .Add("Dublin")
            .Add("Dundalk")
            .Add("Dundee")
            .Add("Edinburgh")
            .Add("Galway")
            .Add("Glasgow")
            .Add("Holywell")
            .Add("Hull")
            .Add("Inverness")
            .Add("Ipswich")
            .Add("Kingscourt")
            .Add("Kingston-upon-Hull")
            .Add("Leeds")
            .Add("Leicester")
            .Add("Limerick")
            .Add("Liverpool")
            .Add("London")
            .Add("Manchester")
            .Add("Newcastle")
            .Add("Northampton")
            .Add("Norwich")
            .Add("Nottingham")
            .Add("Oban")
            .Add("Oxford")
            .Add("Perth")
            .Add("Plymouth")
            .Add("Preston")
            .Add("Sheffield")
            .Add("Sherburn")
            .Add("Stoke")
            .Add("Waterford")
            .Add("Westport")
            .Add("Wexford")
            .Add("York")
        End With
    End Sub

    Private Sub SetDriftTypes()
        With cboDriftType.Items
            .Add("Drift Across Building")
            .Add("Drift Along Building")
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the scenario list from the project's roof type and the drift type text. For
    ''' example, a mono pitch roof with 3 frames and drift across the building gets three items, but
    ''' with 1 frame the valley item is left out. Roof types not named here leave the list empty.
    ''' Each item text must match a case in GetDriftScenario exactly, since that text is the only
    ''' link to the enum.
    ''' </summary>
    Private Sub SetDriftScenarios()
        cboDriftScenario.Items.Clear()

        Select Case Evriria.Solrorel.Design.Projects.Project.SharedInstance.BuildingDimensions.RoofType
            Case Projects.BuildingDimensions.RoofTypes.DuoPitched, Projects.BuildingDimensions.RoofTypes.FlatWithSharpEaves, Projects.BuildingDimensions.RoofTypes.FlatWithMansardEaves, Projects.BuildingDimensions.RoofTypes.FlatWithCurvedEaves, Projects.BuildingDimensions.RoofTypes.FlatWithParapets
                If cboDriftType.Text = "Drift Across Building" Then
                    cboDriftScenario.Items.Add("Snow behind parapet at eaves")
                    cboDriftScenario.Items.Add("Snow in area of abrupt change of height")
                Else
                    cboDriftScenario.Items.Add("Snow in area of abrupt change of height")
                    cboDriftScenario.Items.Add("Snow drift behind parapet")
                End If

            Case Projects.BuildingDimensions.RoofTypes.MonoPitched

                If cboDriftType.Text = "Drift Across Building" Then
                    cboDriftScenario.Items.Add("Snow behind parapet at eaves")
                    cboDriftScenario.Items.Add("Snow in area of abrupt change of height, pitched roof")
                    If Evriria.Solrorel.Design.Projects.Project.SharedInstance.BuildingDimensions.NumberOfFrames > 1 Then cboDriftScenario.Items.Add("Drift in valleys multispan roof")
                Else
                    cboDriftScenario.Items.Add("Snow drift behind parapet")
                    cboDriftScenario.Items.Add("Snow in area of abrupt change of height")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Load sequence when the page is shown. The order matters: location and drift type are set
    ''' first, because the drift type decides which scenarios UpdateControls can select. The
    ''' initialized flag is raised only after every control holds model values.
    ''' </summary>
    Private Sub BuildingProjectWizardPage4_ShowWindow(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ShowWindow
        'Sets the next button
        OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))

        'Forces the snowloads to be recalculated
        Dim Project As Evriria.Solrorel.Design.Projects.Project = Evriria.Solrorel.Design.Projects.Project.SharedInstance

        prjSnowLoadCases = Project.SnowLoadCases
        ' Will throw if the collection holds fewer than CaseNumber cases.
        prjSnowLoadCase = prjSnowLoadCases.Item(_caseNumber - 1)

        _controlsInitialized = False

        ' Load the location box
        cboLocation.Text = prjSnowLoadCases.Location

        txtAltitude.Text = Project.Site.SiteAltitude_m.ToString

        ' Raises the drift type change, which rebuilds the scenario list and selects its first
        ' item. The scenario handler then zeroes the dimension boxes, so UpdateControls must run
        ' afterwards.
        cboDriftType.Text = DriftTypeText()

        UpdateControls()

        _controlsInitialized = True

        ' Writes the displayed basic load back to the shared collection, then shows the site load
        ' the collection derives from it.
        prjSnowLoadCases.BasicSnowLoad_Sb_kNm2 = txtBasicSnowLoad.Value
        txtSiteSnowLoad.Text = prjSnowLoadCases.SiteSnowLoad_So_kNm2.ToString

        ZoomAll = False
        ' The snow map is shown width-fitted first because location is the first entry on the
        ' page.
        ShowImage("BS6399 Snow Map.bmp")

        FooterText = "Warning - If roof layout has single purlins at half main purlin c/c in the end bays you must manually check the second and penultimate bay purlins for adequacy under snow along the purlin."
    End Sub

    ''' <summary>
    ''' Maps the drift type combo text back to the enum. The strings must match those added in
    ''' SetDriftTypes. Text matching neither case falls out of the Select, and the function returns
    ''' the enum's default value.
    ''' </summary>
    Private Function GetDriftType() As Evriria.Solrorel.Design.Projects.SnowLoadCase.DriftTypes
        Dim drift As String = cboDriftType.SelectedItem.ToString

        Select Case drift
            Case "Drift Along Building"
                Return Projects.SnowLoadCase.DriftTypes.DriftAlongBuilding
            Case "Drift Across Building"
                Return Projects.SnowLoadCase.DriftTypes.DriftAcrossBuilding
        End Select
    End Function

    ''' <summary>
    ''' Reverse of DriftScenarioText: maps the selected scenario text to the enum. A scenario with
    ''' no selected item makes SelectedItem Nothing before the Select is reached.
    ''' </summary>
    Private Function GetDriftScenario() As Evriria.Solrorel.Design.Projects.SnowLoadCase.DriftScenarios
        Dim Scenario As String = cboDriftScenario.SelectedItem.ToString

        Select Case Scenario
            Case "Drift in valleys multispan roof"
                Return Projects.SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof
            Case "Snow behind parapet at eaves"
                Return Projects.SnowLoadCase.DriftScenarios.SnowBehindParapetAtEaves
            Case "Snow in area of abrupt change of height, pitched roof"
                Return Projects.SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightPitchedRoof
            Case "Snow in area of abrupt change of height"
                Return Projects.SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof
            Case "Snow drift behind parapet"
                Return Projects.SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof
            Case "Significant obstruction on flat roof"
                Return Projects.SnowLoadCase.DriftScenarios.SignificantObstructionOnFlatRoof
            Case "Significant obstruction on pitched roof"
                Return Projects.SnowLoadCase.DriftScenarios.SignificantObstructionOnPitchedRoof
            Case "Snow on door canopy"
                Return Projects.SnowLoadCase.DriftScenarios.SnowOnDoorcanopy

        End Select
    End Function

    ''' <summary>
    ''' Copies the model into the controls. This includes the outputs the model computes (shape
    ''' coefficients, drift loads, lengths and widths), which sit in disabled boxes.
    ''' </summary>
    Private Sub UpdateControls()
        txtBasicSnowLoad.Text = Evriria.Solrorel.Design.Projects.Project.SharedInstance.SnowLoadCases.BasicSnowLoad_Sb_kNm2.ToString
        txtSiteSnowLoad.Text = Evriria.Solrorel.Design.Projects.Project.SharedInstance.SnowLoadCases.SiteSnowLoad_So_kNm2.ToString

        With prjSnowLoadCase
            ' Set before the dimensions because choosing a scenario zeroes all dimension boxes.
            ' Writing b1, b2 and the other dimensions afterwards keeps the stored values from
            ' being wiped.
            cboDriftScenario.Text = DriftScenarioText()
            txtB1.Text = .HorizontalDimension_b1_mm.ToString
            txtB2.Text = .HorizontalDimension_b2_mm.ToString
            txtB3.Text = .HorizontalDimension_b3_mm.ToString

            txtHo1.Text = .ObstructionVerticalHeights_ho1_mm.ToString
            txtHo2.Text = .ObstructionVerticalHeights_ho2_mm.ToString

            txtU1.Text = .ShapeCoefficient_u1.ToString
            txtSd1.Text = .DriftLoad_Sd1_kNm2.ToString
            txtLs1.Text = .DriftLength_Ls1_mm.ToString
            txtDriftWidth1.Text = .DriftWidth_Ws1_mm.ToString

            txtU2.Text = .ShapeCoefficient_u2.ToString
            txtSd2.Text = .DriftLoad_Sd2_kNm2.ToString
            txtLs2.Text = .DriftLength_Ls2_mm.ToString
            txtDriftWidth2.Text = .DriftWidth_Ws2_mm.ToString

        End With
    End Sub

    Private Function DriftTypeText() As String
        Select Case prjSnowLoadCase.DriftType
            Case Projects.SnowLoadCase.DriftTypes.DriftAlongBuilding : Return "Drift Along Building"
            Case Projects.SnowLoadCase.DriftTypes.DriftAcrossBuilding : Return "Drift Across Building"
        End Select
    End Function

    ''' <summary>
    ''' Turns the stored scenario into the exact text used in the scenario list. If that text is not
    ''' in the current list, the drop-down keeps its previous selection.
    ''' </summary>
    Private Function DriftScenarioText() As String
        Select Case prjSnowLoadCase.DriftScenario
            Case Projects.SnowLoadCase.DriftScenarios.DriftInValleysMultispanRoof : Return "Drift in valleys multispan roof"
            Case Projects.SnowLoadCase.DriftScenarios.SnowBehindParapetAtEaves : Return "Snow behind parapet at eaves"
            Case Projects.SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightPitchedRoof : Return "Snow in area of abrupt change of height, pitched roof"
            Case Projects.SnowLoadCase.DriftScenarios.SnowInAreaOfAbruptChangeOfHeightFlatOrMonopitchRoof : Return "Snow in area of abrupt change of height"
            Case Projects.SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof : Return "Snow drift behind parapet"
            Case Projects.SnowLoadCase.DriftScenarios.SignificantObstructionOnFlatRoof : Return "Significant obstruction on flat roof"
            Case Projects.SnowLoadCase.DriftScenarios.SignificantObstructionOnPitchedRoof : Return "Significant obstruction on pitched roof"
            Case Projects.SnowLoadCase.DriftScenarios.SnowOnDoorcanopy : Return "Snow on door canopy"
        End Select
    End Function

    ''' <summary>
    ''' Pushes user input into the model. Location and basic load go to the shared collection. Drift
    ''' type, scenario and dimensions go to this case. CInt turns each dimension box value into
    ''' whole millimetres.
    ''' </summary>
    Private Sub UpdateObjects()
        Evriria.Solrorel.Design.Projects.Project.SharedInstance.SnowLoadCases.Location = cboLocation.Text
        Evriria.Solrorel.Design.Projects.Project.SharedInstance.SnowLoadCases.BasicSnowLoad_Sb_kNm2 = txtBasicSnowLoad.Value

        With prjSnowLoadCase
            .DriftType = GetDriftType()
            .DriftScenario = GetDriftScenario()
            .HorizontalDimension_b1_mm = CInt(txtB1.Value)
            .HorizontalDimension_b2_mm = CInt(txtB2.Value)
            .HorizontalDimension_b3_mm = CInt(txtB3.Value)

            .ObstructionVerticalHeights_ho1_mm = CInt(txtHo1.Value)
            .ObstructionVerticalHeights_ho2_mm = CInt(txtHo2.Value)
        End With
    End Sub

#End Region

#Region " Overrides "
    ''' <summary>
    ''' Checks each enabled input box against its allowed range. The error count and message build
    ''' up across every call. The Is Nothing guard keeps only the first failing box, which gets
    ''' focus after one combined message box. Basic snow load must lie between 0.3 and 1.0.
    ''' </summary>
    Private Function CommonValidation() As Boolean
        Dim firstInvalid As Control
        Dim errorCount As Integer
        Dim errorMessage As String = ""
        Dim maxHeight As Integer

        errorCount = 0
        firstInvalid = Nothing

        If Not ValidateTextBox(errorCount, errorMessage, lblBasicSnowLoad, txtBasicSnowLoad, 0.3, 1.0) AndAlso firstInvalid Is Nothing Then firstInvalid = txtBasicSnowLoad
        If Not ValidateTextBox(errorCount, errorMessage, lblAltitude, txtAltitude, 0, 500000) AndAlso firstInvalid Is Nothing Then firstInvalid = txtAltitude
        If Not ValidateTextBox(errorCount, errorMessage, lblB1, txtB1, 1, 500000) AndAlso firstInvalid Is Nothing Then firstInvalid = txtB1

        ' Boxes that the current scenario disabled are skipped, so leftover zeros in them cannot
        ' fail validation.
        If txtB2.Enabled Then
            If Not ValidateTextBox(errorCount, errorMessage, lblB2, txtB2, 1, 500000) AndAlso firstInvalid Is Nothing Then firstInvalid = txtB2
        End If

        If txtB3.Enabled Then
            If Not ValidateTextBox(errorCount, errorMessage, lblB3, txtB3, 1, 500000) AndAlso firstInvalid Is Nothing Then firstInvalid = txtB3
        End If

        If txtHo1.Enabled Then
            maxHeight = 99999
            ' Drift along the building with snow drift behind a parapet caps Ho1 at 2500 mm
            ' instead of 99999.
            If GetDriftType() = Projects.SnowLoadCase.DriftTypes.DriftAlongBuilding AndAlso GetDriftScenario() = Projects.SnowLoadCase.DriftScenarios.SnowDriftBehindParapetFlatRoof Then
                maxHeight = 2500
            End If
            If Not ValidateTextBox(errorCount, errorMessage, lblHo1, txtHo1, 0, maxHeight) AndAlso firstInvalid Is Nothing Then firstInvalid = txtHo1
        End If

        If txtHo2.Enabled Then
            If Not ValidateTextBox(errorCount, errorMessage, lblHo2, txtHo2, 0, 99999) AndAlso firstInvalid Is Nothing Then firstInvalid = txtHo2
        End If

        If errorCount > 0 Then
            MsgBox(errorMessage, MsgBoxStyle.Critical, "Incorrect Values")
            If Not firstInvalid Is Nothing Then firstInvalid.Focus()
            Return False
        End If

        Return True
    End Function

    Public Overrides Function BackValidation() As Boolean
        Return True
    End Function

    ' Go to next page
    Public Overrides Function NextValidation() As Boolean
        ' Clears the end-bay purlin warning that was put in the footer when the page was shown.
        FooterText = ""

        Return CommonValidation()
    End Function

    Public Overrides Function FinishValidation() As Boolean
        Return True
    End Function

    Public Overrides Function OkValidation() As Boolean
        ' Shows a wait cursor, because a successful OK may run the whole design calculation.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If CommonValidation() Then
            UpdateObjects()

            ' The page's parent form must be owned by a ProjectExplorer, or this cast throws.
            Dim explorer As ProjectExplorer = CType(Me.ParentForm.Owner, ProjectExplorer)
            'Forces recalculation of the entire model raising events to update controls
            If explorer.AutomaticDesignCalculations Then explorer.DesignCalculations() Else Evriria.Solrorel.Design.Projects.Project.SharedInstance.IsDesignDirty = True
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each edit is written to the model and read straight back, so the computed drift values in
    ''' the disabled boxes refresh as soon as the user leaves a field.
    ''' </summary>
    Private Sub txtLostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDriftType.LostFocus, cboDriftScenario.LostFocus, txtB2.LostFocus, txtB1.LostFocus, txtBasicSnowLoad.LostFocus, txtB3.LostFocus, txtHo2.LostFocus, txtHo1.LostFocus, txtDriftWidth1.LostFocus, txtDriftWidth2.LostFocus
        UpdateObjects()
        UpdateControls()
    End Sub

    ''' <summary>
    ''' Looks up the basic snow load for the chosen location. For example, selecting York gives 0.6,
    ''' which shows as "0.6". A name missing from this table leaves Value at 0, which is below the
    ''' 0.3 minimum that CommonValidation enforces.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLocation.SelectedIndexChanged
        ' Set the basic snow load based on the location selected
        Dim Value As Double

        Select Case cboLocation.Text
            Case "Aberdeen" : Value = 0.8
            Case "Aberystwyth" : Value = 0.3
            Case "Athlone" : Value = 0.3
            Case "Bedford" : Value = 0.4
            Case "Belfast" : Value = 0.5
            Case "Birmingham" : Value = 0.5
            Case "Bournemouth" : Value = 0.4
            Case "Brighton" : Value = 0.4
            Case "Bristol" : Value = 0.4
            Case "Cardiff" : Value = 0.3
            Case "Carlisle" : Value = 0.5
            Case "Cork" : Value = 0.4
            Case "Dublin" : Value = 0.4
            Case "Dundalk" : Value = 0.4
            Case "Dundee" : Value = 0.5
            Case "Edinburgh" : Value = 0.5
            Case "Galway" : Value = 0.4
            Case "Glasgow" : Value = 0.5
            Case "Holywell" : Value = 0.4
            Case "Hull" : Value = 0.6
            Case "Inverness" : Value = 0.8
            Case "Ipswich" : Value = 0.5
            Case "Kingscourt" : Value = 0.4
            Case "Kingston-upon-Hull" : Value = 0.6
            Case "Leeds" : Value = 0.6
            Case "Leicester" : Value = 0.5
            Case "Limerick" : Value = 0.3
            Case "Liverpool" : Value = 0.5
            Case "London" : Value = 0.4
            Case "Manchester" : Value = 0.5
            Case "Newcastle" : Value = 0.8
            Case "Northampton" : Value = 0.5
            Case "Norwich" : Value = 0.5
            Case "Nottingham" : Value = 0.6
            Case "Oban" : Value = 0.4
            Case "Oxford" : Value = 0.4
            Case "Perth" : Value = 0.6
            Case "Plymouth" : Value = 0.3
            Case "Preston" : Value = 0.5
            Case "Sheffield" : Value = 0.6
            Case "Sherburn" : Value = 0.6
            Case "Stoke" : Value = 0.5
            Case "Waterford" : Value = 0.4
            Case "Westport" : Value = 0.3
            Case "Wexford" : Value = 0.4
            Case "York" : Value = 0.6
        End Select

        txtBasicSnowLoad.Text = Value.ToString

        ' During page load the table value is not pushed, because UpdateControls overwrites it
        ' with the stored load anyway.
        If _controlsInitialized Then
            UpdateObjects()
            UpdateControls()
        End If
    End Sub

    ''' <summary>
    ''' First restores the default enabled state: b3, Ho2 and drift 2 off, b2 on. It zeroes every
    ''' dimension so values from the previous scenario do not carry over, then enables the extra
    ''' inputs the chosen scenario needs and picks its diagram.
    ''' </summary>
    Private Sub cboDriftScenario_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDriftScenario.SelectedIndexChanged

        lblB3.Enabled = False
        txtB3.Enabled = False
        txtB2.Enabled = True
        lblB2.Enabled = True
        txtHo2.Enabled = False
        lblHo2.Enabled = False

        txtB1.Text = "0"
        txtB2.Text = "0"
        txtB3.Text = "0"
        txtHo1.Text = "0"
        txtHo2.Text = "0"
        txtDriftWidth1.Text = "0"
        txtDriftWidth2.Text = "0"

        ' The zeroed dimensions are pushed to the model before the scenario's enabling is applied.
        ' The model therefore recalculates with the new scenario and zero dimensions.
        If _controlsInitialized Then
            UpdateObjects()
            UpdateControls()
        End If

        grpSnowDrift2.Enabled = False

        ' Show the image for the drift scenario

        Dim ResourceName As String = cboDriftScenario.SelectedItem.ToString
        ' Valley drift and obstruction on a pitched roof need b3, Ho2 and the second drift.
        ' Obstruction on a flat roof needs only Ho2 and the second drift. Snow drift behind a
        ' parapet drops b2.
        If ResourceName = "Drift in valleys multispan roof" Then
            txtB3.Enabled = True
            lblB3.Enabled = True
            txtHo2.Enabled = True
            lblHo2.Enabled = True
            grpSnowDrift2.Enabled = True
            CurrentImage = "DriftInValleysMultispan.png"

        ElseIf ResourceName = "Significant obstruction on pitched roof" Then
            txtB3.Enabled = True
            lblB3.Enabled = True
            txtHo2.Enabled = True
            lblHo2.Enabled = True
            grpSnowDrift2.Enabled = True
            CurrentImage = "SignificantObstructionOnPitchedRoof.png"

        ElseIf ResourceName = "Significant obstruction on flat roof" Then
            txtHo2.Enabled = True
            lblHo2.Enabled = True
            grpSnowDrift2.Enabled = True
            CurrentImage = "SignificantObstructionOnFlatRoof.png"

        ElseIf ResourceName = "Snow drift behind parapet" Then
            txtB2.Enabled = False
            lblB2.Enabled = False
            CurrentImage = "SnowDriftBehindParapet.png"

        ElseIf ResourceName = "Snow behind parapet at eaves" Then
            CurrentImage = "SnowBehindParapetAtEavers.png"

        ElseIf ResourceName = "Snow in area of abrupt change of height" Then
            CurrentImage = "SnowInAreaOfAbrubtChangeOfHeightFlatOrMonoPitch.png"

        ElseIf ResourceName = "Snow in area of abrupt change of height, pitched roof" Then
            CurrentImage = "SnowInAreaOfAbruptChangeOfHeightPitchedRoof.png"

        ElseIf ResourceName = "Snow on door canopy" Then
            CurrentImage = "SnowOnDoorCanopy.png"
        End If

        ' Scenario diagrams are fitted whole. If the text matched no branch, CurrentImage keeps
        ' the previous scenario's diagram.
        ZoomAll = True
        ShowImage(CurrentImage)

    End Sub

    ''' <summary>
    ''' Moving into a drift or dimension entry swaps the snow map back for the scenario diagram,
    ''' fitted whole. The view is disabled because the diagram is only for reference.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cboDriftType.GotFocus, cboDriftScenario.GotFocus, txtB2.GotFocus, txtB1.GotFocus, txtB3.GotFocus, txtHo2.GotFocus, txtHo1.GotFocus, txtDriftWidth1.GotFocus, txtDriftWidth2.GotFocus

        ZoomAll = True
        ShowImage(CurrentImage)

        DesignView1.NonPrintingAreaColor = Color.FromArgb(255, 196, 217, 253)

        DesignView1.Enabled = False

    End Sub

    ''' <summary>
    ''' Location and basic load entries bring up the snow map, fitted to width and enabled so the
    ''' user can work with the map while choosing.
    ''' </summary>
    Private Sub txtMap_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtBasicSnowLoad.GotFocus, cboLocation.GotFocus
        ZoomAll = False
        ShowImage("BS6399 Snow Map.bmp")
        DesignView1.ZoomWidth()
        DesignView1.Enabled = True
    End Sub

    ''' <summary>
    ''' A new drift type changes the valid scenarios. Selecting the first one raises the scenario
    ''' handler, which resets the dimensions and the diagram. An empty list leaves no scenario
    ''' selected.
    ''' </summary>
    Private Sub cboDriftType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDriftType.SelectedIndexChanged
        SetDriftScenarios()
        If cboDriftScenario.Items.Count > 0 Then
            cboDriftScenario.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Keeps the site load box in step with the collection. It fires for changes made from any
    ''' page, including the write in the show handler.
    ''' </summary>
    Private Sub prjSnowLoadCases_BasicSnowLoadChanged(ByVal sender As Object, ByVal e As EventArgs) Handles prjSnowLoadCases.BasicSnowLoadChanged
        txtSiteSnowLoad.Text = prjSnowLoadCases.SiteSnowLoad_So_kNm2.ToString
    End Sub


    ''' <summary>
    ''' Replaces the single drawing in the view with the named embedded image. The surface is sized
    ''' 2 pixels smaller than the image in each direction, then zoomed by the ZoomAll mode. A
    ''' Nothing name just clears the view and rezooms it.
    ''' </summary>
    Private Sub ShowImage(ByVal ResourceName As String)
        If Not ResourceName Is Nothing Then
            Dim objGraphic As New ImageGraphic(GetResource(ResourceName))
            ' Replaces graphic in document window
            DesignView1.DrawingObjects.Clear()

            ' Set the surface bounds to the width/height of the
            ' first drawing objects bounds
            DesignView1.SurfaceBounds = New System.Drawing.Rectangle(objGraphic.Position, New System.Drawing.Size(objGraphic.Size.Width - 2, objGraphic.Size.Height - 2))
            ' Add the drawing object
            DesignView1.DrawingObjects.Add(objGraphic)

            If ZoomAll Then
                DesignView1.ZoomAll()
            Else
                DesignView1.ZoomWidth()
            End If

            DesignView1.Invalidate()
        Else
            DesignView1.DrawingObjects.Clear()
            If ZoomAll Then
                DesignView1.ZoomAll()
            Else
                DesignView1.ZoomWidth()
            End If

            DesignView1.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Finds the manifest resource whose full name is this namespace followed by the file name. It
    ''' compares names exactly, including case, and returns Nothing when there is no match.
    ''' </summary>
    Public Function GetResource(ByVal ResourceName As String) As Stream
        Dim executingAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim rNames() As String = executingAssembly.GetManifestResourceNames()
        For i As Integer = 0 To rNames.Length - 1
            If rNames(i) = "Evriria.Solrorel.Design.Windows.Forms." & ResourceName Then
                Return executingAssembly.GetManifestResourceStream(rNames(i))
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reapplies the current zoom mode after a resize, with the matching enabled state: the map
    ''' stays interactive and diagrams do not.
    ''' </summary>
    Private Sub SnowLoadCasePage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DesignView1.NonPrintingAreaColor = Color.FromArgb(255, 196, 217, 253)

        If ZoomAll Then
            DesignView1.ZoomAll()
            DesignView1.Enabled = False
        Else
            DesignView1.ZoomWidth()
            DesignView1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps keyboard focus cycling between the page and its host's buttons. Tab from the last
    ''' drift width box jumps to Back in a wizard or to OK in a page container. Shift+Tab from the
    ''' location box jumps to Cancel. Returning True consumes the key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Select Case keyData
            Case Keys.Tab 'tab forwards
                If txtDriftWidth2.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    Return True
                End If
            Case Keys.Tab Or Keys.Shift 'tab backwards

                If cboLocation.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnCancel.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
        End Select

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Finds the footer label by walking from the page's parent panel up to its form, then down to
    ''' the control named "Footer" and its child named "FooterLabel". It returns Nothing if any step
    ''' is missing.
    ''' </summary>
    Private ReadOnly Property FooterControl() As Control
        Get
            Dim pagePanel As Panel = CType(PageParent, Panel)
            If Not pagePanel Is Nothing Then
                Dim containerForm As Form = CType(pagePanel.Parent, Form)
                If Not containerForm Is Nothing Then
                    For Each ctl As Control In containerForm.Controls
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

    ''' <summary>
    ''' Reading gives an empty string and writing does nothing when no footer label exists, so the
    ''' page also works in hosts without a footer.
    ''' </summary>
    Private Property FooterText() As String
        Get
            Dim footer As Control = FooterControl
            If footer Is Nothing Then
                Return ""
            End If
            Return FooterControl.Text
        End Get
        Set(ByVal Value As String)
            Dim footer As Control = FooterControl
            If Not footer Is Nothing Then
                footer.Text = Value
            End If
        End Set
    End Property
#End Region

End Class

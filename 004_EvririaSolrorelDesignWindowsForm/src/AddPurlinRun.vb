Imports Evriria.Windows.Forms
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections

''' <summary>
''' Collects the settings for a purlin run that starts at one bay, in add or edit mode, and hands
''' them to the bays collection to build the run. ShowDialog fills the bay-span list from the spans
''' still free, then copies an existing run's settings into the controls. Setting the span index
''' rebuilds the section-depth list, so depths are offered before a stored depth is chosen. The OK
''' handler deletes the old run when editing, adds the new one, refreshes the explorer and runs or
''' flags the design checks. It relies on _projectExplorerForm, which only the five-argument
''' ShowDialog sets. In add mode the dialog stays open after each add, so several runs can be
''' entered from the same bay.
''' </summary>
Public Class AddPurlinRun
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "
    ''' <summary>
    ''' True when editing an existing run: OK replaces that run and closes the dialog. False keeps
    ''' the dialog open for further adds.
    ''' </summary>
    Private _editDialog As Boolean
    Private _bayPurlins As BayPurlins
    ''' <summary>
    ''' Run whose settings prefill the controls. When editing, it is the run being replaced. When
    ''' adding, it is the last run in the collection, so a new run starts from the previous run's
    ''' settings.
    ''' </summary>
    Private _bayPurlin As BayPurlin
    Private _projectExplorerForm As ProjectExplorer
    ''' <summary>
    ''' Run returned by Bays.AddPurlinRun on the latest OK click. It is Nothing when that call
    ''' produced no run.
    ''' </summary>
    Private _startBayPurlin As BayPurlin
#End Region

#Region " Constructors "
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Set initial values on controls.
        FormInitialization()

    End Sub
#End Region

#Region " Public Properties "
    Public ReadOnly Property StartBayPurlin() As BayPurlin
        Get
            Return _startBayPurlin
        End Get
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Stores the explorer form, which btnOK_Click needs for deleting, refreshing and design
    ''' checks, then defers to the other overload.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal editDialog As Boolean, ByVal bayPurlins As BayPurlins, ByVal bayPurlin As BayPurlin, ByVal projectExplorerForm As ProjectExplorer) As System.Windows.Forms.DialogResult
        _projectExplorerForm = projectExplorerForm
        Return Me.ShowDialog(owner, editDialog, bayPurlins, bayPurlin)
    End Function
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal editDialog As Boolean, ByVal bayPurlins As BayPurlins, ByVal bayPurlin As BayPurlin) As System.Windows.Forms.DialogResult

        'Set member variables.
        _editDialog = editDialog
        _bayPurlins = bayPurlins
        If _editDialog Then
            _bayPurlin = bayPurlin
        Else
            ' In add mode, a value already held from an earlier call on this instance is kept.
            ' With an empty collection nothing is prefilled and the FormInitialization defaults
            ' stay.
            If _bayPurlin Is Nothing AndAlso _bayPurlins.Count > 0 Then
                'Default to the last bayPurlin object in the collection.
                _bayPurlin = _bayPurlins(_bayPurlins.Count - 1)
            End If
        End If

        ' Walks up the parent chain from the bay to the frame only to read the roof type.
        Dim bay As Bay = bayPurlins.Parent
        Dim bays As Bays = bay.Parent
        Dim buildingBays As BuildingBays = bays.Parent
        Dim buildingDimensionsFrame As BuildingDimensionsFrame = buildingBays.Parent
        If buildingDimensionsFrame.RoofType = BuildingDimensions.RoofTypes.MonoPitched Then
            'Purlin bay position is not applicable for monopitch roofs.
            lblPurlinBayPosition.Enabled = False
            cboPurlinBayPosition.Enabled = False
        End If

        Dim initialValue As Integer = bay.BayNumber
        Dim initialValueString As String = initialValue.ToString
        Dim nextValue, Last, i As Integer

        ' Each item index i - 1 stands for i spans, which btnOK_Click and
        ' cboBaySpans_SelectedIndexChanged rely on. Example: bay number 3 with 3 spans remaining
        ' gives "1 Bay (Bay 3)", "2 Bays (Bay 3 to Bay 4)" and "3 Bays (Bay 3 to Bay 5)".
        Last = _bayPurlins.RemainingNumberOfBaySpans
        cboBaySpans.Items.Clear()
        For i = 1 To Last
            nextValue = CType(i + initialValue, Integer) - 1
            If i = 1 Then
                cboBaySpans.Items.Add("1 Bay (Bay " & initialValueString & ")")
            Else
                cboBaySpans.Items.Add(i.ToString & " Bays (Bay " & initialValueString & " to Bay " & nextValue.ToString & ")")
            End If
        Next
        ' Defaults to the longest run available. Changing the index raises SelectedIndexChanged,
        ' which fills cboSectionDepth before the prefill below sets a depth.
        cboBaySpans.SelectedIndex = cboBaySpans.Items.Count - 1

        'Set the dialog Text.
        If _editDialog Then
            Me.Text = "Edit Purlin Run"
            btnOK.Text = "&Accept"
            btnCancel.Text = "&Cancel"
        Else
            Me.Text = "Add Purlin Run(s) From Bay " & initialValueString
            btnOK.Text = "&Add Purlin Run"
            btnCancel.Text = "&Close"
        End If

        'Set values for edit.
        If Not _bayPurlin Is Nothing Then
            With _bayPurlin
                Select Case .SystemType
                    Case BayPurlin.SystemTypes.DoubleSpanSleeved
                        cboSystemType.Text = "Double Span Sleeved"
                    Case BayPurlin.SystemTypes.SingleSpanSleeved
                        cboSystemType.Text = "Single Span Sleeved"
                    Case BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths
                        cboSystemType.Text = "Heavy End Bay Double Span Lengths"
                    Case BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                        cboSystemType.Text = "Heavy End Bay Single Span Lengths"
                    Case BayPurlin.SystemTypes.SingleSpanLengths
                        cboSystemType.Text = "Single Span Lengths"
                End Select
                ' Keeps the longest-run default when the stored span count is more than the spans
                ' still free.
                If _bayPurlin.NumberOfBaySpans <= cboBaySpans.Items.Count Then cboBaySpans.SelectedIndex = .NumberOfBaySpans - 1
                Select Case .StartBaySpanType
                    Case BayPurlin.SpanTypes.DoubleSpan
                        cboStartBaySpanType.Text = "Double Span"
                    Case BayPurlin.SpanTypes.SingleSpan
                        cboStartBaySpanType.Text = "Single Span"
                End Select
                ' Monopitch roofs always show the left-hand position, matching the disabled combo.
                If buildingDimensionsFrame.RoofType = BuildingDimensions.RoofTypes.MonoPitched Then
                    cboPurlinBayPosition.Text = "Left Hand Side of Bay"
                Else
                    Select Case .BayPosition
                        Case BayPurlin.BayPositions.LeftHand
                            cboPurlinBayPosition.Text = "Left Hand Side of Bay"
                        Case BayPurlin.BayPositions.RightHand
                            cboPurlinBayPosition.Text = "Right Hand Side of Bay"
                    End Select
                End If
                Select Case .DistanceFromType
                    Case BayPurlin.DistanceFromTypes.ApexToEavesOnSlope
                        cboPurlinDistanceFrom.Text = "Apex to Eaves"
                    Case BayPurlin.DistanceFromTypes.EavesToApexOnSlope
                        cboPurlinDistanceFrom.Text = "Eaves to Apex"
                End Select
                ' Only edit mode copies the distance. In add mode the box stays blank, so each new
                ' run gets its own distance.
                If _editDialog Then
                    Me.txtDistance_mm.Text = .DistanceFrom_mm.ToString
                End If
                chkRafterStays.Checked = .RafterStay
                chkRestrictSectionSelection.Checked = .RestrictSectionSelection
                ' Setting Text on a drop-down list selects the depth only when it is among the
                ' items built for the chosen spans.
                cboSectionDepth.Text = .RestrictToSectionDepth.ToString
            End With
        End If

        Return MyBase.ShowDialog(owner)

    End Function
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Runs once from the constructor after InitializeComponent. The item strings must match,
    ''' exactly, the strings that ShowDialog writes and btnOK_Click maps back to enums.
    ''' </summary>
    Private Sub FormInitialization()

        With cboSystemType.Items
            .Add("Double Span Sleeved")
            .Add("Single Span Sleeved")
            .Add("Heavy End Bay Double Span Lengths")
            .Add("Heavy End Bay Single Span Lengths")
            .Add("Single Span Lengths")
        End With
        cboSystemType.Text = "Double Span Sleeved"

        With cboStartBaySpanType.Items
            .Add("Double Span")
            .Add("Single Span")
        End With
        cboStartBaySpanType.Text = "Single Span"

        'Purlin bay position not editable for monopitch roofs.
        'Bay position is left hand side.
        With cboPurlinBayPosition.Items
            .Add("Left Hand Side of Bay")
            .Add("Right Hand Side of Bay")
        End With
        cboPurlinBayPosition.Text = "Left Hand Side of Bay"

        With cboPurlinDistanceFrom.Items
            .Add("Apex to Eaves")
            .Add("Eaves to Apex")
        End With
        cboPurlinDistanceFrom.Text = "Apex to Eaves"

        txtDeflectionLimit_Downward.Text = Evriria.Configuration.ApplicationSettings.SharedInstance("DeflectionLimit_Downward", "180").Value
        txtDeflectionLimit_Upward.Text = Evriria.Configuration.ApplicationSettings.SharedInstance("DeflectionLimit_Upward", "150").Value
        chkRafterStays.Checked = False
        ' Starting checked raises CheckStateChanged from the designer's unchecked state, so the
        ' depth combo starts enabled.
        chkRestrictSectionSelection.Checked = True

    End Sub
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Order matters: delete the old run, build the new one from the controls, refresh the
    ''' explorer, then run the design checks.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'populate a BayPurlin object representing the new baypurlin.
        Dim bay As Bay = _bayPurlins.Parent
        Dim bayPosition As BayPurlin.BayPositions
        Dim bays As Bays = bay.Parent

        Dim deflectionLimitDownward, deflectionLimitUpward As Integer
        Try
            deflectionLimitDownward = CType(txtDeflectionLimit_Downward.Text, Integer)
            deflectionLimitUpward = CType(txtDeflectionLimit_Upward.Text, Integer)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return
        End Try

        ' The old run is removed before AddPurlinRun runs. If no replacement is produced, the old
        ' run is already gone.
        If _editDialog Then
            'Delete the current baypurlin.
            _projectExplorerForm.DeletePurlinRun(_bayPurlins, _bayPurlin)
        End If

        Dim distanceFromType As BayPurlin.DistanceFromTypes
        Dim numberOfBaySpans As Integer
        Dim startBaySpanType As BayPurlin.SpanTypes
        ' The span count comes from the selected index plus one. For example, index 2 means 3
        ' bays.
        Dim systemType As BayPurlin.SystemTypes

        'Get the system type.
        Select Case cboSystemType.Text
            Case "Double Span Sleeved" : systemType = BayPurlin.SystemTypes.DoubleSpanSleeved
            Case "Single Span Sleeved" : systemType = BayPurlin.SystemTypes.SingleSpanSleeved
            Case "Heavy End Bay Double Span Lengths" : systemType = BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths
            Case "Heavy End Bay Single Span Lengths" : systemType = BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
            Case "Single Span Lengths" : systemType = BayPurlin.SystemTypes.SingleSpanLengths
        End Select

        'Get the number of bay spans.
        numberOfBaySpans = cboBaySpans.SelectedIndex + 1

        'Get the start bay span type.
        Select Case cboStartBaySpanType.Text
            Case "Double Span" : startBaySpanType = BayPurlin.SpanTypes.DoubleSpan
            Case "Single Span" : startBaySpanType = BayPurlin.SpanTypes.SingleSpan
        End Select

        'Get the bay position.
        Select Case cboPurlinBayPosition.Text
            Case "Left Hand Side of Bay" : bayPosition = BayPurlin.BayPositions.LeftHand
            Case "Right Hand Side of Bay" : bayPosition = BayPurlin.BayPositions.RightHand
        End Select

        ' Each combo is a drop-down list, so its text is always one of the strings added in
        ' FormInitialization and one case always matches.
        Select Case cboPurlinDistanceFrom.Text
            Case "Apex to Eaves" : distanceFromType = BayPurlin.DistanceFromTypes.ApexToEavesOnSlope
            Case "Eaves to Apex" : distanceFromType = BayPurlin.DistanceFromTypes.EavesToApexOnSlope
        End Select

        'AddPurlinRun may return Nothing.
        _startBayPurlin = bays.AddPurlinRun(_bayPurlins, systemType, numberOfBaySpans, startBaySpanType, bayPosition, _
            distanceFromType, txtDistance_mm.Value, chkRestrictSectionSelection.Checked, CType(cboSectionDepth.Text, Integer), deflectionLimitDownward, deflectionLimitUpward, chkRafterStays.Checked)

        ' In edit mode UpdatePurlins runs even when no run came back, so the explorer reflects the
        ' deletion. Abort tells the caller the replacement failed.
        If _editDialog Then
            _projectExplorerForm.UpdatePurlins(_bayPurlins, _startBayPurlin)
            If _startBayPurlin Is Nothing Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Else
            ' In add mode, DialogResult is never set, so the dialog stays open. Clearing and
            ' focusing the distance readies it for the next run from the same bay.
            If Not _startBayPurlin Is Nothing Then
                _projectExplorerForm.UpdatePurlins(_bayPurlins, _startBayPurlin)

                'prepare dialogue to enter distance for next purlin run.
                With txtDistance_mm
                    .Text = ""
                    .Focus()
                End With
            End If
        End If

        'Perform automatic design checks.
        If Not _startBayPurlin Is Nothing Then
            ' Either recalculates now or marks the project's design dirty so that it is checked
            ' later.
            If _projectExplorerForm.AutomaticDesignCalculations Then
                _projectExplorerForm.DesignCalculations()
            Else
                Project.SharedInstance.IsDesignDirty = True
            End If
        End If

        ' Restores the cursor set at the start of the handler.
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Single-span systems force and lock the start span type to Single Span. Switching back to a
    ''' double-span system re-enables the combo and keeps whatever value it holds.
    ''' </summary>
    Private Sub cboSystemType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSystemType.SelectedIndexChanged

        If cboSystemType.Text = "Single Span Sleeved" OrElse cboSystemType.Text = "Heavy End Bay Single Span Lengths" _
          OrElse cboSystemType.Text = "Single Span Lengths" Then
            'Start bay span type is only applicable for double span systems.
            lblStartBaySpanType.Enabled = False
            cboStartBaySpanType.Enabled = False
            cboStartBaySpanType.Text = "Single Span"
        Else
            lblStartBaySpanType.Enabled = True
            cboStartBaySpanType.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The depth combo is usable only while section selection is restricted.
    ''' </summary>
    Private Sub chkRestrictSectionSelection_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRestrictSectionSelection.CheckStateChanged

        If chkRestrictSectionSelection.Checked Then
            lblSectionDepth.Enabled = True
            cboSectionDepth.Enabled = True
        Else
            lblSectionDepth.Enabled = False
            cboSectionDepth.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the depth choices for the bays the run would cover. Deep sections are dropped if
    ''' any of those bays is too short.
    ''' </summary>
    Private Sub cboBaySpans_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBaySpans.SelectedIndexChanged

        Dim enableP3section As Boolean = True
        Dim minBaySizeFor3MetreSpanP3sections_mm As Single = CType(Evriria.Configuration.ApplicationSettings.SharedInstance("MinimumSpanForP3xxSections_mm", "6100").Value, Single)
        Dim bay As Bay = _bayPurlins.Parent
        Dim bays As Bays = bay.Parent
        Dim baySpan As Integer = cboBaySpans.SelectedIndex + 1
        ' Bays are indexed by bay.Index, not by the BayNumber shown in the list text.
        Dim lastBay As Integer = bay.Index + baySpan - 1
        Dim spanIndex As Integer
        For spanIndex = bay.Index To lastBay
            ' Example: with the threshold at 6100 and a 3-bay run from index 2, bays 2 to 4 are
            ' checked. One bay of 6000 excludes every depth of 300 or more.
            If bays(spanIndex).BaySize_mm < minBaySizeFor3MetreSpanP3sections_mm Then
                enableP3section = False
                Exit For
            End If
        Next

        ' Keeps the user's current depth when it is still offered after the rebuild.
        Dim originalThreeHundredSection As String = cboSectionDepth.Text
        Dim sectionDepth As Integer
        Dim sectionDepthString As String
        cboSectionDepth.Items.Clear()
        Dim roofSectionDepth As Single = Project.SharedInstance.BuildingDimensions.RoofSheetingDimension_mm
        Dim bestDepth As Integer = Integer.MinValue
        Dim multibeamSection As MultibeamSection
        ' Several sections share a depth, so each depth string is added once, in the order it
        ' first appears in the weight-sorted list.
        For Each multibeamSection In Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
            With multibeamSection
                sectionDepth = .SectionDepth_mm

                If enableP3section OrElse sectionDepth < 300 Then
                    sectionDepthString = sectionDepth.ToString
                    If Not cboSectionDepth.Items.Contains(sectionDepthString) Then
                        cboSectionDepth.Items.Add(sectionDepthString)

                        ' Tracks the deepest offered depth that is less than the roof sheeting
                        ' dimension. Example: with 170, 200, 235 and 300 offered and a dimension
                        ' of 250, bestDepth ends at 235.
                        If sectionDepth < roofSectionDepth AndAlso sectionDepth > bestDepth Then bestDepth = sectionDepth
                    End If
                End If

            End With
        Next

        ' Fallback when no offered depth is less than the sheeting dimension.
        If bestDepth = Integer.MinValue Then bestDepth = 235

        If cboSectionDepth.Items.Contains(originalThreeHundredSection) Then
            cboSectionDepth.Text = originalThreeHundredSection
        Else
            cboSectionDepth.Text = bestDepth.ToString
        End If

    End Sub
#End Region

End Class

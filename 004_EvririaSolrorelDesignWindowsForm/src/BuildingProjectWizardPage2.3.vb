Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design
Partial Public Class BuildingProjectWizardPage2
   Inherits WizardPageFormBase
    ''' <summary>
    ''' Runs every check before deciding, so one message box can report all bad fields together.
    ''' ctrl keeps the first failing control so focus can go there. Only when no check fails are the
    ''' form values written into the project's BuildingDimensions, followed by a refresh of frames,
    ''' bays and purlins. Returns True to let the wizard move on and False to keep the page open.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean
        Dim mErrortext As String = ""
        Dim ctrl As Control
        Dim ErrorCount As Integer = 0

        ' The save branch below assigns into this object, and the refresh loop further down reads
        ' the same Project.SharedInstance.BuildingDimensions.
        Dim BD As BuildingDimensions = Project.SharedInstance.BuildingDimensions

        ctrl = Nothing

        ' ctrl is still Nothing here, so this line needs no "ctrl Is Nothing" guard. Every later
        ' line has that guard, so focus goes to the earliest failing field in this order. Because
        ' Not is applied to the validation result before AndAlso, every check still runs even
        ' after ctrl is set.
        If Not ValidateRoofPitch(ErrorCount, mErrortext) Then ctrl = txtRoofPitch

        ' Each enabled pitch box must lie in one of two bands, 5 to 75 or -45 to -5. A disabled
        ' box passes without adding to the error count.
        If Not ValidateRoofPitches(ErrorCount, mErrortext, lblFace1RoofPitch, txtFace1RoofPitch) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace1RoofPitch
        If Not ValidateRoofPitches(ErrorCount, mErrortext, lblFace3RoofPitch, txtFace3RoofPitch) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace3RoofPitch
        If Not ValidateRoofPitches(ErrorCount, mErrortext, lblRoofPitches, txtRoofPitches) AndAlso ctrl Is Nothing Then ctrl = Me.txtRoofPitches


        ' The two trailing numbers are the lower and upper limits passed for each field. For
        ' example, the parapet height is given 100 to 10000 and the eaves radius 0 to 10000.
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblParapetHeight, Me.txtParapetHeight, 100, 10000) AndAlso ctrl Is Nothing Then ctrl = Me.txtParapetHeight
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblEavesRadius, Me.txtEavesRadius, 0, 10000) AndAlso ctrl Is Nothing Then ctrl = Me.txtEavesRadius
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblMansardSlope, Me.txtMansardSlope, 0, 80) AndAlso ctrl Is Nothing Then ctrl = Me.txtMansardSlope

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace13Length, Me.txtFace13Length, 1, 10000000) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace13Length
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace24Length, Me.txtFace24Length, 1, 10000000) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace24Length
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblApexHeight, Me.txtApexHeight, 1, 100000) AndAlso ctrl Is Nothing Then ctrl = Me.txtApexHeight
        ' The diagonal dimension is the only field here with a lower limit as high as 5000; the
        ' others start at 0 or 1.
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblDiagonalDimension, Me.txtDiagonalDimension, 5000, 100000) AndAlso ctrl Is Nothing Then ctrl = Me.txtDiagonalDimension

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblSheetingDimension, Me.txtSheetingDimension, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtSheetingDimension
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblCladdingThickness, Me.txtCladdingThickness, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtCladdingThickness
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblWallHeight, Me.txtWallHeight, 1, 100000) AndAlso ctrl Is Nothing Then ctrl = Me.txtWallHeight
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblGableHeight, Me.txtGableHeight, 1, 100000) AndAlso ctrl Is Nothing Then ctrl = Me.txtGableHeight

        'validation for the 4 walls sheeting,cladding and offset dimensions holded in txtbox
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace1Sheeting, Me.txtFace1Sheeting, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace1Sheeting
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace1Cladding, Me.txtFace1Cladding, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace1Cladding
        ' The eaves beam offsets get a signed range of -9999 to 9999, while sheeting and cladding
        ' values start at 0.
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.Face1EavesBeamOffsetLabel, Me.Face1EavesBeamOffsetTextBox, -9999, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.Face1EavesBeamOffsetTextBox

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace2Sheeting, Me.txtFace2Sheeting, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace2Sheeting
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace2Cladding, Me.txtFace2Cladding, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace2Cladding
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.Face2EavesBeamOffsetLabel, Me.Face2EavesBeamOffsetTextBox, -9999, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.Face2EavesBeamOffsetTextBox

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace3Sheeting, Me.txtFace3Sheeting, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace3Sheeting
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace3Cladding, Me.txtFace3Cladding, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace3Cladding
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.Face3EavesBeamOffsetLabel, Me.Face3EavesBeamOffsetTextBox, -9999, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.Face3EavesBeamOffsetTextBox

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace4Sheeting, Me.txtFace4Sheeting, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace4Sheeting
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.lblFace4Cladding, Me.txtFace4Cladding, 0, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.txtFace4Cladding
        If Not ValidateTextBox(ErrorCount, mErrortext, Me.Face4EavesBeamOffsetLabel, Me.Face4EavesBeamOffsetTextBox, -9999, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.Face4EavesBeamOffsetTextBox

        If Not ValidateTextBox(ErrorCount, mErrortext, Me.InternalEavesBeamOffsetLabel, Me.InternalEavesBeamOffsetTextBox, -9999, 9999) AndAlso ctrl Is Nothing Then ctrl = Me.InternalEavesBeamOffsetTextBox

        ' Volume is the only field here given a fractional upper limit, 9999999.999.
        If Not ValidateTextBox(ErrorCount, mErrortext, lblVolume, txtVolume, 0.0, 9999999.999) AndAlso ctrl Is Nothing Then ctrl = txtVolume

        ' mErrortext has been built up by the checks above. The pitch checks end each entry with
        ' vbCrLf, so each failure appears on its own line.
        If ErrorCount > 0 Then
            MsgBox(mErrortext, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Incorrect Values")
            ' Nothing is written to BD on this path, so the project keeps its previous values.
            If ctrl IsNot Nothing Then ctrl.Focus()
            Return False
        Else
            ' Save changed properties.
            With BD
                ' The roof type is parsed from the combo text with the same enum TypeConverter
                ' that ShowWindow uses to display it. The text must therefore be a name that
                ' converter can turn back into a RoofTypes value.
                .RoofType = CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes)).ConvertFromString(DirectCast(cmbRoofType, ComboBox).Text), BuildingDimensions.RoofTypes)
                .RoofPitch_degrees = CSng(Me.txtRoofPitch.Value)
                .Face1RoofPitch_degrees = CSng(Me.txtFace1RoofPitch.Value)
                .Face3RoofPitch_degrees = CSng(Me.txtFace3RoofPitch.Value)
                .HippedRoofPitch_degrees = CSng(Me.txtRoofPitches.Value)
                .ParapetHeight_mm = CSng(Me.txtParapetHeight.Value)
                .EavesRadius_mm = CSng(Me.txtEavesRadius.Value)
                .MansardSlope_degrees = CSng(Me.txtMansardSlope.Value)
                ' The frame count comes from the combo text through CInt, so that text must be
                ' numeric. CInt of non-numeric text throws InvalidCastException.
                .NumberOfFrames = CInt(Me.cboNoFrames.Text)

                .LengthOfFaces1And3_mm = CSng(Me.txtFace13Length.Value)
                .LengthOfFaces2And4_mm = CSng(Me.txtFace24Length.Value)
                .ApexHeight_mm = CSng(Me.txtApexHeight.Value)

                ' Unlike its neighbours, this value goes through CInt, so fractional input is
                ' rounded to an integer with ties to even. For example, 5000.5 becomes 5000 and
                ' 5001.5 becomes 5002.
                .RoofDiagonalDimension_a_mm = CInt(Me.txtDiagonalDimension.Value)
                ' SelectedItem must not be Nothing here. ShowWindow always sets index 0 before
                ' searching for the stored section name, and the column section combos below are
                ' set the same way.
                .RoofRafterSectionName = Me.cmbRoofRafterSection.SelectedItem.ToString()
                .RoofSheetingDimension_mm = CSng(Me.txtSheetingDimension.Value)
                .RoofCladdingThickness_mm = CSng(Me.txtCladdingThickness.Value)
                .GableHeight_mm = CSng(Me.txtGableHeight.Value)
                .WallHeight_mm = CSng(Me.txtWallHeight.Value)
                .OuterWallColumnSectionName = Me.cboOuterWallColumnSection.SelectedItem.ToString()
                .InnerWallColumnSectionName = Me.cboInnerWallColumnSection.SelectedItem.ToString()

                .WallFace1CladdingThickness_mm = CSng(Me.txtFace1Cladding.Value)
                .WallFace1SheetingDimension_mm = CSng(Me.txtFace1Sheeting.Value)
                .WallFace1EavesBeamOffset_mm = CSng(Me.Face1EavesBeamOffsetTextBox.Value)
                .WallFace2CladdingThickness_mm = CSng(Me.txtFace2Cladding.Value)
                .WallFace2SheetingDimension_mm = CSng(Me.txtFace2Sheeting.Value)
                .WallFace2EavesBeamOffset_mm = CSng(Me.Face2EavesBeamOffsetTextBox.Value)
                .WallFace3CladdingThickness_mm = CSng(Me.txtFace3Cladding.Value)
                .WallFace3SheetingDimension_mm = CSng(Me.txtFace3Sheeting.Value)
                .WallFace3EavesBeamOffset_mm = CSng(Me.Face3EavesBeamOffsetTextBox.Value)
                .WallFace4CladdingThickness_mm = CSng(Me.txtFace4Cladding.Value)
                .WallFace4SheetingDimension_mm = CSng(Me.txtFace4Sheeting.Value)
                .WallFace4EavesBeamOffset_mm = CSng(Me.Face4EavesBeamOffsetTextBox.Value)
                .InternalEavesBeamOffset_mm = CSng(Me.InternalEavesBeamOffsetTextBox.Value)

                ' The structure type is the combo's SelectedIndex cast to the enum. The combo's
                ' item order must therefore match the numeric values of StructureTypes. ShowWindow
                ' does the reverse mapping.
                .TypeOfStructure = CType(Me.cmbStructure.SelectedIndex, BuildingDimensions.StructureTypes)
                ' Volume is kept as a Double through CDbl, while the other dimensions are stored
                ' as Single.
                .InternalVolumeOfBuilding_m3 = CDbl(Me.txtVolume.Value)
                ' All other properties are set automatically
                ' or by the interface

                ' UpdateFrames() is called rather than UpdateRoofBays() or
                ' UpdateGeneralBays(). This is
                '    to preserve all user inputs of roof and gen bays.
                .UpdateFrames()
                ' These update calls come after every property above has been assigned. They run
                ' in this order: frames, then general bays, then bay supports.
                .UpdateAndDuplicateGeneralBays()    ' Just in case this was missed

                .UpdateBaySupports()
            End With

            ' Refreshes the whole tree from the top down: each frame, then each along-the-building
            ' bay in it, then each purlin in that bay. Every parent is updated before its
            ' children.
            For Each Frame As BuildingDimensionsFrame In Project.SharedInstance.BuildingDimensions.BuildingDimensionsFrames
                Frame.UpdateParentDependentProperties()
                For Each Bay As Bay In Frame.BuildingBays.AlongTheBuildingBays
                    Bay.UpdateParentDependentProperties()
                    For Each BayPurlin As BayPurlin In Bay.BayPurlins
                        BayPurlin.UpdateParentDependentProperties()
                    Next
                Next
            Next

            ' After a successful save, clears any roof pitch warning left in the wizard footer.
            Me.FooterText = ""
            Return True
        End If
    End Function
    ''' <summary>
    ''' Saves the page through NextValidation, then recalculates in a fixed order. Dynamic pressures
    ''' come first, then external and internal pressure coefficients, and overall applied wind loads
    ''' last. After that it either runs design calculations or marks the design dirty. A wait cursor
    ''' is shown throughout.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim ok As Boolean

        ok = Me.NextValidation()
        If ok Then
            With Project.SharedInstance
                ' NextValidation has already called UpdateBaySupports on a successful save; this
                ' calls it once more before the wind calculations.
                .BuildingDimensions.UpdateBaySupports()  'in case not done by default
                .DynamicPressures.Calculate()
                .ExternalPressureCoefficients.Calculate()
                .InternalPressureCoefficients.Calculate()
                .OverallAppliedWindLoads.Calculate()
                Dim projExp As ProjectExplorer
                ' Requires the wizard's parent form to be owned by a ProjectExplorer. Its
                ' AutomaticDesignCalculations setting chooses between the two branches below.
                projExp = Me.ParentForm.Owner
                If projExp.AutomaticDesignCalculations Then
                    projExp.DesignCalculations()
                Else
                    ' With automatic design calculations turned off, the design is only flagged as
                    ' dirty here and is not recalculated.
                    Project.SharedInstance.IsDesignDirty = True
                End If
            End With
        End If
        ' Reached after both a failed and a successful validation, so the wait cursor is cleared
        ' in either case.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return ok
    End Function
    ''' <summary>
    ''' Checks txtRoofPitch only while it is enabled; a disabled box returns True and leaves the
    ''' counter and message untouched. Both ranges are inclusive, so a pitch of exactly 5 passes for
    ''' any roof type. For example, a hipped roof at 4 fails: the message gains "Roof Pitch Must Be
    ''' Between 5 and 75" and a new line, and errorCount rises by one.
    ''' </summary>
    Private Function ValidateRoofPitch(ByRef errorCount As Integer, ByRef Errortxt As String) As Boolean

        ' **************************************************************
        ' This procedure is to validate roof pitch according the rules below:
        ' - Between 5 and 75 degrees to horizontal for hipped roofs
        ' - Between 0 and 5 degrees to the horizontal for other roofs
        ' The error counter and the error message are updated accordingly
        ' *************************************************************

        If Me.txtRoofPitch.Enabled Then
            Dim w As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes))
            ' The roof type is read again from the combo text, so the pitch rule follows what is
            ' on screen, not the saved value.
            If CType(w.ConvertFromString(Me.cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.Hipped Then
                If Me.txtRoofPitch.Value >= 5 AndAlso Me.txtRoofPitch.Value <= 75 Then
                    Return True
                Else
                    Errortxt = String.Format("{0}{1}{2}", Errortxt, "Roof Pitch Must Be Between 5 and 75", vbCrLf)
                    errorCount += 1
                    Return False
                End If
            ElseIf Me.txtRoofPitch.Value >= 0 AndAlso Me.txtRoofPitch.Value <= 5 Then
                Return True
            Else
                Errortxt = String.Format("{0}{1}{2}", Errortxt, "Roof Pitch Must Be Between 0 and 5", vbCrLf)
                errorCount += 1
                Return False
            End If
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Shared by the Face 1, Face 3 and hipped pitch boxes. Each failure adds the label's text and
    ''' a fixed range message to errortxt. For example, -5, 5 and 75 pass, while 0, -3, -46 and 76
    ''' fail.
    ''' </summary>
    Private Function ValidateRoofPitches(ByRef errorCount As Integer, ByRef errortxt As String, ByVal lbl As Label, ByVal txt As Evriria.Windows.Forms.NumericTextBox) As Boolean

        ' **************************************************************
        ' This procedure is to validate roof pitch according the rules below:
        ' - Between 5 and 75 degrees or between -45 and -5 degrees to the horizontal
        ' The error counter and the error message are updated accordingly
        ' *************************************************************

        If txt.Enabled Then
            ' AndAlso binds more tightly than OrElse. The test therefore reads as (5 to 75) OrElse
            ' (-45 to -5), both bounds inclusive.
            If txt.Value >= 5 AndAlso txt.Value <= 75 OrElse _
                txt.Value <= -5 AndAlso txt.Value >= -45 Then
                Return True
            Else
                ' The format places the label text, a space, the fixed range text and then a line
                ' break after any earlier errors.
                errortxt = String.Format("{0}{1} {2}{3}", errortxt, lbl.Text, _
                                        "Must Be Between -45 and -5 or 5 and 75 or ", vbCrLf)
                errorCount += 1
                Return False
            End If
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Fills every control from the shared BuildingDimensions, the reverse of the save in
    ''' NextValidation. It then shows or clears the duo-pitch warning, raises NextStateChanged with
    ''' NextButton, and puts focus on the roof type combo.
    ''' </summary>
    Private Sub BuildingProjectWizardPage2_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow
        Dim BD As BuildingDimensions = Project.SharedInstance.BuildingDimensions
        Dim w As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes))
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        With BD
            'the combo fields are filled in the parent module

            Me.cmbRoofType.Text = DirectCast(w.ConvertTo(.RoofType, GetType(String)), String)
            Me.txtRoofPitch.Text = .RoofPitch_degrees.ToString()
            Me.txtFace1RoofPitch.Text = .Face1RoofPitch_degrees.ToString()
            Me.txtFace3RoofPitch.Text = .Face3RoofPitch_degrees.ToString()
            Me.txtRoofPitches.Text = .HippedRoofPitch_degrees.ToString()
            '   Updating Roof Parapet field with value from BuildinDimension class
            Me.txtParapetHeight.Text = .ParapetHeight_mm.ToString()
            Me.txtEavesRadius.Text = .EavesRadius_mm.ToString()
            Me.txtMansardSlope.Text = .MansardSlope_degrees.ToString()
            ' Setting the frame combo's text can fire cboNoFrames_SelectedIndexChanged. That
            ' handler toggles the inner column and internal offset controls while the page is
            ' still loading.
            Me.cboNoFrames.Text = .NumberOfFrames.ToString()

            Me.txtFace13Length.Text = .LengthOfFaces1And3_mm.ToString()
            Me.txtFace24Length.Text = .LengthOfFaces2And4_mm.ToString()
            Me.txtApexHeight.Text = .ApexHeight_mm.ToString()

            Me.txtDiagonalDimension.Text = .RoofDiagonalDimension_a_mm.ToString()
            ' Roof Rafter Section
            Me.cmbRoofRafterSection.SelectedIndex = 0 ' Default to first in list
            ' The stored name is looked up by exact string match against each item. When no item
            ' matches, the default index 0 stays selected, so the save always finds a
            ' SelectedItem. Assigning index 0 needs the combo to hold at least one item; an empty
            ' list makes it throw ArgumentOutOfRangeException.
            For i = 0 To Me.cmbRoofRafterSection.Items.Count - 1
                If Me.cmbRoofRafterSection.Items(i).ToString() = .RoofRafterSectionName Then
                    Me.cmbRoofRafterSection.SelectedIndex = i
                    Exit For
                End If
            Next
            Me.txtSheetingDimension.Text = .RoofSheetingDimension_mm.ToString()
            Me.txtCladdingThickness.Text = .RoofCladdingThickness_mm.ToString()
            Me.txtGableHeight.Text = .GableHeight_mm.ToString()
            Me.txtWallHeight.Text = .WallHeight_mm.ToString()
            ' Column Section
            ' Set default to first in list and select the matching section if it is in list
            Me.cboOuterWallColumnSection.SelectedIndex = 0
            ' Changing this selection fires cboOuterWallColumnSection_SelectedIndexChanged. While
            ' the frame combo is at index 0, that handler copies the same index into the inner
            ' combo.
            For j = 0 To Me.cboOuterWallColumnSection.Items.Count - 1
                If Me.cboOuterWallColumnSection.Items(j).ToString() = .OuterWallColumnSectionName Then
                    Me.cboOuterWallColumnSection.SelectedIndex = j
                    Exit For
                End If
            Next

            ' The inner combo is set after the outer one, so its stored section name replaces
            ' whatever the outer combo's handler just copied into it.
            Me.cboInnerWallColumnSection.SelectedIndex = 0
            For k = 0 To Me.cboInnerWallColumnSection.Items.Count - 1
                If Me.cboInnerWallColumnSection.Items(k).ToString() = .InnerWallColumnSectionName Then
                    Me.cboInnerWallColumnSection.SelectedIndex = k
                    Exit For
                End If
            Next


            Me.txtFace1Cladding.Text = .WallFace1CladdingThickness_mm.ToString()
            Me.txtFace1Sheeting.Text = .WallFace1SheetingDimension_mm.ToString()
            Me.Face1EavesBeamOffsetTextBox.Text = .WallFace1EavesBeamOffset_mm.ToString()

            Me.txtFace2Cladding.Text = .WallFace2CladdingThickness_mm.ToString()
            Me.txtFace2Sheeting.Text = .WallFace2SheetingDimension_mm.ToString()
            Me.Face2EavesBeamOffsetTextBox.Text = .WallFace2EavesBeamOffset_mm.ToString()

            Me.txtFace3Cladding.Text = .WallFace3CladdingThickness_mm.ToString()
            Me.txtFace3Sheeting.Text = .WallFace3SheetingDimension_mm.ToString()
            Me.Face3EavesBeamOffsetTextBox.Text = .WallFace3EavesBeamOffset_mm.ToString()

            Me.txtFace4Cladding.Text = .WallFace4CladdingThickness_mm.ToString()
            Me.txtFace4Sheeting.Text = .WallFace4SheetingDimension_mm.ToString()
            Me.Face4EavesBeamOffsetTextBox.Text = .WallFace4EavesBeamOffset_mm.ToString()

            Me.InternalEavesBeamOffsetTextBox.Text = .InternalEavesBeamOffset_mm.ToString()

            ' The reverse of the cast in NextValidation: the enum value is used directly as the
            ' combo index.
            Me.cmbStructure.SelectedIndex = .TypeOfStructure
            Me.txtVolume.Text = .InternalVolumeOfBuilding_m3.ToString()
        End With

        ' Shows the warning only when three things are true: the roof is duo-pitch, the frame
        ' combo is not at index 0, and the Face 1 and Face 3 pitches differ by more than 10. For
        ' example, 15 and 3 differ by 12 and show it, while 15 and 5 differ by exactly 10 and
        ' clear it. The same test appears in the three handlers below, so all four must be changed
        ' together.
        If CType(w.ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.DuoPitched AndAlso _
           Me.cboNoFrames.SelectedIndex <> 0 AndAlso Math.Abs(txtFace1RoofPitch.Value - txtFace3RoofPitch.Value) > 10 Then
            FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ in the ‘External Wind Pressure Coefficients’ screen."
        Else
            FooterText = ""
        End If

        ' Tells the wizard host which navigation state this page is in, NextButton, each time the
        ' page is shown.
        OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))

        cmbRoofType.Focus()
    End Sub
    ''' <summary>
    ''' Index 0 of the frame combo disables the inner column section and the internal eaves beam
    ''' offset. In that case the inner combo takes the outer combo's text and the offset box is
    ''' blanked. Any other index enables both again. The duo-pitch warning is then re-evaluated,
    ''' because it also depends on this index.
    ''' </summary>
    Private Sub cboNoFrames_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNoFrames.SelectedIndexChanged
        If Me.cboNoFrames.SelectedIndex = 0 Then
            lblInnerWallColumnSection.Enabled = False
            cboInnerWallColumnSection.Enabled = False
            cboInnerWallColumnSection.Text = cboOuterWallColumnSection.Text
            InternalEavesBeamOffsetLabel.Enabled = False
            InternalEavesBeamOffsetTextBox.Enabled = False
            InternalEavesBeamOffsetTextBox.Text = ""
        Else
            lblInnerWallColumnSection.Enabled = True
            cboInnerWallColumnSection.Enabled = True
            InternalEavesBeamOffsetLabel.Enabled = True
            InternalEavesBeamOffsetTextBox.Enabled = True
        End If

        If CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes)).ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.DuoPitched AndAlso _
           Me.cboNoFrames.SelectedIndex <> 0 AndAlso Math.Abs(txtFace1RoofPitch.Value - txtFace3RoofPitch.Value) > 10 Then
            FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ in the ‘External Wind Pressure Coefficients’ screen."
        Else
            FooterText = ""
        End If

    End Sub


    ''' <summary>
    ''' While the frame combo is at index 0, the inner selection follows the outer one by index.
    ''' That gives the same section only if both combos list their items in the same order.
    ''' </summary>
    Private Sub cboOuterWallColumnSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOuterWallColumnSection.SelectedIndexChanged

        If Me.cboNoFrames.SelectedIndex = 0 Then
            cboInnerWallColumnSection.SelectedIndex = cboOuterWallColumnSection.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Searched afresh on every access. The path runs from PageParent, taken as a Panel, to its
    ''' parent Form, then to a child control named "Footer", then to its child named "FooterLabel".
    ''' If any step yields Nothing or finds no match, the result is Nothing.
    ''' </summary>
    Private ReadOnly Property FooterControl() As System.Windows.Forms.Control
        Get
            Dim pnl As System.Windows.Forms.Panel = DirectCast(Me.PageParent, System.Windows.Forms.Panel)
            If pnl IsNot Nothing Then
                Dim frm As System.Windows.Forms.Form = DirectCast(pnl.Parent, System.Windows.Forms.Form)
                If frm IsNot Nothing Then
                    For Each ctrl As System.Windows.Forms.Control In frm.Controls
                        If ctrl.Name = "Footer" Then
                            For Each lbl As System.Windows.Forms.Control In ctrl.Controls
                                If lbl.Name = "FooterLabel" Then
                                    Return lbl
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
    ''' Without a footer label, reading returns an empty string and writing does nothing. The page
    ''' therefore still works when the host form has no footer.
    ''' </summary>
    Private Property FooterText() As String
        Get
            Dim footer As System.Windows.Forms.Control = FooterControl
            If footer Is Nothing Then
                Return ""
            Else
                Return FooterControl.Text
            End If
        End Get
        Set(ByVal value As String)
            Dim footer As System.Windows.Forms.Control = FooterControl
            If footer IsNot Nothing Then
                footer.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs when txtFace3RoofPitch loses focus. It recomputes the duo-pitch warning from both face
    ''' pitch boxes.
    ''' </summary>
    Private Sub txtFace1RoofPitch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFace3RoofPitch.Leave
        If CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes)).ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.DuoPitched AndAlso _
           Me.cboNoFrames.SelectedIndex <> 0 AndAlso Math.Abs(txtFace1RoofPitch.Value - txtFace3RoofPitch.Value) > 10 Then
            FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ in the ‘External Wind Pressure Coefficients’ screen."
        Else
            FooterText = ""
        End If
    End Sub

    ''' <summary>
    ''' Runs when txtFace1RoofPitch loses focus. It uses the same warning test as the handler above.
    ''' </summary>
    Private Sub txtFace3RoofPitch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFace1RoofPitch.Leave
        If CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes)).ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.DuoPitched AndAlso _
           Me.cboNoFrames.SelectedIndex <> 0 AndAlso Math.Abs(txtFace1RoofPitch.Value - txtFace3RoofPitch.Value) > 10 Then
            FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ in the ‘External Wind Pressure Coefficients’ screen."
        Else
            FooterText = ""
        End If
    End Sub

End Class

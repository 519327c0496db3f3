Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Reports
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections
Imports Evriria.Windows.Forms

Partial Public Class BuildingProjectWizardPage2

    Inherits WizardPageFormBase


    ''' <summary>
    ''' Moves keyboard focus out of the page at its two ends, onto the host's navigation buttons.
    ''' Tab from the last field, txtVolume, goes forward and Shift+Tab from the first field,
    ''' cmbRoofType, goes back. The host is the grandparent control, and it is either a
    ''' WizardContainer or a PageContainer.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            ' Only a plain Tab matches here; a Tab held with Ctrl or Shift produces a different
            ' keyData value and falls to the other cases.
            Case Keys.Tab
                If txtVolume.Focused Then
                    ' Any grandparent that is not a WizardContainer is cast to PageContainer, so
                    ' hosting the page anywhere else makes this cast fail.
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    ' Returning True consumes the key, so the default tab order does not move
                    ' focus back into the page.
                    Return True
                End If
            ' Shift+Tab arrives as the combined value Keys.Shift + Keys.Tab, which is why the sum
            ' is matched rather than Keys.Tab alone.
            Case Keys.Shift + Keys.Tab
                If cmbRoofType.Focused Then
                    If TypeOf Parent.Parent Is WizardContainer Then
                        CType(Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
            ' Any other key, and a Tab pressed while another field has focus, ends with False: the
            ' page does not handle it, and normal processing continues.
            Case Else
                Return False
        End Select
    End Function

    Private Sub BuildingProjectWizardPage2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim aw As Integer = Me.ClientRectangle.Width / 2
    End Sub

    ''' <summary>
    ''' Sets the size the page starts with before any layout or docking resizes it.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New System.Drawing.Size(1024, 768)
        End Get
    End Property


    ''' <summary>
    ''' Refits the current drawing to the view on every resize, so the picture or section keeps
    ''' filling the preview area.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' A resize can be raised before DesignView1 has been assigned, and this check avoids a
        ' null reference in that case.
        If DesignView1 IsNot Nothing Then
            DesignView1.ZoomAll()
        End If
    End Sub


    ''' <summary>
    ''' Each Switch helper resets its input to "0" whether it is being enabled or disabled. A new
    ''' roof type therefore always starts that input from zero. For example, a pitch of 6 typed for
    ''' MonoRoof becomes 0 after switching to FlatRoofSharpEaves, even though the box stays enabled.
    ''' The matching label is greyed out together with its input.
    ''' </summary>
    Private Sub SwitchRoofPitch(ByVal enabled As Boolean)
        txtRoofPitch.Text = "0"
        txtRoofPitch.Enabled = enabled
        lblRoofPitch.Enabled = enabled
    End Sub

    Private Sub SwitchFacePitch(ByVal enabled As Boolean)
        txtFace1RoofPitch.Text = "0"
        txtFace1RoofPitch.Enabled = enabled
        lblFace1RoofPitch.Enabled = enabled

        txtFace3RoofPitch.Text = "0"
        txtFace3RoofPitch.Enabled = enabled
        lblFace3RoofPitch.Enabled = enabled
    End Sub

    Private Sub SwitchRoofPitches(ByVal enabled As Boolean)
        txtRoofPitches.Text = "0"
        txtRoofPitches.Enabled = enabled
        lblRoofPitches.Enabled = enabled
    End Sub

    Private Sub SwitchParapet(ByVal enabled As Boolean)
        txtParapetHeight.Text = "0"
        txtParapetHeight.Enabled = enabled
        lblParapetHeight.Enabled = enabled
    End Sub

    Private Sub SwitchEaves(ByVal enabled As Boolean)
        txtEavesRadius.Text = "0"
        txtEavesRadius.Enabled = enabled
        lblEavesRadius.Enabled = enabled
    End Sub

    Private Sub SwitchMansard(ByVal enabled As Boolean)
        txtMansardSlope.Text = "0"
        txtMansardSlope.Enabled = enabled
        lblMansardSlope.Enabled = enabled
    End Sub


    ''' <summary>
    ''' One handler serves every dimension field and the structure and roof type combos. The focused
    ''' control's Tag holds the resource name of its explanatory picture, and a control whose Tag is
    ''' Nothing clears the preview instead.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _
        txtApexHeight.GotFocus, txtWallHeight.GotFocus, _
        txtFace13Length.GotFocus, txtFace24Length.GotFocus, _
        txtDiagonalDimension.GotFocus, txtRoofPitches.GotFocus, txtRoofPitch.GotFocus, _
        txtFace1RoofPitch.GotFocus, txtFace3RoofPitch.GotFocus, _
        txtParapetHeight.GotFocus, txtEavesRadius.GotFocus, txtMansardSlope.GotFocus, _
        txtVolume.GotFocus, txtGableHeight.GotFocus, txtCladdingThickness.GotFocus, _
        txtSheetingDimension.GotFocus, _
        txtFace1Cladding.GotFocus, txtFace1Sheeting.GotFocus, _
        txtFace2Cladding.GotFocus, txtFace2Sheeting.GotFocus, _
        txtFace3Cladding.GotFocus, txtFace3Sheeting.GotFocus, _
        txtFace4Cladding.GotFocus, txtFace4Sheeting.GotFocus, _
        Face1EavesBeamOffsetTextBox.GotFocus, Face2EavesBeamOffsetTextBox.GotFocus, _
        Face3EavesBeamOffsetTextBox.GotFocus, Face4EavesBeamOffsetTextBox.GotFocus, _
        InternalEavesBeamOffsetTextBox.GotFocus, cmbStructure.GotFocus, cmbRoofType.GotFocus

        ' Tag is an Object and is passed where a String is expected, so only string or Nothing
        ' Tags give a usable resource name.
        ShowImage(CType(sender, Control).Tag)
    End Sub


    ''' <summary>
    ''' Handles both a selection change and gaining focus, so the section drawing appears when the
    ''' box is entered as well as when its choice changes.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
    cmbRoofRafterSection.SelectedIndexChanged, cmbRoofRafterSection.GotFocus, _
    cboOuterWallColumnSection.SelectedIndexChanged, cboOuterWallColumnSection.GotFocus, _
    cboInnerWallColumnSection.SelectedIndexChanged, cboInnerWallColumnSection.GotFocus
        Dim cmb As ComboBox = CType(sender, ComboBox)
        ' The drawing is chosen by the runtime type of the selected item, so one handler serves
        ' beam and column lists alike. An item of any other type leaves the previous drawing in
        ' place.
        If (TypeOf CType(sender, ComboBox).SelectedItem Is Evriria.Solrorel.Sections.UniversalBeamSection) Then
            RenderUniversalBeamGraphic(cmb)
        ElseIf (TypeOf CType(sender, ComboBox).SelectedItem Is Evriria.Solrorel.Sections.UniversalColumnSection) Then
            RenderUniversalColumnGraphic(cmb)
        End If
    End Sub


    ''' <summary>
    ''' Picks the frame-count picture from the current roof type and, for duo and hipped roofs, from
    ''' the sign of the relevant pitch: a pitch of -5 shows the "Neg" picture and 0 or more shows
    ''' the "Pos" one.
    ''' </summary>
    Private Sub cboNoFrames_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cboNoFrames.GotFocus
        Dim typeConv As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes))

        ' The TypeConverter parses the combo's display text as an enum member name, so the text
        ' must exactly match a RoofTypes name or the conversion throws.
        Select Case CType(typeConv.ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes)
            Case BuildingDimensions.RoofTypes.DuoPitched
                If txtFace1RoofPitch.Value < 0 Then
                    ShowImage("NoFrames_3DuoNeg.png")
                ElseIf txtFace1RoofPitch.Value >= 0 Then
                    ShowImage("NoFrames_3DuoPos.png")
                Else
                    ' Reached only when neither comparison above holds.
                    ShowImage(Nothing)
                End If
            ' All four flat roof variants share one picture because their frame layout is drawn
            ' the same way.
            Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, BuildingDimensions.RoofTypes.FlatWithMansardEaves, BuildingDimensions.RoofTypes.FlatWithParapets, _
                 BuildingDimensions.RoofTypes.FlatWithSharpEaves
                ShowImage("NoFrames_3Flat.png")
            Case BuildingDimensions.RoofTypes.Hipped
                If txtRoofPitches.Value < 0 Then
                    ShowImage("NoFrames_3HippedNeg.png")
                ElseIf txtRoofPitches.Value >= 0 Then
                    ShowImage("NoFrames_3HippedPos.png")
                Else
                    ShowImage(Nothing)
                End If
            Case BuildingDimensions.RoofTypes.MonoPitched
                ShowImage("NoFrames_3Mono.png")
        End Select
    End Sub

    ''' <summary>
    ''' Reconfigures the page for the chosen roof type. It enables or disables and zeroes the
    ''' type-specific inputs, then repoints the picture Tags of the shared inputs at pictures for
    ''' this type. Fields that are not reassigned in a branch keep the Tag they had before.
    ''' </summary>
    Private Sub cmbRoofType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRoofType.SelectedIndexChanged
        ' Clearing the volume field's Tag makes focusing it show an empty preview rather than a
        ' picture.
        txtVolume.Tag = Nothing
        Dim typeConv As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes))

        Select Case CType(typeConv.ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes)
            ' Only DuoRoof uses two face pitches and only HippedRoof uses the single hipped pitch;
            ' every other type uses the single roof pitch. Eaves radius, parapet height and
            ' mansard slope each belong to exactly one flat roof variant.
            Case BuildingDimensions.RoofTypes.DuoPitched
                SwitchRoofPitch(False)
                SwitchFacePitch(True)
                SwitchRoofPitches(False)
                SwitchParapet(False)
                SwitchEaves(False)
                SwitchMansard(False)
                cmbRoofType.Tag = "DuoRoof.png"
                txtFace1RoofPitch.Tag = "DuoRoofFace1Pitch.png"
                txtFace3RoofPitch.Tag = "DuoRoofFace3Pitch.png"
                txtFace24Length.Tag = "DuoRoofFaces2and4.png"
                txtFace13Length.Tag = "DuoRoofFaces1and3.png"
                txtApexHeight.Tag = "DuoRoofApexHeight.png"
                txtWallHeight.Tag = "DuoRoofWallHeight.png"
                txtGableHeight.Tag = "DuoRoofGableHeight.png"
            Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                SwitchRoofPitch(True)
                SwitchFacePitch(False)
                SwitchRoofPitches(False)
                SwitchParapet(False)
                SwitchEaves(True)
                SwitchMansard(False)
                cmbRoofType.Tag = "FlatRoofCurvedEaves.png"
                txtRoofPitch.Tag = "FlatRoofCurvedEavesPitch.png"
                txtFace24Length.Tag = "FlatRoofCurvedEavesFaces2and4.png"
                txtFace13Length.Tag = "FlatRoofCurvedEavesFaces1and3.png"
                txtEavesRadius.Tag = "FlatRoofCurvedEavesRadius.png"
                txtApexHeight.Tag = "FlatRoofCurvedEavesApexHeight.png"
                txtWallHeight.Tag = "FlatRoofCurvedEavesWallHeight.png"
                txtGableHeight.Tag = "FlatRoofCurvedEavesGableHeight.png"
            Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                SwitchRoofPitch(True)
                SwitchFacePitch(False)
                SwitchRoofPitches(False)
                SwitchParapet(False)
                SwitchEaves(False)
                SwitchMansard(True)
                cmbRoofType.Tag = "FlatRoofMansard.png"
                txtRoofPitch.Tag = "FlatRoofMansardPitch.png"
                txtFace24Length.Tag = "FlatRoofMansardFaces2and4.png"
                txtFace13Length.Tag = "FlatRoofMansardFaces1and3.png"
                txtMansardSlope.Tag = "FlatRoofMansardMansardSlope.png"
                txtApexHeight.Tag = "FlatRoofMansardApexHeight.png"
                txtWallHeight.Tag = "FlatRoofMansardWallHeight.png"
                txtGableHeight.Tag = "FlatRoofMansardGableHeight.png"
            Case BuildingDimensions.RoofTypes.FlatWithParapets
                SwitchRoofPitch(True)
                SwitchFacePitch(False)
                SwitchRoofPitches(False)
                SwitchParapet(True)
                SwitchEaves(False)
                SwitchMansard(False)
                cmbRoofType.Tag = "FlatRoofParapets.png"
                txtRoofPitch.Tag = "FlatRoofParapetsPitch.png"
                txtFace24Length.Tag = "FlatRoofParapetsFaces2and4.png"
                txtFace13Length.Tag = "FlatRoofParapetsFaces1and3.png"
                txtParapetHeight.Tag = "FlatRoofParapetsParapetHeight.png"
                txtApexHeight.Tag = "FlatRoofParapetsApexHeight.png"
                txtWallHeight.Tag = "FlatRoofParapetsWallHeight.png"
                txtGableHeight.Tag = "FlatRoofParapetsGableHeight.png"
            Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                SwitchRoofPitch(True)
                SwitchFacePitch(False)
                SwitchRoofPitches(False)
                SwitchParapet(False)
                SwitchEaves(False)
                SwitchMansard(False)
                cmbRoofType.Tag = "FlatRoofSharp.png"
                txtRoofPitch.Tag = "FlatRoofSharpPitch.png"
                txtFace24Length.Tag = "FlatRoofSharpFaces2and4.png"
                txtFace13Length.Tag = "FlatRoofSharpFaces1and3.png"
                txtApexHeight.Tag = "FlatRoofSharpApexHeight.png"
                txtWallHeight.Tag = "FlatRoofSharpWallHeight.png"
                txtGableHeight.Tag = "FlatRoofSharpGableHeight.png"
            Case BuildingDimensions.RoofTypes.Hipped
                SwitchRoofPitch(False)
                SwitchFacePitch(False)
                SwitchRoofPitches(True)
                SwitchParapet(False)
                SwitchEaves(False)
                SwitchMansard(False)
                cmbRoofType.Tag = "HippedRoof.png"
                txtRoofPitches.Tag = "HippedRoofPitches.png"
                txtApexHeight.Tag = "HippedRoofApexHeight.png"
                txtFace24Length.Tag = "HippedFaces2and4.png"
                txtFace13Length.Tag = "HippedFaces1and3.png"
                txtWallHeight.Tag = "HippedRoofWallHeight.png"
                txtGableHeight.Tag = "HippedRoofGableHeight.png"
            Case BuildingDimensions.RoofTypes.MonoPitched
                SwitchRoofPitch(True)
                SwitchFacePitch(False)
                SwitchRoofPitches(False)
                SwitchParapet(False)
                SwitchEaves(False)
                SwitchMansard(False)
                cmbRoofType.Tag = "MonoRoof.png"
                txtRoofPitch.Tag = "MonoRoofPitch.png"
                txtApexHeight.Tag = "MonoRoofApexHeight.png"
                txtFace24Length.Tag = "MonoRoofFaces2and4.png"
                txtFace13Length.Tag = "MonoRoofFaces1and3.png"
                txtWallHeight.Tag = "MonoRoofWallHeight.png"
                txtGableHeight.Tag = "MonoRoofGableHeight.png"
        End Select

        ' Shows the overall picture for the newly chosen type straight away, without waiting for a
        ' field to gain focus.
        ShowImage(cmbRoofType.Tag)

        ' The warning needs all three conditions at once: a duo roof, a frame-count selection
        ' other than the first entry, and face pitches more than 10 degrees apart. For example,
        ' pitches of 5 and 18 differ by 13, which gives the warning, while 5 and 15 differ by
        ' exactly 10 and clear the footer.
        If CType(typeConv.ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes) = BuildingDimensions.RoofTypes.DuoPitched AndAlso _
        cboNoFrames.SelectedIndex <> 0 AndAlso CDbl(Math.Abs(txtFace1RoofPitch.Value - txtFace3RoofPitch.Value)) > 10 Then
            FooterText = "Warning: The wind coefficients in the software are based on a maximum difference in roof pitches of 10 degrees. You should enter the Cpe values manually by selecting ‘Override Calculated Pressure Coefficients’ in the ‘External Wind Pressure Coefficients’ screen."
        Else
            FooterText = ""
        End If
    End Sub

    ''' <summary>
    ''' Replaces whatever DesignView1 shows with the named embedded picture, or with nothing when
    ''' the name is Nothing. Clearing DrawingObjects first guarantees only one picture is ever
    ''' drawn.
    ''' </summary>
    Private Sub ShowImage(ByVal ResourceName As String)
        If ResourceName IsNot Nothing Then
            Dim img As ImageGraphic = Nothing
            img = New ImageGraphic(GetResource(ResourceName))
            DesignView1.DrawingObjects.Clear()
            ' Setting the surface to the picture's own rectangle lets the following ZoomAll fit
            ' exactly that picture into the view.
            DesignView1.SurfaceBounds = New Rectangle(img.Position, img.Size)
            DesignView1.DrawingObjects.Add(img)
            DesignView1.ZoomAll()
            ' Invalidate forces a repaint, because changing the drawing list alone does not redraw
            ' the control.
            DesignView1.Invalidate()
        Else
            ' With no name, the view is emptied and repainted, which blanks the preview for fields
            ' without a picture.
            DesignView1.DrawingObjects.Clear()
            Me.DesignView1.ZoomAll()
            DesignView1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Finds an embedded resource of this assembly by its short file name. It returns the open
    ''' stream, or Nothing when no resource has that name, and the caller is responsible for the
    ''' stream.
    ''' </summary>
    Public Function GetResource(ByVal ResourceName As String) As System.IO.Stream
        Dim resourceNames() As String = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            ' Manifest names carry the namespace prefix, so "MonoRoof.png" is looked for as
            ' "Evriria.Solrorel.Design.Windows.Forms.MonoRoof.png". A file name that differs in
            ' any character is not found.
            If resourceNames(i) = "Evriria.Solrorel.Design.Windows.Forms." & ResourceName Then
                Return System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(resourceNames(i))
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Draws the selected universal beam in elevation from its catalogue dimensions in millimetres,
    ''' replacing the preview picture. All the position arguments are zero, so the drawing starts at
    ''' the origin.
    ''' </summary>
    Private Sub RenderUniversalBeamGraphic(ByVal cmb As System.Windows.Forms.ComboBox)
        Dim uc As UniversalBeamSection = CType(cmb.SelectedItem, UniversalBeamSection)
        Dim gObj As GraphicObject = New UniversalBeamElevationGraphic(New Evriria.Drawing.Point3DR(0, _
                                0, _
                                0), _
                                New Evriria.Drawing.Point3DR(0, _
                                0, _
                                0), _
                                uc.SectionDepth_mm, _
                                uc.FlangeWidth_mm, _
                                uc.FlangeThickness_mm, _
                                uc.WebThickness_mm, _
                                uc.RootRadius_mm)

        ' Only the local reference is dropped; the section object itself is still held by the
        ' combo box.
        uc = Nothing

        With DesignView1
            ' The surface is sized from the drawn outline's bounds so that ZoomAll fits the
            ' section. The Single width and height are converted to Integer by rounding, so a
            ' width of 152.4 becomes 152.
            .SurfaceBounds = New Rectangle(0, _
                                           0, _
                                           gObj.Path.GetBounds().Width, _
                                           gObj.Path().GetBounds().Height)
            ' Existing objects, including any preview picture, are removed first so the section is
            ' the only thing drawn.
            .DeleteAllObjects(False)
            .DrawingObjects.Add(gObj)
            .ZoomAll()
            ' Makes the drawing surface visible, so the section outline is displayed.
            .SurfaceVisible = True
        End With

    End Sub

    ''' <summary>
    ''' Draws the selected universal column in plan from its catalogue dimensions, replacing the
    ''' preview picture in the same way as the beam drawing.
    ''' </summary>
    Private Sub RenderUniversalColumnGraphic(ByVal cmb As System.Windows.Forms.ComboBox)
        Dim uc As UniversalColumnSection = CType(cmb.SelectedItem, UniversalColumnSection)
        ' Half the flange width and half the depth are passed as the first coordinates. For
        ' example, a 254.6 mm wide, 260.3 mm deep section gives 127.3 and 130.15.
        Dim gObj As GraphicObject = New UniversalColumnPlanGraphic(uc.FlangeWidth_mm / 2, _
                                                        uc.SectionDepth_mm / 2, _
                                                        0, _
                                                        uc.FlangeWidth_mm / 2, _
                                                        uc.SectionDepth_mm / 2, _
                                                        0, _
                                                        uc.SectionDepth_mm, _
                                                        uc.FlangeWidth_mm, _
                                                        uc.FlangeThickness_mm, _
                                                        uc.WebThickness_mm, _
                                                        uc.RootRadius_mm, _
                                                        0)

        uc = Nothing

        With DesignView1
            .SurfaceBounds = New Rectangle(0, _
                                           0, _
                                           gObj.Path.GetBounds().Width, _
                                           gObj.Path().GetBounds().Height)
            .DeleteAllObjects(False)
            .DrawingObjects.Add(gObj)
            .ZoomAll()
            .SurfaceVisible = True
        End With

    End Sub


    ''' <summary>
    ''' Writes every field on the page into the shared project's BuildingDimensions and always
    ''' returns True, so leaving the page is never blocked here. Values are copied as they stand,
    ''' including the zeros set by the Switch helpers for inputs the roof type does not use.
    ''' </summary>
    Public Overrides Function BackValidation() As Boolean
        With Evriria.Solrorel.Design.Projects.Project.SharedInstance.BuildingDimensions
            Dim typeConv As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(BuildingDimensions.RoofTypes))
            ' Uses the same name parsing as the roof type handlers, so display text that is not an
            ' enum name throws here.
            .RoofType = CType(typeConv.ConvertFromString(cmbRoofType.Text), BuildingDimensions.RoofTypes)
            .RoofPitch_degrees = txtRoofPitch.Value
            .Face1RoofPitch_degrees = txtFace1RoofPitch.Value
            .Face3RoofPitch_degrees = txtFace3RoofPitch.Value
            .HippedRoofPitch_degrees = txtRoofPitches.Value
            .ParapetHeight_mm = txtParapetHeight.Value
            .EavesRadius_mm = txtEavesRadius.Value
            .MansardSlope_degrees = txtMansardSlope.Value
            ' The frame count is parsed from the combo's text, so text that is not a whole number
            ' makes CInt throw.
            .NumberOfFrames = CInt(cboNoFrames.Text)
            .LengthOfFaces1And3_mm = txtFace13Length.Value
            .LengthOfFaces2And4_mm = txtFace24Length.Value
            .ApexHeight_mm = txtApexHeight.Value
            .RoofDiagonalDimension_a_mm = txtDiagonalDimension.Value
            ' Each section box must have a selection here, because SelectedItem is Nothing
            ' otherwise and calling ToString on it fails. The same applies to the two column boxes
            ' below.
            .RoofRafterSectionName = cmbRoofRafterSection.SelectedItem.ToString()
            .RoofSheetingDimension_mm = txtSheetingDimension.Value
            .RoofCladdingThickness_mm = txtCladdingThickness.Value

            .GableHeight_mm = txtGableHeight.Value
            .WallHeight_mm = txtWallHeight.Value
            .OuterWallColumnSectionName = cboOuterWallColumnSection.SelectedItem.ToString()
            .InnerWallColumnSectionName = cboInnerWallColumnSection.SelectedItem.ToString()

            .WallFace1CladdingThickness_mm = txtFace1Cladding.Value
            .WallFace1SheetingDimension_mm = txtFace1Sheeting.Value
            .WallFace1EavesBeamOffset_mm = Face1EavesBeamOffsetTextBox.Value

            .WallFace2CladdingThickness_mm = txtFace2Cladding.Value
            .WallFace2SheetingDimension_mm = txtFace2Sheeting.Value
            .WallFace2EavesBeamOffset_mm = Face2EavesBeamOffsetTextBox.Value

            .WallFace3CladdingThickness_mm = txtFace3Cladding.Value
            .WallFace3SheetingDimension_mm = txtFace3Sheeting.Value
            .WallFace3EavesBeamOffset_mm = Face3EavesBeamOffsetTextBox.Value

            .WallFace4CladdingThickness_mm = txtFace4Cladding.Value
            .WallFace4SheetingDimension_mm = txtFace4Sheeting.Value
            .WallFace4EavesBeamOffset_mm = Face4EavesBeamOffsetTextBox.Value

            .InternalEavesBeamOffset_mm = InternalEavesBeamOffsetTextBox.Value
            ' The structure type is taken from the list position, so the combo's item order must
            ' match the StructureTypes values. An empty selection gives -1.
            .TypeOfStructure = CType(cmbStructure.SelectedIndex, BuildingDimensions.StructureTypes)
            .InternalVolumeOfBuilding_m3 = txtVolume.Value

        End With

        ' Clears any roof pitch warning so it does not carry over to the next page shown.
        FooterText = ""

        Return True
    End Function


End Class

Partial Class BuildingProjectWizardPage2
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbStructure As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtRoofPitches As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblRoofPitches As System.Windows.Forms.Label
    Friend WithEvents txtRoofPitch As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblRoofPitch As System.Windows.Forms.Label
    Friend WithEvents grpRoofPitch As System.Windows.Forms.GroupBox
    Friend WithEvents cboOuterWallColumnSection As System.Windows.Forms.ComboBox
    Friend WithEvents cboInnerWallColumnSection As System.Windows.Forms.ComboBox
    Friend WithEvents cboNoFrames As System.Windows.Forms.ComboBox
    Friend WithEvents lblInnerWallColumnSection As System.Windows.Forms.Label
    Friend WithEvents InternalEavesBeamOffsetTextBox As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents InternalEavesBeamOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents txtFace3RoofPitch As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblFace3RoofPitch As System.Windows.Forms.Label
    Friend WithEvents txtFace1RoofPitch As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblFace1RoofPitch As System.Windows.Forms.Label
    Friend WithEvents Face2EavesBeamOffsetTextBox As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Face2EavesBeamOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents Face1EavesBeamOffsetTextBox As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Face1EavesBeamOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents Face4EavesBeamOffsetTextBox As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Face4EavesBeamOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents Face3EavesBeamOffsetTextBox As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Face3EavesBeamOffsetLabel As System.Windows.Forms.Label
    Friend WithEvents txtFace2Cladding As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace2Sheeting As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace1Cladding As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace4Cladding As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace1Sheeting As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace4Sheeting As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace3Cladding As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtFace3Sheeting As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblFace2Cladding As System.Windows.Forms.Label
    Friend WithEvents lblFace2Sheeting As System.Windows.Forms.Label
    Friend WithEvents lblFace1Cladding As System.Windows.Forms.Label
    Friend WithEvents lblFace1Sheeting As System.Windows.Forms.Label
    Friend WithEvents lblFace4Cladding As System.Windows.Forms.Label
    Friend WithEvents lblFace4Sheeting As System.Windows.Forms.Label
    Friend WithEvents lblFace3Cladding As System.Windows.Forms.Label
    Friend WithEvents lblFace3Sheeting As System.Windows.Forms.Label
End Class

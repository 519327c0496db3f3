Partial Class BuildingProjectWizardPage2
  Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.lblRooftype = New System.Windows.Forms.Label
    Me.grpRoof = New System.Windows.Forms.GroupBox
    Me.cboNoFrames = New System.Windows.Forms.ComboBox
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.grpRoofPitch = New System.Windows.Forms.GroupBox
    Me.txtFace3RoofPitch = New Evriria.Windows.Forms.NumericTextBox
    Me.lblFace3RoofPitch = New System.Windows.Forms.Label
    Me.txtFace1RoofPitch = New Evriria.Windows.Forms.NumericTextBox
    Me.lblFace1RoofPitch = New System.Windows.Forms.Label
    Me.txtRoofPitches = New Evriria.Windows.Forms.NumericTextBox
    Me.lblRoofPitches = New System.Windows.Forms.Label
    Me.txtRoofPitch = New Evriria.Windows.Forms.NumericTextBox
    Me.lblRoofPitch = New System.Windows.Forms.Label
    Me.cmbRoofType = New System.Windows.Forms.ComboBox
    Me.txtDiagonalDimension = New Evriria.Windows.Forms.NumericTextBox
    Me.lblDiagonalDimension = New System.Windows.Forms.Label
    Me.txtCladdingThickness = New Evriria.Windows.Forms.NumericTextBox
    Me.lblCladdingThickness = New System.Windows.Forms.Label
    Me.txtSheetingDimension = New Evriria.Windows.Forms.NumericTextBox
    Me.lblSheetingDimension = New System.Windows.Forms.Label
    Me.lblNoFrames = New System.Windows.Forms.Label
    Me.txtParapetHeight = New Evriria.Windows.Forms.NumericTextBox
    Me.lblParapetHeight = New System.Windows.Forms.Label
    Me.txtFace13Length = New Evriria.Windows.Forms.NumericTextBox
    Me.lblFace13Length = New System.Windows.Forms.Label
    Me.txtEavesRadius = New Evriria.Windows.Forms.NumericTextBox
    Me.lblEavesRadius = New System.Windows.Forms.Label
    Me.txtApexHeight = New Evriria.Windows.Forms.NumericTextBox
    Me.lblApexHeight = New System.Windows.Forms.Label
    Me.txtFace24Length = New Evriria.Windows.Forms.NumericTextBox
    Me.lblFace24Length = New System.Windows.Forms.Label
    Me.txtMansardSlope = New Evriria.Windows.Forms.NumericTextBox
    Me.lblMansardSlope = New System.Windows.Forms.Label
    Me.cmbRoofRafterSection = New System.Windows.Forms.ComboBox
    Me.lblRoofRaterSection = New System.Windows.Forms.Label
    Me.DesignView1 = New Evriria.Solrorel.Design.Controls.DesignView
    Me.grpWall = New System.Windows.Forms.GroupBox
    Me.InternalEavesBeamOffsetTextBox = New Evriria.Windows.Forms.NumericTextBox
    Me.InternalEavesBeamOffsetLabel = New System.Windows.Forms.Label
    Me.Face2EavesBeamOffsetTextBox = New Evriria.Windows.Forms.NumericTextBox
    Me.Face2EavesBeamOffsetLabel = New System.Windows.Forms.Label
    Me.Face1EavesBeamOffsetTextBox = New Evriria.Windows.Forms.NumericTextBox
    Me.Face1EavesBeamOffsetLabel = New System.Windows.Forms.Label
    Me.Face4EavesBeamOffsetTextBox = New Evriria.Windows.Forms.NumericTextBox
    Me.Face4EavesBeamOffsetLabel = New System.Windows.Forms.Label
    Me.Face3EavesBeamOffsetTextBox = New Evriria.Windows.Forms.NumericTextBox
    Me.Face3EavesBeamOffsetLabel = New System.Windows.Forms.Label
    Me.cboInnerWallColumnSection = New System.Windows.Forms.ComboBox
    Me.lblInnerWallColumnSection = New System.Windows.Forms.Label
    Me.Label17 = New System.Windows.Forms.Label
    Me.cmbStructure = New System.Windows.Forms.ComboBox
    Me.cboOuterWallColumnSection = New System.Windows.Forms.ComboBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.txtVolume = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace2Cladding = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace2Sheeting = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace1Cladding = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace4Cladding = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace1Sheeting = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace4Sheeting = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace3Cladding = New Evriria.Windows.Forms.NumericTextBox
    Me.txtGableHeight = New Evriria.Windows.Forms.NumericTextBox
    Me.txtWallHeight = New Evriria.Windows.Forms.NumericTextBox
    Me.txtFace3Sheeting = New Evriria.Windows.Forms.NumericTextBox
    Me.lblVolume = New System.Windows.Forms.Label
    Me.lblFace2Cladding = New System.Windows.Forms.Label
    Me.lblFace2Sheeting = New System.Windows.Forms.Label
    Me.lblFace1Cladding = New System.Windows.Forms.Label
    Me.lblFace1Sheeting = New System.Windows.Forms.Label
    Me.lblFace4Cladding = New System.Windows.Forms.Label
    Me.lblFace4Sheeting = New System.Windows.Forms.Label
    Me.lblFace3Cladding = New System.Windows.Forms.Label
    Me.lblFace3Sheeting = New System.Windows.Forms.Label
    Me.lblWallHeight = New System.Windows.Forms.Label
    Me.lblGableHeight = New System.Windows.Forms.Label
    Me.grpRoof.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.grpRoofPitch.SuspendLayout()
    Me.grpWall.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblRooftype
    '
    Me.lblRooftype.Location = New System.Drawing.Point(7, 21)
    Me.lblRooftype.Name = "lblRooftype"
    Me.lblRooftype.Size = New System.Drawing.Size(64, 21)
    Me.lblRooftype.TabIndex = 0
    Me.lblRooftype.Text = "Roof Type"
    Me.lblRooftype.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'grpRoof
    '
    Me.grpRoof.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpRoof.Controls.Add(Me.cboNoFrames)
    Me.grpRoof.Controls.Add(Me.Panel1)
    Me.grpRoof.Controls.Add(Me.cmbRoofType)
    Me.grpRoof.Controls.Add(Me.txtDiagonalDimension)
    Me.grpRoof.Controls.Add(Me.lblDiagonalDimension)
    Me.grpRoof.Controls.Add(Me.txtCladdingThickness)
    Me.grpRoof.Controls.Add(Me.lblCladdingThickness)
    Me.grpRoof.Controls.Add(Me.txtSheetingDimension)
    Me.grpRoof.Controls.Add(Me.lblSheetingDimension)
    Me.grpRoof.Controls.Add(Me.lblNoFrames)
    Me.grpRoof.Controls.Add(Me.txtParapetHeight)
    Me.grpRoof.Controls.Add(Me.lblParapetHeight)
    Me.grpRoof.Controls.Add(Me.txtFace13Length)
    Me.grpRoof.Controls.Add(Me.lblFace13Length)
    Me.grpRoof.Controls.Add(Me.txtEavesRadius)
    Me.grpRoof.Controls.Add(Me.lblEavesRadius)
    Me.grpRoof.Controls.Add(Me.txtApexHeight)
    Me.grpRoof.Controls.Add(Me.lblApexHeight)
    Me.grpRoof.Controls.Add(Me.txtFace24Length)
    Me.grpRoof.Controls.Add(Me.lblFace24Length)
    Me.grpRoof.Controls.Add(Me.txtMansardSlope)
    Me.grpRoof.Controls.Add(Me.lblMansardSlope)
    Me.grpRoof.Controls.Add(Me.cmbRoofRafterSection)
    Me.grpRoof.Controls.Add(Me.lblRoofRaterSection)
    Me.grpRoof.Controls.Add(Me.lblRooftype)
    Me.grpRoof.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpRoof.Location = New System.Drawing.Point(8, 6)
    Me.grpRoof.Name = "grpRoof"
    Me.grpRoof.Size = New System.Drawing.Size(713, 220)
    Me.grpRoof.TabIndex = 0
    Me.grpRoof.TabStop = False
    Me.grpRoof.Text = "Roof"
    '
    'cboNoFrames
    '
    Me.cboNoFrames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboNoFrames.Location = New System.Drawing.Point(590, 55)
    Me.cboNoFrames.Name = "cboNoFrames"
    Me.cboNoFrames.Size = New System.Drawing.Size(66, 21)
    Me.cboNoFrames.TabIndex = 11
    '
    'Panel1
    '
    Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Panel1.Controls.Add(Me.grpRoofPitch)
    Me.Panel1.Location = New System.Drawing.Point(4, 85)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(706, 64)
    Me.Panel1.TabIndex = 12
    '
    'grpRoofPitch
    '
    Me.grpRoofPitch.Controls.Add(Me.txtFace3RoofPitch)
    Me.grpRoofPitch.Controls.Add(Me.lblFace3RoofPitch)
    Me.grpRoofPitch.Controls.Add(Me.txtFace1RoofPitch)
    Me.grpRoofPitch.Controls.Add(Me.lblFace1RoofPitch)
    Me.grpRoofPitch.Controls.Add(Me.txtRoofPitches)
    Me.grpRoofPitch.Controls.Add(Me.lblRoofPitches)
    Me.grpRoofPitch.Controls.Add(Me.txtRoofPitch)
    Me.grpRoofPitch.Controls.Add(Me.lblRoofPitch)
    Me.grpRoofPitch.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpRoofPitch.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpRoofPitch.Location = New System.Drawing.Point(0, 0)
    Me.grpRoofPitch.Name = "grpRoofPitch"
    Me.grpRoofPitch.Size = New System.Drawing.Size(706, 64)
    Me.grpRoofPitch.TabIndex = 0
    Me.grpRoofPitch.TabStop = False
    Me.grpRoofPitch.Text = "Roof Pitch (degrees)"
    '
    'txtFace3RoofPitch
    '
    Me.txtFace3RoofPitch.CanBeNegative = True
    Me.txtFace3RoofPitch.CausesValidation = False
    Me.txtFace3RoofPitch.FormatString = "#0.000"
    Me.txtFace3RoofPitch.FormatZeroASBlank = True
    Me.txtFace3RoofPitch.Location = New System.Drawing.Point(358, 28)
    Me.txtFace3RoofPitch.Max = 0
    Me.txtFace3RoofPitch.MaxLength = 6
    Me.txtFace3RoofPitch.Min = 0
    Me.txtFace3RoofPitch.Name = "txtFace3RoofPitch"
    Me.txtFace3RoofPitch.Numeric = True
    Me.txtFace3RoofPitch.Size = New System.Drawing.Size(64, 20)
    Me.txtFace3RoofPitch.TabIndex = 3
    Me.txtFace3RoofPitch.Tag = "RoofPitchFace3.png"
    '
    'lblFace3RoofPitch
    '
    Me.lblFace3RoofPitch.Location = New System.Drawing.Point(225, 28)
    Me.lblFace3RoofPitch.Name = "lblFace3RoofPitch"
    Me.lblFace3RoofPitch.Size = New System.Drawing.Size(133, 21)
    Me.lblFace3RoofPitch.TabIndex = 2
    Me.lblFace3RoofPitch.Text = "Duo-pitched Roof: Face 1"
    Me.lblFace3RoofPitch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtFace1RoofPitch
    '
    Me.txtFace1RoofPitch.CanBeNegative = True
    Me.txtFace1RoofPitch.CausesValidation = False
    Me.txtFace1RoofPitch.FormatString = "#0.000"
    Me.txtFace1RoofPitch.FormatZeroASBlank = True
    Me.txtFace1RoofPitch.Location = New System.Drawing.Point(464, 28)
    Me.txtFace1RoofPitch.Max = 0
    Me.txtFace1RoofPitch.MaxLength = 6
    Me.txtFace1RoofPitch.Min = 0
    Me.txtFace1RoofPitch.Name = "txtFace1RoofPitch"
    Me.txtFace1RoofPitch.Numeric = True
    Me.txtFace1RoofPitch.Size = New System.Drawing.Size(56, 20)
    Me.txtFace1RoofPitch.TabIndex = 5
    Me.txtFace1RoofPitch.Tag = "RoofPitchFace1.png"
    '
    'lblFace1RoofPitch
    '
    Me.lblFace1RoofPitch.Location = New System.Drawing.Point(423, 28)
    Me.lblFace1RoofPitch.Name = "lblFace1RoofPitch"
    Me.lblFace1RoofPitch.Size = New System.Drawing.Size(39, 21)
    Me.lblFace1RoofPitch.TabIndex = 4
    Me.lblFace1RoofPitch.Text = "Face 3"
    Me.lblFace1RoofPitch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtRoofPitches
    '
    Me.txtRoofPitches.CanBeNegative = True
    Me.txtRoofPitches.FormatString = "#0.000"
    Me.txtRoofPitches.FormatZeroASBlank = True
    Me.txtRoofPitches.Location = New System.Drawing.Point(596, 28)
    Me.txtRoofPitches.Max = 0
    Me.txtRoofPitches.MaxLength = 6
    Me.txtRoofPitches.Min = 0
    Me.txtRoofPitches.Name = "txtRoofPitches"
    Me.txtRoofPitches.Numeric = True
    Me.txtRoofPitches.Size = New System.Drawing.Size(56, 20)
    Me.txtRoofPitches.TabIndex = 7
    '
    'lblRoofPitches
    '
    Me.lblRoofPitches.Location = New System.Drawing.Point(527, 28)
    Me.lblRoofPitches.Name = "lblRoofPitches"
    Me.lblRoofPitches.Size = New System.Drawing.Size(67, 21)
    Me.lblRoofPitches.TabIndex = 6
    Me.lblRoofPitches.Text = "Hipped Roof"
    Me.lblRoofPitches.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtRoofPitch
    '
    Me.txtRoofPitch.CanBeNegative = True
    Me.txtRoofPitch.FormatString = "#0.000"
    Me.txtRoofPitch.FormatZeroASBlank = True
    Me.txtRoofPitch.Location = New System.Drawing.Point(152, 28)
    Me.txtRoofPitch.Max = 0
    Me.txtRoofPitch.MaxLength = 6
    Me.txtRoofPitch.Min = 0
    Me.txtRoofPitch.Name = "txtRoofPitch"
    Me.txtRoofPitch.Numeric = True
    Me.txtRoofPitch.Size = New System.Drawing.Size(66, 20)
    Me.txtRoofPitch.TabIndex = 1
    '
    'lblRoofPitch
    '
    Me.lblRoofPitch.Location = New System.Drawing.Point(7, 28)
    Me.lblRoofPitch.Name = "lblRoofPitch"
    Me.lblRoofPitch.Size = New System.Drawing.Size(132, 21)
    Me.lblRoofPitch.TabIndex = 0
    Me.lblRoofPitch.Text = "Flat && Mono-pitched Roof"
    Me.lblRoofPitch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmbRoofType
    '
    Me.cmbRoofType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbRoofType.Items.AddRange(New Object() {"Duo Pitched Roof", "Flat Roof Mansard Eaves", "Mono Pitched Roof", "Flat Roof Parapets", "Flat Roof Sharp Eaves"})
    Me.cmbRoofType.Location = New System.Drawing.Point(69, 21)
    Me.cmbRoofType.Name = "cmbRoofType"
    Me.cmbRoofType.Size = New System.Drawing.Size(152, 21)
    Me.cmbRoofType.TabIndex = 1
    '
    'txtDiagonalDimension
    '
    Me.txtDiagonalDimension.CanBeNegative = False
    Me.txtDiagonalDimension.CausesValidation = False
    Me.txtDiagonalDimension.FormatString = "#####0"
    Me.txtDiagonalDimension.FormatZeroASBlank = True
    Me.txtDiagonalDimension.Location = New System.Drawing.Point(361, 55)
    Me.txtDiagonalDimension.Max = 0
    Me.txtDiagonalDimension.MaxLength = 6
    Me.txtDiagonalDimension.Min = 0
    Me.txtDiagonalDimension.Name = "txtDiagonalDimension"
    Me.txtDiagonalDimension.Numeric = True
    Me.txtDiagonalDimension.Size = New System.Drawing.Size(64, 20)
    Me.txtDiagonalDimension.TabIndex = 9
    Me.txtDiagonalDimension.Tag = "RoofDiagonalDim.png"
    '
    'lblDiagonalDimension
    '
    Me.lblDiagonalDimension.Location = New System.Drawing.Point(228, 55)
    Me.lblDiagonalDimension.Name = "lblDiagonalDimension"
    Me.lblDiagonalDimension.Size = New System.Drawing.Size(135, 21)
    Me.lblDiagonalDimension.TabIndex = 8
    Me.lblDiagonalDimension.Text = "Diagonal Dimension (mm)"
    Me.lblDiagonalDimension.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtCladdingThickness
    '
    Me.txtCladdingThickness.CanBeNegative = False
    Me.txtCladdingThickness.CausesValidation = False
    Me.txtCladdingThickness.FormatString = "###0.000"
    Me.txtCladdingThickness.FormatZeroASBlank = True
    Me.txtCladdingThickness.Location = New System.Drawing.Point(361, 189)
    Me.txtCladdingThickness.Max = 0
    Me.txtCladdingThickness.MaxLength = 8
    Me.txtCladdingThickness.Min = 0
    Me.txtCladdingThickness.Name = "txtCladdingThickness"
    Me.txtCladdingThickness.Numeric = True
    Me.txtCladdingThickness.Size = New System.Drawing.Size(64, 20)
    Me.txtCladdingThickness.TabIndex = 21
    Me.txtCladdingThickness.Tag = "RoofCladdingThickness.png"
    '
    'lblCladdingThickness
    '
    Me.lblCladdingThickness.Location = New System.Drawing.Point(228, 189)
    Me.lblCladdingThickness.Name = "lblCladdingThickness"
    Me.lblCladdingThickness.Size = New System.Drawing.Size(152, 21)
    Me.lblCladdingThickness.TabIndex = 20
    Me.lblCladdingThickness.Text = "Cladding Thickness (mm)"
    Me.lblCladdingThickness.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtSheetingDimension
    '
    Me.txtSheetingDimension.CanBeNegative = False
    Me.txtSheetingDimension.CausesValidation = False
    Me.txtSheetingDimension.FormatString = "###0.000"
    Me.txtSheetingDimension.FormatZeroASBlank = True
    Me.txtSheetingDimension.Location = New System.Drawing.Point(155, 189)
    Me.txtSheetingDimension.Max = 0
    Me.txtSheetingDimension.MaxLength = 8
    Me.txtSheetingDimension.Min = 0
    Me.txtSheetingDimension.Name = "txtSheetingDimension"
    Me.txtSheetingDimension.Numeric = True
    Me.txtSheetingDimension.Size = New System.Drawing.Size(66, 20)
    Me.txtSheetingDimension.TabIndex = 19
    Me.txtSheetingDimension.Tag = "RoofSheetingDim.png"
    '
    'lblSheetingDimension
    '
    Me.lblSheetingDimension.Location = New System.Drawing.Point(7, 189)
    Me.lblSheetingDimension.Name = "lblSheetingDimension"
    Me.lblSheetingDimension.Size = New System.Drawing.Size(136, 21)
    Me.lblSheetingDimension.TabIndex = 18
    Me.lblSheetingDimension.Text = "Sheeting Dimension (mm)"
    Me.lblSheetingDimension.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblNoFrames
    '
    Me.lblNoFrames.Location = New System.Drawing.Point(429, 55)
    Me.lblNoFrames.Name = "lblNoFrames"
    Me.lblNoFrames.Size = New System.Drawing.Size(98, 21)
    Me.lblNoFrames.TabIndex = 10
    Me.lblNoFrames.Text = "Number of Frames"
    Me.lblNoFrames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtParapetHeight
    '
    Me.txtParapetHeight.CanBeNegative = False
    Me.txtParapetHeight.CausesValidation = False
    Me.txtParapetHeight.FormatString = "####0.000"
    Me.txtParapetHeight.FormatZeroASBlank = True
    Me.txtParapetHeight.Location = New System.Drawing.Point(155, 157)
    Me.txtParapetHeight.Max = 0
    Me.txtParapetHeight.MaxLength = 9
    Me.txtParapetHeight.Min = 0
    Me.txtParapetHeight.Name = "txtParapetHeight"
    Me.txtParapetHeight.Numeric = True
    Me.txtParapetHeight.Size = New System.Drawing.Size(66, 20)
    Me.txtParapetHeight.TabIndex = 13
    '
    'lblParapetHeight
    '
    Me.lblParapetHeight.Location = New System.Drawing.Point(7, 157)
    Me.lblParapetHeight.Name = "lblParapetHeight"
    Me.lblParapetHeight.Size = New System.Drawing.Size(152, 21)
    Me.lblParapetHeight.TabIndex = 12
    Me.lblParapetHeight.Text = "Parapet Height (mm)"
    Me.lblParapetHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtFace13Length
    '
    Me.txtFace13Length.CanBeNegative = False
    Me.txtFace13Length.CausesValidation = False
    Me.txtFace13Length.FormatString = "#######0.000"
    Me.txtFace13Length.FormatZeroASBlank = True
    Me.txtFace13Length.Location = New System.Drawing.Point(361, 21)
    Me.txtFace13Length.Max = 0
    Me.txtFace13Length.MaxLength = 12
    Me.txtFace13Length.Min = 0
    Me.txtFace13Length.Name = "txtFace13Length"
    Me.txtFace13Length.Numeric = True
    Me.txtFace13Length.Size = New System.Drawing.Size(64, 20)
    Me.txtFace13Length.TabIndex = 3
    '
    'lblFace13Length
    '
    Me.lblFace13Length.Location = New System.Drawing.Point(228, 21)
    Me.lblFace13Length.Name = "lblFace13Length"
    Me.lblFace13Length.Size = New System.Drawing.Size(136, 21)
    Me.lblFace13Length.TabIndex = 2
    Me.lblFace13Length.Text = "Faces 1 & 3 Length (mm)"
    Me.lblFace13Length.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblFace13Length.UseMnemonic = False
    '
    'txtEavesRadius
    '
    Me.txtEavesRadius.CanBeNegative = False
    Me.txtEavesRadius.CausesValidation = False
    Me.txtEavesRadius.FormatString = "####0.000"
    Me.txtEavesRadius.FormatZeroASBlank = True
    Me.txtEavesRadius.Location = New System.Drawing.Point(361, 157)
    Me.txtEavesRadius.Max = 0
    Me.txtEavesRadius.MaxLength = 9
    Me.txtEavesRadius.Min = 0
    Me.txtEavesRadius.Name = "txtEavesRadius"
    Me.txtEavesRadius.Numeric = True
    Me.txtEavesRadius.Size = New System.Drawing.Size(64, 20)
    Me.txtEavesRadius.TabIndex = 15
    Me.txtEavesRadius.Tag = "EvesRadius.png"
    '
    'lblEavesRadius
    '
    Me.lblEavesRadius.Location = New System.Drawing.Point(228, 157)
    Me.lblEavesRadius.Name = "lblEavesRadius"
    Me.lblEavesRadius.Size = New System.Drawing.Size(152, 21)
    Me.lblEavesRadius.TabIndex = 14
    Me.lblEavesRadius.Text = "Eaves Radius (mm)"
    Me.lblEavesRadius.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtApexHeight
    '
    Me.txtApexHeight.CanBeNegative = False
    Me.txtApexHeight.CausesValidation = False
    Me.txtApexHeight.FormatString = "#####0.000"
    Me.txtApexHeight.FormatZeroASBlank = True
    Me.txtApexHeight.Location = New System.Drawing.Point(155, 55)
    Me.txtApexHeight.Max = 0
    Me.txtApexHeight.MaxLength = 10
    Me.txtApexHeight.Min = 0
    Me.txtApexHeight.Name = "txtApexHeight"
    Me.txtApexHeight.Numeric = True
    Me.txtApexHeight.Size = New System.Drawing.Size(66, 20)
    Me.txtApexHeight.TabIndex = 7
    '
    'lblApexHeight
    '
    Me.lblApexHeight.Location = New System.Drawing.Point(7, 55)
    Me.lblApexHeight.Name = "lblApexHeight"
    Me.lblApexHeight.Size = New System.Drawing.Size(152, 21)
    Me.lblApexHeight.TabIndex = 6
    Me.lblApexHeight.Text = "Apex Height (mm)"
    Me.lblApexHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtFace24Length
    '
    Me.txtFace24Length.CanBeNegative = False
    Me.txtFace24Length.CausesValidation = False
    Me.txtFace24Length.FormatString = "#######0.000"
    Me.txtFace24Length.FormatZeroASBlank = True
    Me.txtFace24Length.Location = New System.Drawing.Point(590, 21)
    Me.txtFace24Length.Max = 0
    Me.txtFace24Length.MaxLength = 12
    Me.txtFace24Length.Min = 0
    Me.txtFace24Length.Name = "txtFace24Length"
    Me.txtFace24Length.Numeric = True
    Me.txtFace24Length.Size = New System.Drawing.Size(66, 20)
    Me.txtFace24Length.TabIndex = 5
    '
    'lblFace24Length
    '
    Me.lblFace24Length.Location = New System.Drawing.Point(429, 21)
    Me.lblFace24Length.Name = "lblFace24Length"
    Me.lblFace24Length.Size = New System.Drawing.Size(152, 21)
    Me.lblFace24Length.TabIndex = 4
    Me.lblFace24Length.Text = "Faces 2 & 4 Length (mm)"
    Me.lblFace24Length.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblFace24Length.UseMnemonic = False
    '
    'txtMansardSlope
    '
    Me.txtMansardSlope.CanBeNegative = False
    Me.txtMansardSlope.CausesValidation = False
    Me.txtMansardSlope.FormatString = "#0.000"
    Me.txtMansardSlope.FormatZeroASBlank = True
    Me.txtMansardSlope.Location = New System.Drawing.Point(590, 157)
    Me.txtMansardSlope.Max = 0
    Me.txtMansardSlope.MaxLength = 6
    Me.txtMansardSlope.Min = 0
    Me.txtMansardSlope.Name = "txtMansardSlope"
    Me.txtMansardSlope.Numeric = True
    Me.txtMansardSlope.Size = New System.Drawing.Size(66, 20)
    Me.txtMansardSlope.TabIndex = 17
    Me.txtMansardSlope.Tag = "MansardSlope.png"
    '
    'lblMansardSlope
    '
    Me.lblMansardSlope.Location = New System.Drawing.Point(429, 157)
    Me.lblMansardSlope.Name = "lblMansardSlope"
    Me.lblMansardSlope.Size = New System.Drawing.Size(136, 21)
    Me.lblMansardSlope.TabIndex = 16
    Me.lblMansardSlope.Text = "Mansard Slope (degrees)"
    Me.lblMansardSlope.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmbRoofRafterSection
    '
    Me.cmbRoofRafterSection.BackColor = System.Drawing.SystemColors.Window
    Me.cmbRoofRafterSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbRoofRafterSection.Location = New System.Drawing.Point(536, 189)
    Me.cmbRoofRafterSection.Name = "cmbRoofRafterSection"
    Me.cmbRoofRafterSection.Size = New System.Drawing.Size(120, 21)
    Me.cmbRoofRafterSection.TabIndex = 23
    '
    'lblRoofRaterSection
    '
    Me.lblRoofRaterSection.Location = New System.Drawing.Point(429, 189)
    Me.lblRoofRaterSection.Name = "lblRoofRaterSection"
    Me.lblRoofRaterSection.Size = New System.Drawing.Size(112, 21)
    Me.lblRoofRaterSection.TabIndex = 22
    Me.lblRoofRaterSection.Text = "Roof Rafter Section"
    Me.lblRoofRaterSection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'DesignView1
    '
    Me.DesignView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.DesignView1.BackColor = System.Drawing.SystemColors.ControlLight
    Me.DesignView1.BottomMargin = 0
    Me.DesignView1.Enabled = False
    Me.DesignView1.GridColor = System.Drawing.Color.LightBlue
    Me.DesignView1.GridLineWidth = 1
    Me.DesignView1.GridSize = 50.0!
    Me.DesignView1.LeftMargin = 0
    Me.DesignView1.Location = New System.Drawing.Point(8, 231)
    Me.DesignView1.MouseFocus = True
    Me.DesignView1.Name = "DesignView1"
    Me.DesignView1.NonPrintingAreaColor = System.Drawing.Color.Gray
    Me.DesignView1.RightMargin = 0
    Me.DesignView1.SelectedObject = Nothing
    Me.DesignView1.ShowGrid = False
    Me.DesignView1.Size = New System.Drawing.Size(712, 222)
    Me.DesignView1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
    Me.DesignView1.SurfaceVisible = False
    Me.DesignView1.TabIndex = 2
    Me.DesignView1.Toolbar = System.Windows.Forms.DockStyle.None
    Me.DesignView1.TopMargin = 0
    Me.DesignView1.Zoom = 0.5!
    '
    'grpWall
    '
    Me.grpWall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpWall.Controls.Add(Me.InternalEavesBeamOffsetTextBox)
    Me.grpWall.Controls.Add(Me.InternalEavesBeamOffsetLabel)
    Me.grpWall.Controls.Add(Me.Face2EavesBeamOffsetTextBox)
    Me.grpWall.Controls.Add(Me.Face2EavesBeamOffsetLabel)
    Me.grpWall.Controls.Add(Me.Face1EavesBeamOffsetTextBox)
    Me.grpWall.Controls.Add(Me.Face1EavesBeamOffsetLabel)
    Me.grpWall.Controls.Add(Me.Face4EavesBeamOffsetTextBox)
    Me.grpWall.Controls.Add(Me.Face4EavesBeamOffsetLabel)
    Me.grpWall.Controls.Add(Me.Face3EavesBeamOffsetTextBox)
    Me.grpWall.Controls.Add(Me.Face3EavesBeamOffsetLabel)
    Me.grpWall.Controls.Add(Me.cboInnerWallColumnSection)
    Me.grpWall.Controls.Add(Me.lblInnerWallColumnSection)
    Me.grpWall.Controls.Add(Me.Label17)
    Me.grpWall.Controls.Add(Me.cmbStructure)
    Me.grpWall.Controls.Add(Me.cboOuterWallColumnSection)
    Me.grpWall.Controls.Add(Me.Label2)
    Me.grpWall.Controls.Add(Me.txtVolume)
    Me.grpWall.Controls.Add(Me.txtFace2Cladding)
    Me.grpWall.Controls.Add(Me.txtFace2Sheeting)
    Me.grpWall.Controls.Add(Me.txtFace1Cladding)
    Me.grpWall.Controls.Add(Me.txtFace4Cladding)
    Me.grpWall.Controls.Add(Me.txtFace1Sheeting)
    Me.grpWall.Controls.Add(Me.txtFace4Sheeting)
    Me.grpWall.Controls.Add(Me.txtFace3Cladding)
    Me.grpWall.Controls.Add(Me.txtGableHeight)
    Me.grpWall.Controls.Add(Me.txtWallHeight)
    Me.grpWall.Controls.Add(Me.txtFace3Sheeting)
    Me.grpWall.Controls.Add(Me.lblVolume)
    Me.grpWall.Controls.Add(Me.lblFace2Cladding)
    Me.grpWall.Controls.Add(Me.lblFace2Sheeting)
    Me.grpWall.Controls.Add(Me.lblFace1Cladding)
    Me.grpWall.Controls.Add(Me.lblFace1Sheeting)
    Me.grpWall.Controls.Add(Me.lblFace4Cladding)
    Me.grpWall.Controls.Add(Me.lblFace4Sheeting)
    Me.grpWall.Controls.Add(Me.lblFace3Cladding)
    Me.grpWall.Controls.Add(Me.lblFace3Sheeting)
    Me.grpWall.Controls.Add(Me.lblWallHeight)
    Me.grpWall.Controls.Add(Me.lblGableHeight)
    Me.grpWall.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpWall.Location = New System.Drawing.Point(726, 6)
    Me.grpWall.Name = "grpWall"
    Me.grpWall.Size = New System.Drawing.Size(257, 448)
    Me.grpWall.TabIndex = 1
    Me.grpWall.TabStop = False
    Me.grpWall.Text = "Wall"
    '
    'InternalEavesBeamOffsetTextBox
    '
    Me.InternalEavesBeamOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.InternalEavesBeamOffsetTextBox.CanBeNegative = True
    Me.InternalEavesBeamOffsetTextBox.CausesValidation = False
    Me.InternalEavesBeamOffsetTextBox.Enabled = False
    Me.InternalEavesBeamOffsetTextBox.FormatString = "###0.000"
    Me.InternalEavesBeamOffsetTextBox.FormatZeroASBlank = True
    Me.InternalEavesBeamOffsetTextBox.Location = New System.Drawing.Point(179, 394)
    Me.InternalEavesBeamOffsetTextBox.Max = 0
    Me.InternalEavesBeamOffsetTextBox.MaxLength = 8
    Me.InternalEavesBeamOffsetTextBox.Min = 0
    Me.InternalEavesBeamOffsetTextBox.Name = "InternalEavesBeamOffsetTextBox"
    Me.InternalEavesBeamOffsetTextBox.Numeric = True
    Me.InternalEavesBeamOffsetTextBox.Size = New System.Drawing.Size(68, 20)
    Me.InternalEavesBeamOffsetTextBox.TabIndex = 35
    Me.InternalEavesBeamOffsetTextBox.Tag = "EavesOffset.png"
    '
    'InternalEavesBeamOffsetLabel
    '
    Me.InternalEavesBeamOffsetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.InternalEavesBeamOffsetLabel.Enabled = False
    Me.InternalEavesBeamOffsetLabel.Location = New System.Drawing.Point(8, 394)
    Me.InternalEavesBeamOffsetLabel.Name = "InternalEavesBeamOffsetLabel"
    Me.InternalEavesBeamOffsetLabel.Size = New System.Drawing.Size(173, 21)
    Me.InternalEavesBeamOffsetLabel.TabIndex = 34
    Me.InternalEavesBeamOffsetLabel.Text = "Internal Eaves Beam Offset (mm)"
    Me.InternalEavesBeamOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Face2EavesBeamOffsetTextBox
    '
    Me.Face2EavesBeamOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face2EavesBeamOffsetTextBox.CanBeNegative = True
    Me.Face2EavesBeamOffsetTextBox.CausesValidation = False
    Me.Face2EavesBeamOffsetTextBox.FormatString = "###0.000"
    Me.Face2EavesBeamOffsetTextBox.FormatZeroASBlank = True
    Me.Face2EavesBeamOffsetTextBox.Location = New System.Drawing.Point(179, 369)
    Me.Face2EavesBeamOffsetTextBox.Max = 0
    Me.Face2EavesBeamOffsetTextBox.MaxLength = 8
    Me.Face2EavesBeamOffsetTextBox.Min = 0
    Me.Face2EavesBeamOffsetTextBox.Name = "Face2EavesBeamOffsetTextBox"
    Me.Face2EavesBeamOffsetTextBox.Numeric = True
    Me.Face2EavesBeamOffsetTextBox.Size = New System.Drawing.Size(68, 20)
    Me.Face2EavesBeamOffsetTextBox.TabIndex = 33
    Me.Face2EavesBeamOffsetTextBox.Tag = "EavesOffset.png"
    '
    'Face2EavesBeamOffsetLabel
    '
    Me.Face2EavesBeamOffsetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face2EavesBeamOffsetLabel.Location = New System.Drawing.Point(8, 369)
    Me.Face2EavesBeamOffsetLabel.Name = "Face2EavesBeamOffsetLabel"
    Me.Face2EavesBeamOffsetLabel.Size = New System.Drawing.Size(173, 21)
    Me.Face2EavesBeamOffsetLabel.TabIndex = 32
    Me.Face2EavesBeamOffsetLabel.Text = "Face 4 Eaves Beam Offset (mm)"
    Me.Face2EavesBeamOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Face1EavesBeamOffsetTextBox
    '
    Me.Face1EavesBeamOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face1EavesBeamOffsetTextBox.CanBeNegative = True
    Me.Face1EavesBeamOffsetTextBox.CausesValidation = False
    Me.Face1EavesBeamOffsetTextBox.FormatString = "###0.000"
    Me.Face1EavesBeamOffsetTextBox.FormatZeroASBlank = True
    Me.Face1EavesBeamOffsetTextBox.Location = New System.Drawing.Point(179, 302)
    Me.Face1EavesBeamOffsetTextBox.Max = 0
    Me.Face1EavesBeamOffsetTextBox.MaxLength = 8
    Me.Face1EavesBeamOffsetTextBox.Min = 0
    Me.Face1EavesBeamOffsetTextBox.Name = "Face1EavesBeamOffsetTextBox"
    Me.Face1EavesBeamOffsetTextBox.Numeric = True
    Me.Face1EavesBeamOffsetTextBox.Size = New System.Drawing.Size(68, 20)
    Me.Face1EavesBeamOffsetTextBox.TabIndex = 27
    Me.Face1EavesBeamOffsetTextBox.Tag = "EavesOffset.png"
    '
    'Face1EavesBeamOffsetLabel
    '
    Me.Face1EavesBeamOffsetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face1EavesBeamOffsetLabel.Location = New System.Drawing.Point(8, 302)
    Me.Face1EavesBeamOffsetLabel.Name = "Face1EavesBeamOffsetLabel"
    Me.Face1EavesBeamOffsetLabel.Size = New System.Drawing.Size(173, 21)
    Me.Face1EavesBeamOffsetLabel.TabIndex = 26
    Me.Face1EavesBeamOffsetLabel.Text = "Face 3 Eaves Beam Offset (mm)"
    Me.Face1EavesBeamOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Face4EavesBeamOffsetTextBox
    '
    Me.Face4EavesBeamOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face4EavesBeamOffsetTextBox.CanBeNegative = True
    Me.Face4EavesBeamOffsetTextBox.CausesValidation = False
    Me.Face4EavesBeamOffsetTextBox.FormatString = "###0.000"
    Me.Face4EavesBeamOffsetTextBox.FormatZeroASBlank = True
    Me.Face4EavesBeamOffsetTextBox.Location = New System.Drawing.Point(179, 236)
    Me.Face4EavesBeamOffsetTextBox.Max = 0
    Me.Face4EavesBeamOffsetTextBox.MaxLength = 8
    Me.Face4EavesBeamOffsetTextBox.Min = 0
    Me.Face4EavesBeamOffsetTextBox.Name = "Face4EavesBeamOffsetTextBox"
    Me.Face4EavesBeamOffsetTextBox.Numeric = True
    Me.Face4EavesBeamOffsetTextBox.Size = New System.Drawing.Size(68, 20)
    Me.Face4EavesBeamOffsetTextBox.TabIndex = 21
    Me.Face4EavesBeamOffsetTextBox.Tag = "EavesOffset.png"
    '
    'Face4EavesBeamOffsetLabel
    '
    Me.Face4EavesBeamOffsetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face4EavesBeamOffsetLabel.Location = New System.Drawing.Point(8, 236)
    Me.Face4EavesBeamOffsetLabel.Name = "Face4EavesBeamOffsetLabel"
    Me.Face4EavesBeamOffsetLabel.Size = New System.Drawing.Size(173, 21)
    Me.Face4EavesBeamOffsetLabel.TabIndex = 20
    Me.Face4EavesBeamOffsetLabel.Text = "Face 2 Eaves Beam Offset (mm)"
    Me.Face4EavesBeamOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Face3EavesBeamOffsetTextBox
    '
    Me.Face3EavesBeamOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face3EavesBeamOffsetTextBox.CanBeNegative = True
    Me.Face3EavesBeamOffsetTextBox.CausesValidation = False
    Me.Face3EavesBeamOffsetTextBox.FormatString = "###0.000"
    Me.Face3EavesBeamOffsetTextBox.FormatZeroASBlank = True
    Me.Face3EavesBeamOffsetTextBox.Location = New System.Drawing.Point(179, 170)
    Me.Face3EavesBeamOffsetTextBox.Max = 0
    Me.Face3EavesBeamOffsetTextBox.MaxLength = 8
    Me.Face3EavesBeamOffsetTextBox.Min = 0
    Me.Face3EavesBeamOffsetTextBox.Name = "Face3EavesBeamOffsetTextBox"
    Me.Face3EavesBeamOffsetTextBox.Numeric = True
    Me.Face3EavesBeamOffsetTextBox.Size = New System.Drawing.Size(68, 20)
    Me.Face3EavesBeamOffsetTextBox.TabIndex = 15
    Me.Face3EavesBeamOffsetTextBox.Tag = "EavesOffset.png"
    '
    'Face3EavesBeamOffsetLabel
    '
    Me.Face3EavesBeamOffsetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Face3EavesBeamOffsetLabel.Location = New System.Drawing.Point(8, 170)
    Me.Face3EavesBeamOffsetLabel.Name = "Face3EavesBeamOffsetLabel"
    Me.Face3EavesBeamOffsetLabel.Size = New System.Drawing.Size(173, 21)
    Me.Face3EavesBeamOffsetLabel.TabIndex = 14
    Me.Face3EavesBeamOffsetLabel.Text = "Face 1 Eaves Beam Offset (mm)"
    Me.Face3EavesBeamOffsetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cboInnerWallColumnSection
    '
    Me.cboInnerWallColumnSection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboInnerWallColumnSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboInnerWallColumnSection.Enabled = False
    Me.cboInnerWallColumnSection.Location = New System.Drawing.Point(120, 58)
    Me.cboInnerWallColumnSection.Name = "cboInnerWallColumnSection"
    Me.cboInnerWallColumnSection.Size = New System.Drawing.Size(128, 21)
    Me.cboInnerWallColumnSection.TabIndex = 5
    '
    'lblInnerWallColumnSection
    '
    Me.lblInnerWallColumnSection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblInnerWallColumnSection.Enabled = False
    Me.lblInnerWallColumnSection.Location = New System.Drawing.Point(8, 58)
    Me.lblInnerWallColumnSection.Name = "lblInnerWallColumnSection"
    Me.lblInnerWallColumnSection.Size = New System.Drawing.Size(100, 21)
    Me.lblInnerWallColumnSection.TabIndex = 4
    Me.lblInnerWallColumnSection.Text = "Inner Wall Column"
    Me.lblInnerWallColumnSection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label17
    '
    Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label17.Location = New System.Drawing.Point(8, 14)
    Me.Label17.Name = "Label17"
    Me.Label17.Size = New System.Drawing.Size(100, 21)
    Me.Label17.TabIndex = 0
    Me.Label17.Text = "Type of Structure"
    Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmbStructure
    '
    Me.cmbStructure.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbStructure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbStructure.Items.AddRange(New Object() {"Enclosed Building", "Open Building"})
    Me.cmbStructure.Location = New System.Drawing.Point(120, 14)
    Me.cmbStructure.Name = "cmbStructure"
    Me.cmbStructure.Size = New System.Drawing.Size(128, 21)
    Me.cmbStructure.TabIndex = 1
    '
    'cboOuterWallColumnSection
    '
    Me.cboOuterWallColumnSection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboOuterWallColumnSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboOuterWallColumnSection.Location = New System.Drawing.Point(120, 36)
    Me.cboOuterWallColumnSection.Name = "cboOuterWallColumnSection"
    Me.cboOuterWallColumnSection.Size = New System.Drawing.Size(128, 21)
    Me.cboOuterWallColumnSection.TabIndex = 3
    '
    'Label2
    '
    Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label2.Location = New System.Drawing.Point(8, 36)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(100, 21)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Outer Wall Column"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtVolume
    '
    Me.txtVolume.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtVolume.CanBeNegative = False
    Me.txtVolume.CausesValidation = False
    Me.txtVolume.FormatString = "######0.000"
    Me.txtVolume.FormatZeroASBlank = True
    Me.txtVolume.Location = New System.Drawing.Point(179, 419)
    Me.txtVolume.Max = 0
    Me.txtVolume.MaxLength = 11
    Me.txtVolume.Min = 0
    Me.txtVolume.Name = "txtVolume"
    Me.txtVolume.Numeric = True
    Me.txtVolume.Size = New System.Drawing.Size(68, 20)
    Me.txtVolume.TabIndex = 37
    '
    'txtFace2Cladding
    '
    Me.txtFace2Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace2Cladding.CanBeNegative = False
    Me.txtFace2Cladding.CausesValidation = False
    Me.txtFace2Cladding.FormatString = "###0.000"
    Me.txtFace2Cladding.FormatZeroASBlank = True
    Me.txtFace2Cladding.Location = New System.Drawing.Point(179, 348)
    Me.txtFace2Cladding.Max = 0
    Me.txtFace2Cladding.MaxLength = 8
    Me.txtFace2Cladding.Min = 0
    Me.txtFace2Cladding.Name = "txtFace2Cladding"
    Me.txtFace2Cladding.Numeric = True
    Me.txtFace2Cladding.Size = New System.Drawing.Size(68, 20)
    Me.txtFace2Cladding.TabIndex = 31
    Me.txtFace2Cladding.Tag = "WallCladding.png"
    '
    'txtFace2Sheeting
    '
    Me.txtFace2Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace2Sheeting.CanBeNegative = False
    Me.txtFace2Sheeting.CausesValidation = False
    Me.txtFace2Sheeting.FormatString = "###0.000"
    Me.txtFace2Sheeting.FormatZeroASBlank = True
    Me.txtFace2Sheeting.Location = New System.Drawing.Point(179, 327)
    Me.txtFace2Sheeting.Max = 0
    Me.txtFace2Sheeting.MaxLength = 8
    Me.txtFace2Sheeting.Min = 0
    Me.txtFace2Sheeting.Name = "txtFace2Sheeting"
    Me.txtFace2Sheeting.Numeric = True
    Me.txtFace2Sheeting.Size = New System.Drawing.Size(68, 20)
    Me.txtFace2Sheeting.TabIndex = 29
    Me.txtFace2Sheeting.Tag = "WallSheetingDim.png"
    '
    'txtFace1Cladding
    '
    Me.txtFace1Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace1Cladding.CanBeNegative = False
    Me.txtFace1Cladding.CausesValidation = False
    Me.txtFace1Cladding.FormatString = "###0.000"
    Me.txtFace1Cladding.FormatZeroASBlank = True
    Me.txtFace1Cladding.Location = New System.Drawing.Point(179, 281)
    Me.txtFace1Cladding.Max = 0
    Me.txtFace1Cladding.MaxLength = 8
    Me.txtFace1Cladding.Min = 0
    Me.txtFace1Cladding.Name = "txtFace1Cladding"
    Me.txtFace1Cladding.Numeric = True
    Me.txtFace1Cladding.Size = New System.Drawing.Size(68, 20)
    Me.txtFace1Cladding.TabIndex = 25
    Me.txtFace1Cladding.Tag = "WallCladding.png"
    '
    'txtFace4Cladding
    '
    Me.txtFace4Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace4Cladding.CanBeNegative = False
    Me.txtFace4Cladding.CausesValidation = False
    Me.txtFace4Cladding.FormatString = "###0.000"
    Me.txtFace4Cladding.FormatZeroASBlank = True
    Me.txtFace4Cladding.Location = New System.Drawing.Point(179, 215)
    Me.txtFace4Cladding.Max = 0
    Me.txtFace4Cladding.MaxLength = 8
    Me.txtFace4Cladding.Min = 0
    Me.txtFace4Cladding.Name = "txtFace4Cladding"
    Me.txtFace4Cladding.Numeric = True
    Me.txtFace4Cladding.Size = New System.Drawing.Size(68, 20)
    Me.txtFace4Cladding.TabIndex = 19
    Me.txtFace4Cladding.Tag = "WallCladding.png"
    '
    'txtFace1Sheeting
    '
    Me.txtFace1Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace1Sheeting.CanBeNegative = False
    Me.txtFace1Sheeting.CausesValidation = False
    Me.txtFace1Sheeting.FormatString = "###0.000"
    Me.txtFace1Sheeting.FormatZeroASBlank = True
    Me.txtFace1Sheeting.Location = New System.Drawing.Point(179, 260)
    Me.txtFace1Sheeting.Max = 0
    Me.txtFace1Sheeting.MaxLength = 8
    Me.txtFace1Sheeting.Min = 0
    Me.txtFace1Sheeting.Name = "txtFace1Sheeting"
    Me.txtFace1Sheeting.Numeric = True
    Me.txtFace1Sheeting.Size = New System.Drawing.Size(68, 20)
    Me.txtFace1Sheeting.TabIndex = 23
    Me.txtFace1Sheeting.Tag = "WallSheetingDim.png"
    '
    'txtFace4Sheeting
    '
    Me.txtFace4Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace4Sheeting.CanBeNegative = False
    Me.txtFace4Sheeting.CausesValidation = False
    Me.txtFace4Sheeting.FormatString = "###0.000"
    Me.txtFace4Sheeting.FormatZeroASBlank = True
    Me.txtFace4Sheeting.Location = New System.Drawing.Point(179, 194)
    Me.txtFace4Sheeting.Max = 0
    Me.txtFace4Sheeting.MaxLength = 8
    Me.txtFace4Sheeting.Min = 0
    Me.txtFace4Sheeting.Name = "txtFace4Sheeting"
    Me.txtFace4Sheeting.Numeric = True
    Me.txtFace4Sheeting.Size = New System.Drawing.Size(68, 20)
    Me.txtFace4Sheeting.TabIndex = 17
    Me.txtFace4Sheeting.Tag = "WallSheetingDim.png"
    '
    'txtFace3Cladding
    '
    Me.txtFace3Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace3Cladding.CanBeNegative = False
    Me.txtFace3Cladding.CausesValidation = False
    Me.txtFace3Cladding.FormatString = "###0.000"
    Me.txtFace3Cladding.FormatZeroASBlank = True
    Me.txtFace3Cladding.Location = New System.Drawing.Point(179, 149)
    Me.txtFace3Cladding.Max = 0
    Me.txtFace3Cladding.MaxLength = 8
    Me.txtFace3Cladding.Min = 0
    Me.txtFace3Cladding.Name = "txtFace3Cladding"
    Me.txtFace3Cladding.Numeric = True
    Me.txtFace3Cladding.Size = New System.Drawing.Size(68, 20)
    Me.txtFace3Cladding.TabIndex = 13
    Me.txtFace3Cladding.Tag = "WallCladding.png"
    '
    'txtGableHeight
    '
    Me.txtGableHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtGableHeight.CanBeNegative = False
    Me.txtGableHeight.CausesValidation = False
    Me.txtGableHeight.FormatString = "#####0.000"
    Me.txtGableHeight.FormatZeroASBlank = True
    Me.txtGableHeight.Location = New System.Drawing.Point(179, 103)
    Me.txtGableHeight.Max = 0
    Me.txtGableHeight.MaxLength = 10
    Me.txtGableHeight.Min = 0
    Me.txtGableHeight.Name = "txtGableHeight"
    Me.txtGableHeight.Numeric = True
    Me.txtGableHeight.Size = New System.Drawing.Size(68, 20)
    Me.txtGableHeight.TabIndex = 9
    Me.txtGableHeight.Tag = "NoImage.bmp"
    '
    'txtWallHeight
    '
    Me.txtWallHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtWallHeight.CanBeNegative = False
    Me.txtWallHeight.CausesValidation = False
    Me.txtWallHeight.FormatString = "#####0.000"
    Me.txtWallHeight.FormatZeroASBlank = True
    Me.txtWallHeight.Location = New System.Drawing.Point(179, 82)
    Me.txtWallHeight.Max = 0
    Me.txtWallHeight.MaxLength = 10
    Me.txtWallHeight.Min = 0
    Me.txtWallHeight.Name = "txtWallHeight"
    Me.txtWallHeight.Numeric = True
    Me.txtWallHeight.Size = New System.Drawing.Size(68, 20)
    Me.txtWallHeight.TabIndex = 7
    Me.txtWallHeight.Tag = "NoImage.bmp"
    '
    'txtFace3Sheeting
    '
    Me.txtFace3Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFace3Sheeting.CanBeNegative = False
    Me.txtFace3Sheeting.CausesValidation = False
    Me.txtFace3Sheeting.FormatString = "###0.000"
    Me.txtFace3Sheeting.FormatZeroASBlank = True
    Me.txtFace3Sheeting.Location = New System.Drawing.Point(179, 128)
    Me.txtFace3Sheeting.Max = 0
    Me.txtFace3Sheeting.MaxLength = 8
    Me.txtFace3Sheeting.Min = 0
    Me.txtFace3Sheeting.Name = "txtFace3Sheeting"
    Me.txtFace3Sheeting.Numeric = True
    Me.txtFace3Sheeting.Size = New System.Drawing.Size(68, 20)
    Me.txtFace3Sheeting.TabIndex = 11
    Me.txtFace3Sheeting.Tag = "WallSheetingDim.png"
    '
    'lblVolume
    '
    Me.lblVolume.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblVolume.Location = New System.Drawing.Point(8, 419)
    Me.lblVolume.Name = "lblVolume"
    Me.lblVolume.Size = New System.Drawing.Size(173, 21)
    Me.lblVolume.TabIndex = 36
    Me.lblVolume.Text = "Internal Volume of Building (m³)"
    Me.lblVolume.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace2Cladding
    '
    Me.lblFace2Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace2Cladding.Location = New System.Drawing.Point(8, 348)
    Me.lblFace2Cladding.Name = "lblFace2Cladding"
    Me.lblFace2Cladding.Size = New System.Drawing.Size(173, 21)
    Me.lblFace2Cladding.TabIndex = 30
    Me.lblFace2Cladding.Text = "Face 4 Cladding Thickness (mm)"
    Me.lblFace2Cladding.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace2Sheeting
    '
    Me.lblFace2Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace2Sheeting.Location = New System.Drawing.Point(8, 327)
    Me.lblFace2Sheeting.Name = "lblFace2Sheeting"
    Me.lblFace2Sheeting.Size = New System.Drawing.Size(173, 21)
    Me.lblFace2Sheeting.TabIndex = 28
    Me.lblFace2Sheeting.Text = "Face 4 Sheeting Dimension (mm)"
    Me.lblFace2Sheeting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace1Cladding
    '
    Me.lblFace1Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace1Cladding.Location = New System.Drawing.Point(8, 281)
    Me.lblFace1Cladding.Name = "lblFace1Cladding"
    Me.lblFace1Cladding.Size = New System.Drawing.Size(173, 21)
    Me.lblFace1Cladding.TabIndex = 24
    Me.lblFace1Cladding.Text = "Face 3 Cladding Thickness (mm)"
    Me.lblFace1Cladding.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace1Sheeting
    '
    Me.lblFace1Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace1Sheeting.Location = New System.Drawing.Point(8, 260)
    Me.lblFace1Sheeting.Name = "lblFace1Sheeting"
    Me.lblFace1Sheeting.Size = New System.Drawing.Size(173, 21)
    Me.lblFace1Sheeting.TabIndex = 22
    Me.lblFace1Sheeting.Text = "Face 3 Sheeting Dimension (mm)"
    Me.lblFace1Sheeting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace4Cladding
    '
    Me.lblFace4Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace4Cladding.Location = New System.Drawing.Point(8, 215)
    Me.lblFace4Cladding.Name = "lblFace4Cladding"
    Me.lblFace4Cladding.Size = New System.Drawing.Size(173, 21)
    Me.lblFace4Cladding.TabIndex = 18
    Me.lblFace4Cladding.Text = "Face 2 Cladding Thickness (mm)"
    Me.lblFace4Cladding.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace4Sheeting
    '
    Me.lblFace4Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace4Sheeting.Location = New System.Drawing.Point(8, 194)
    Me.lblFace4Sheeting.Name = "lblFace4Sheeting"
    Me.lblFace4Sheeting.Size = New System.Drawing.Size(173, 21)
    Me.lblFace4Sheeting.TabIndex = 16
    Me.lblFace4Sheeting.Text = "Face 2 Sheeting Dimension (mm)"
    Me.lblFace4Sheeting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace3Cladding
    '
    Me.lblFace3Cladding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace3Cladding.Location = New System.Drawing.Point(8, 149)
    Me.lblFace3Cladding.Name = "lblFace3Cladding"
    Me.lblFace3Cladding.Size = New System.Drawing.Size(173, 21)
    Me.lblFace3Cladding.TabIndex = 12
    Me.lblFace3Cladding.Text = "Face 1 Cladding Thickness (mm)"
    Me.lblFace3Cladding.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFace3Sheeting
    '
    Me.lblFace3Sheeting.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFace3Sheeting.Location = New System.Drawing.Point(8, 128)
    Me.lblFace3Sheeting.Name = "lblFace3Sheeting"
    Me.lblFace3Sheeting.Size = New System.Drawing.Size(173, 21)
    Me.lblFace3Sheeting.TabIndex = 10
    Me.lblFace3Sheeting.Text = "Face 1 Sheeting Dimension (mm)"
    Me.lblFace3Sheeting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblWallHeight
    '
    Me.lblWallHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblWallHeight.Location = New System.Drawing.Point(8, 82)
    Me.lblWallHeight.Name = "lblWallHeight"
    Me.lblWallHeight.Size = New System.Drawing.Size(173, 21)
    Me.lblWallHeight.TabIndex = 6
    Me.lblWallHeight.Text = "Wall Height (mm)"
    Me.lblWallHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblGableHeight
    '
    Me.lblGableHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblGableHeight.Location = New System.Drawing.Point(8, 103)
    Me.lblGableHeight.Name = "lblGableHeight"
    Me.lblGableHeight.Size = New System.Drawing.Size(173, 21)
    Me.lblGableHeight.TabIndex = 8
    Me.lblGableHeight.Text = "Gable Height (mm)"
    Me.lblGableHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'BuildingProjectWizardPage2
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(988, 460)
    Me.Controls.Add(Me.grpRoof)
    Me.Controls.Add(Me.DesignView1)
    Me.Controls.Add(Me.grpWall)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MinimumSize = New System.Drawing.Size(988, 460)
    Me.Name = "BuildingProjectWizardPage2"
    Me.Text = "BuildingProjectWizardPage2"
    Me.grpRoof.ResumeLayout(False)
    Me.grpRoof.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.grpRoofPitch.ResumeLayout(False)
    Me.grpRoofPitch.PerformLayout()
    Me.grpWall.ResumeLayout(False)
    Me.grpWall.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

End Class

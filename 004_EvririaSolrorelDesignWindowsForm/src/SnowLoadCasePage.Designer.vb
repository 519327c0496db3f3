<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnowLoadCasePage
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpSite As System.Windows.Forms.GroupBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblAltitude As System.Windows.Forms.Label
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
    Friend WithEvents grpSnowDrift1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblU1 As System.Windows.Forms.Label
    Friend WithEvents lblSd1 As System.Windows.Forms.Label
    Friend WithEvents lblLs1 As System.Windows.Forms.Label
    Friend WithEvents lblDriftWidth1 As System.Windows.Forms.Label
    Friend WithEvents grpDrift As System.Windows.Forms.GroupBox
    Friend WithEvents txtAltitude As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents grpSnowDrift2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDriftWidth2 As System.Windows.Forms.Label
    Friend WithEvents lblLs2 As System.Windows.Forms.Label
    Friend WithEvents lblSd2 As System.Windows.Forms.Label
    Friend WithEvents lblU2 As System.Windows.Forms.Label
    Friend WithEvents grpHorizontalDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents lblB2 As System.Windows.Forms.Label
    Friend WithEvents lblB1 As System.Windows.Forms.Label
    Friend WithEvents grpSnowLoads As System.Windows.Forms.GroupBox
    Friend WithEvents lblSiteSnowLoad As System.Windows.Forms.Label
    Friend WithEvents lblBasicSnowLoad As System.Windows.Forms.Label
    Friend WithEvents lblB3 As System.Windows.Forms.Label
    Friend WithEvents grpObstructionVerticalHeights As System.Windows.Forms.GroupBox
    Friend WithEvents lblHo2 As System.Windows.Forms.Label
    Friend WithEvents lblHo1 As System.Windows.Forms.Label
    Friend WithEvents lblDriftType As System.Windows.Forms.Label
    Friend WithEvents lblDriftScenario As System.Windows.Forms.Label
    Friend WithEvents cboDriftType As System.Windows.Forms.ComboBox
    Friend WithEvents cboDriftScenario As System.Windows.Forms.ComboBox
    Friend WithEvents txtU1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtSd1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtSd2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtU2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtB2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtB1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtBasicSnowLoad As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtB3 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtHo2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtHo1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtSiteSnowLoad As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtLs1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtDriftWidth1 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtDriftWidth2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtLs2 As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents DesignView1 As Evriria.Solrorel.Design.Controls.DesignView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpSite = New System.Windows.Forms.GroupBox
        Me.txtAltitude = New Evriria.Windows.Forms.NumericTextBox
        Me.cboLocation = New System.Windows.Forms.ComboBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblAltitude = New System.Windows.Forms.Label
        Me.grpSnowDrift1 = New System.Windows.Forms.GroupBox
        Me.txtDriftWidth1 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtLs1 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtSd1 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtU1 = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDriftWidth1 = New System.Windows.Forms.Label
        Me.lblLs1 = New System.Windows.Forms.Label
        Me.lblSd1 = New System.Windows.Forms.Label
        Me.lblU1 = New System.Windows.Forms.Label
        Me.grpDrift = New System.Windows.Forms.GroupBox
        Me.lblDriftScenario = New System.Windows.Forms.Label
        Me.lblDriftType = New System.Windows.Forms.Label
        Me.cboDriftScenario = New System.Windows.Forms.ComboBox
        Me.cboDriftType = New System.Windows.Forms.ComboBox
        Me.grpSnowDrift2 = New System.Windows.Forms.GroupBox
        Me.txtDriftWidth2 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtLs2 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtSd2 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtU2 = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDriftWidth2 = New System.Windows.Forms.Label
        Me.lblLs2 = New System.Windows.Forms.Label
        Me.lblSd2 = New System.Windows.Forms.Label
        Me.lblU2 = New System.Windows.Forms.Label
        Me.grpHorizontalDimensions = New System.Windows.Forms.GroupBox
        Me.txtB3 = New Evriria.Windows.Forms.NumericTextBox
        Me.lblB3 = New System.Windows.Forms.Label
        Me.txtB2 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtB1 = New Evriria.Windows.Forms.NumericTextBox
        Me.lblB2 = New System.Windows.Forms.Label
        Me.lblB1 = New System.Windows.Forms.Label
        Me.grpSnowLoads = New System.Windows.Forms.GroupBox
        Me.txtSiteSnowLoad = New Evriria.Windows.Forms.NumericTextBox
        Me.txtBasicSnowLoad = New Evriria.Windows.Forms.NumericTextBox
        Me.lblSiteSnowLoad = New System.Windows.Forms.Label
        Me.lblBasicSnowLoad = New System.Windows.Forms.Label
        Me.grpObstructionVerticalHeights = New System.Windows.Forms.GroupBox
        Me.txtHo2 = New Evriria.Windows.Forms.NumericTextBox
        Me.txtHo1 = New Evriria.Windows.Forms.NumericTextBox
        Me.lblHo2 = New System.Windows.Forms.Label
        Me.lblHo1 = New System.Windows.Forms.Label
        Me.DesignView1 = New Evriria.Solrorel.Design.Controls.DesignView
        Me.grpSite.SuspendLayout()
        Me.grpSnowDrift1.SuspendLayout()
        Me.grpDrift.SuspendLayout()
        Me.grpSnowDrift2.SuspendLayout()
        Me.grpHorizontalDimensions.SuspendLayout()
        Me.grpSnowLoads.SuspendLayout()
        Me.grpObstructionVerticalHeights.SuspendLayout()
        Me.SuspendLayout()
        Me.grpSite.Controls.Add(Me.txtAltitude)
        Me.grpSite.Controls.Add(Me.cboLocation)
        Me.grpSite.Controls.Add(Me.lblLocation)
        Me.grpSite.Controls.Add(Me.lblAltitude)
        Me.grpSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSite.Location = New System.Drawing.Point(8, 8)
        Me.grpSite.Name = "grpSite"
        Me.grpSite.Size = New System.Drawing.Size(169, 70)
        Me.grpSite.TabIndex = 0
        Me.grpSite.TabStop = False
        Me.grpSite.Text = "Site"
        Me.txtAltitude.CanBeNegative = False
        Me.txtAltitude.Enabled = False
        Me.txtAltitude.FormatString = "####0.00"
        Me.txtAltitude.FormatZeroASBlank = True
        Me.txtAltitude.Location = New System.Drawing.Point(72, 40)
        Me.txtAltitude.Max = 100
        Me.txtAltitude.MaxLength = 8
        Me.txtAltitude.Min = 1
        Me.txtAltitude.Name = "txtAltitude"
        Me.txtAltitude.Numeric = True
        Me.txtAltitude.Size = New System.Drawing.Size(88, 20)
        Me.txtAltitude.TabIndex = 3
        Me.cboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocation.Location = New System.Drawing.Point(72, 17)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(88, 21)
        Me.cboLocation.TabIndex = 1
        Me.lblLocation.Location = New System.Drawing.Point(8, 17)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(62, 21)
        Me.lblLocation.TabIndex = 0
        Me.lblLocation.Text = "Location"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAltitude.Location = New System.Drawing.Point(8, 40)
        Me.lblAltitude.Name = "lblAltitude"
        Me.lblAltitude.Size = New System.Drawing.Size(62, 20)
        Me.lblAltitude.TabIndex = 2
        Me.lblAltitude.Text = "Altitude (m)"
        Me.lblAltitude.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.grpSnowDrift1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSnowDrift1.Controls.Add(Me.txtDriftWidth1)
        Me.grpSnowDrift1.Controls.Add(Me.txtLs1)
        Me.grpSnowDrift1.Controls.Add(Me.txtSd1)
        Me.grpSnowDrift1.Controls.Add(Me.txtU1)
        Me.grpSnowDrift1.Controls.Add(Me.lblDriftWidth1)
        Me.grpSnowDrift1.Controls.Add(Me.lblLs1)
        Me.grpSnowDrift1.Controls.Add(Me.lblSd1)
        Me.grpSnowDrift1.Controls.Add(Me.lblU1)
        Me.grpSnowDrift1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSnowDrift1.Location = New System.Drawing.Point(585, 8)
        Me.grpSnowDrift1.Name = "grpSnowDrift1"
        Me.grpSnowDrift1.Size = New System.Drawing.Size(395, 67)
        Me.grpSnowDrift1.TabIndex = 5
        Me.grpSnowDrift1.TabStop = False
        Me.grpSnowDrift1.Text = "Snow Drift 1"
        Me.txtDriftWidth1.CanBeNegative = False
        Me.txtDriftWidth1.Enabled = False
        Me.txtDriftWidth1.FormatString = "######0"
        Me.txtDriftWidth1.FormatZeroASBlank = True
        Me.txtDriftWidth1.Location = New System.Drawing.Point(336, 40)
        Me.txtDriftWidth1.Max = 100
        Me.txtDriftWidth1.MaxLength = 7
        Me.txtDriftWidth1.Min = 1
        Me.txtDriftWidth1.Name = "txtDriftWidth1"
        Me.txtDriftWidth1.Numeric = True
        Me.txtDriftWidth1.Size = New System.Drawing.Size(42, 20)
        Me.txtDriftWidth1.TabIndex = 7
        Me.txtLs1.CanBeNegative = False
        Me.txtLs1.Enabled = False
        Me.txtLs1.FormatString = "######0"
        Me.txtLs1.FormatZeroASBlank = True
        Me.txtLs1.Location = New System.Drawing.Point(336, 17)
        Me.txtLs1.Max = 100
        Me.txtLs1.MaxLength = 8
        Me.txtLs1.Min = 1
        Me.txtLs1.Name = "txtLs1"
        Me.txtLs1.Numeric = True
        Me.txtLs1.Size = New System.Drawing.Size(42, 20)
        Me.txtLs1.TabIndex = 5
        Me.txtSd1.CanBeNegative = False
        Me.txtSd1.Enabled = False
        Me.txtSd1.FormatString = "#0.000"
        Me.txtSd1.FormatZeroASBlank = True
        Me.txtSd1.Location = New System.Drawing.Point(170, 40)
        Me.txtSd1.Max = 100
        Me.txtSd1.MaxLength = 8
        Me.txtSd1.Min = 1
        Me.txtSd1.Name = "txtSd1"
        Me.txtSd1.Numeric = True
        Me.txtSd1.Size = New System.Drawing.Size(44, 20)
        Me.txtSd1.TabIndex = 3
        Me.txtU1.CanBeNegative = False
        Me.txtU1.Enabled = False
        Me.txtU1.FormatString = "#0.000"
        Me.txtU1.FormatZeroASBlank = True
        Me.txtU1.Location = New System.Drawing.Point(170, 17)
        Me.txtU1.Max = 100
        Me.txtU1.MaxLength = 8
        Me.txtU1.Min = 1
        Me.txtU1.Name = "txtU1"
        Me.txtU1.Numeric = True
        Me.txtU1.Size = New System.Drawing.Size(44, 20)
        Me.txtU1.TabIndex = 1
        Me.lblDriftWidth1.Location = New System.Drawing.Point(220, 40)
        Me.lblDriftWidth1.Name = "lblDriftWidth1"
        Me.lblDriftWidth1.Size = New System.Drawing.Size(120, 20)
        Me.lblDriftWidth1.TabIndex = 6
        Me.lblDriftWidth1.Text = "Drift width (mm)"
        Me.lblDriftWidth1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLs1.Location = New System.Drawing.Point(220, 17)
        Me.lblLs1.Name = "lblLs1"
        Me.lblLs1.Size = New System.Drawing.Size(120, 20)
        Me.lblLs1.TabIndex = 4
        Me.lblLs1.Text = "Drift length - Ls1 (mm)"
        Me.lblLs1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSd1.Location = New System.Drawing.Point(8, 40)
        Me.lblSd1.Name = "lblSd1"
        Me.lblSd1.Size = New System.Drawing.Size(176, 20)
        Me.lblSd1.TabIndex = 2
        Me.lblSd1.Text = "Snow load on roof - Sd1 (kN/m²)"
        Me.lblSd1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblU1.Location = New System.Drawing.Point(8, 17)
        Me.lblU1.Name = "lblU1"
        Me.lblU1.Size = New System.Drawing.Size(176, 20)
        Me.lblU1.TabIndex = 0
        Me.lblU1.Text = "Snow load shape coefficient - u1"
        Me.lblU1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.grpDrift.Controls.Add(Me.lblDriftScenario)
        Me.grpDrift.Controls.Add(Me.lblDriftType)
        Me.grpDrift.Controls.Add(Me.cboDriftScenario)
        Me.grpDrift.Controls.Add(Me.cboDriftType)
        Me.grpDrift.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDrift.Location = New System.Drawing.Point(184, 8)
        Me.grpDrift.Name = "grpDrift"
        Me.grpDrift.Size = New System.Drawing.Size(394, 70)
        Me.grpDrift.TabIndex = 2
        Me.grpDrift.TabStop = False
        Me.grpDrift.Text = "Drift"
        Me.lblDriftScenario.Location = New System.Drawing.Point(8, 40)
        Me.lblDriftScenario.Name = "lblDriftScenario"
        Me.lblDriftScenario.Size = New System.Drawing.Size(50, 21)
        Me.lblDriftScenario.TabIndex = 2
        Me.lblDriftScenario.Text = "Scenario"
        Me.lblDriftScenario.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblDriftType.Location = New System.Drawing.Point(8, 17)
        Me.lblDriftType.Name = "lblDriftType"
        Me.lblDriftType.Size = New System.Drawing.Size(50, 21)
        Me.lblDriftType.TabIndex = 0
        Me.lblDriftType.Text = "Type"
        Me.lblDriftType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cboDriftScenario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDriftScenario.Location = New System.Drawing.Point(60, 42)
        Me.cboDriftScenario.Name = "cboDriftScenario"
        Me.cboDriftScenario.Size = New System.Drawing.Size(326, 21)
        Me.cboDriftScenario.TabIndex = 3
        Me.cboDriftType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDriftType.Location = New System.Drawing.Point(60, 17)
        Me.cboDriftType.Name = "cboDriftType"
        Me.cboDriftType.Size = New System.Drawing.Size(128, 21)
        Me.cboDriftType.TabIndex = 1
        Me.grpSnowDrift2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSnowDrift2.Controls.Add(Me.txtDriftWidth2)
        Me.grpSnowDrift2.Controls.Add(Me.txtLs2)
        Me.grpSnowDrift2.Controls.Add(Me.txtSd2)
        Me.grpSnowDrift2.Controls.Add(Me.txtU2)
        Me.grpSnowDrift2.Controls.Add(Me.lblDriftWidth2)
        Me.grpSnowDrift2.Controls.Add(Me.lblLs2)
        Me.grpSnowDrift2.Controls.Add(Me.lblSd2)
        Me.grpSnowDrift2.Controls.Add(Me.lblU2)
        Me.grpSnowDrift2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSnowDrift2.Location = New System.Drawing.Point(585, 80)
        Me.grpSnowDrift2.Name = "grpSnowDrift2"
        Me.grpSnowDrift2.Size = New System.Drawing.Size(395, 67)
        Me.grpSnowDrift2.TabIndex = 6
        Me.grpSnowDrift2.TabStop = False
        Me.grpSnowDrift2.Text = "Snow Drift 2"
        Me.txtDriftWidth2.CanBeNegative = False
        Me.txtDriftWidth2.Enabled = False
        Me.txtDriftWidth2.FormatString = "######0"
        Me.txtDriftWidth2.FormatZeroASBlank = True
        Me.txtDriftWidth2.Location = New System.Drawing.Point(336, 40)
        Me.txtDriftWidth2.Max = 100
        Me.txtDriftWidth2.MaxLength = 7
        Me.txtDriftWidth2.Min = 1
        Me.txtDriftWidth2.Name = "txtDriftWidth2"
        Me.txtDriftWidth2.Numeric = True
        Me.txtDriftWidth2.Size = New System.Drawing.Size(42, 20)
        Me.txtDriftWidth2.TabIndex = 7
        Me.txtLs2.CanBeNegative = False
        Me.txtLs2.Enabled = False
        Me.txtLs2.FormatString = "######0"
        Me.txtLs2.FormatZeroASBlank = True
        Me.txtLs2.Location = New System.Drawing.Point(336, 17)
        Me.txtLs2.Max = 100
        Me.txtLs2.MaxLength = 8
        Me.txtLs2.Min = 1
        Me.txtLs2.Name = "txtLs2"
        Me.txtLs2.Numeric = True
        Me.txtLs2.Size = New System.Drawing.Size(42, 20)
        Me.txtLs2.TabIndex = 5
        Me.txtSd2.CanBeNegative = False
        Me.txtSd2.Enabled = False
        Me.txtSd2.FormatString = "#0.000"
        Me.txtSd2.FormatZeroASBlank = True
        Me.txtSd2.Location = New System.Drawing.Point(170, 40)
        Me.txtSd2.Max = 100
        Me.txtSd2.MaxLength = 8
        Me.txtSd2.Min = 1
        Me.txtSd2.Name = "txtSd2"
        Me.txtSd2.Numeric = True
        Me.txtSd2.Size = New System.Drawing.Size(44, 20)
        Me.txtSd2.TabIndex = 3
        Me.txtU2.CanBeNegative = False
        Me.txtU2.Enabled = False
        Me.txtU2.FormatString = "#0.000"
        Me.txtU2.FormatZeroASBlank = True
        Me.txtU2.Location = New System.Drawing.Point(170, 17)
        Me.txtU2.Max = 100
        Me.txtU2.MaxLength = 8
        Me.txtU2.Min = 1
        Me.txtU2.Name = "txtU2"
        Me.txtU2.Numeric = True
        Me.txtU2.Size = New System.Drawing.Size(44, 20)
        Me.txtU2.TabIndex = 1
        Me.lblDriftWidth2.Location = New System.Drawing.Point(220, 40)
        Me.lblDriftWidth2.Name = "lblDriftWidth2"
        Me.lblDriftWidth2.Size = New System.Drawing.Size(120, 20)
        Me.lblDriftWidth2.TabIndex = 6
        Me.lblDriftWidth2.Text = "Drift width (mm)"
        Me.lblDriftWidth2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLs2.Location = New System.Drawing.Point(220, 17)
        Me.lblLs2.Name = "lblLs2"
        Me.lblLs2.Size = New System.Drawing.Size(120, 20)
        Me.lblLs2.TabIndex = 4
        Me.lblLs2.Text = "Drift length - Ls2 (mm)"
        Me.lblLs2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSd2.Location = New System.Drawing.Point(8, 40)
        Me.lblSd2.Name = "lblSd2"
        Me.lblSd2.Size = New System.Drawing.Size(176, 20)
        Me.lblSd2.TabIndex = 2
        Me.lblSd2.Text = "Snow load on roof - Sd2 (kN/m²)"
        Me.lblSd2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblU2.Location = New System.Drawing.Point(8, 17)
        Me.lblU2.Name = "lblU2"
        Me.lblU2.Size = New System.Drawing.Size(176, 20)
        Me.lblU2.TabIndex = 0
        Me.lblU2.Text = "Snow load shape coefficient - u2"
        Me.lblU2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.grpHorizontalDimensions.Controls.Add(Me.txtB3)
        Me.grpHorizontalDimensions.Controls.Add(Me.lblB3)
        Me.grpHorizontalDimensions.Controls.Add(Me.txtB2)
        Me.grpHorizontalDimensions.Controls.Add(Me.txtB1)
        Me.grpHorizontalDimensions.Controls.Add(Me.lblB2)
        Me.grpHorizontalDimensions.Controls.Add(Me.lblB1)
        Me.grpHorizontalDimensions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHorizontalDimensions.Location = New System.Drawing.Point(184, 80)
        Me.grpHorizontalDimensions.Name = "grpHorizontalDimensions"
        Me.grpHorizontalDimensions.Size = New System.Drawing.Size(218, 67)
        Me.grpHorizontalDimensions.TabIndex = 3
        Me.grpHorizontalDimensions.TabStop = False
        Me.grpHorizontalDimensions.Text = "Horizontal Dimensions (mm)"
        Me.txtB3.CanBeNegative = False
        Me.txtB3.FormatString = "####0"
        Me.txtB3.FormatZeroASBlank = True
        Me.txtB3.Location = New System.Drawing.Point(166, 28)
        Me.txtB3.Max = 100
        Me.txtB3.MaxLength = 5
        Me.txtB3.Min = 1
        Me.txtB3.Name = "txtB3"
        Me.txtB3.Numeric = True
        Me.txtB3.Size = New System.Drawing.Size(43, 20)
        Me.txtB3.TabIndex = 5
        Me.lblB3.Location = New System.Drawing.Point(147, 28)
        Me.lblB3.Name = "lblB3"
        Me.lblB3.Size = New System.Drawing.Size(24, 20)
        Me.lblB3.TabIndex = 4
        Me.lblB3.Text = "b3"
        Me.lblB3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtB2.CanBeNegative = False
        Me.txtB2.FormatString = "####0"
        Me.txtB2.FormatZeroASBlank = True
        Me.txtB2.Location = New System.Drawing.Point(98, 28)
        Me.txtB2.Max = 100
        Me.txtB2.MaxLength = 5
        Me.txtB2.Min = 1
        Me.txtB2.Name = "txtB2"
        Me.txtB2.Numeric = True
        Me.txtB2.Size = New System.Drawing.Size(43, 20)
        Me.txtB2.TabIndex = 3
        Me.txtB1.CanBeNegative = False
        Me.txtB1.FormatString = "####0"
        Me.txtB1.FormatZeroASBlank = True
        Me.txtB1.Location = New System.Drawing.Point(27, 28)
        Me.txtB1.Max = 100
        Me.txtB1.MaxLength = 5
        Me.txtB1.Min = 1
        Me.txtB1.Name = "txtB1"
        Me.txtB1.Numeric = True
        Me.txtB1.Size = New System.Drawing.Size(43, 20)
        Me.txtB1.TabIndex = 1
        Me.lblB2.Location = New System.Drawing.Point(79, 28)
        Me.lblB2.Name = "lblB2"
        Me.lblB2.Size = New System.Drawing.Size(24, 20)
        Me.lblB2.TabIndex = 2
        Me.lblB2.Text = "b2"
        Me.lblB2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblB1.Location = New System.Drawing.Point(8, 28)
        Me.lblB1.Name = "lblB1"
        Me.lblB1.Size = New System.Drawing.Size(24, 20)
        Me.lblB1.TabIndex = 0
        Me.lblB1.Text = "b1"
        Me.lblB1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.grpSnowLoads.Controls.Add(Me.txtSiteSnowLoad)
        Me.grpSnowLoads.Controls.Add(Me.txtBasicSnowLoad)
        Me.grpSnowLoads.Controls.Add(Me.lblSiteSnowLoad)
        Me.grpSnowLoads.Controls.Add(Me.lblBasicSnowLoad)
        Me.grpSnowLoads.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSnowLoads.Location = New System.Drawing.Point(8, 80)
        Me.grpSnowLoads.Name = "grpSnowLoads"
        Me.grpSnowLoads.Size = New System.Drawing.Size(169, 67)
        Me.grpSnowLoads.TabIndex = 1
        Me.grpSnowLoads.TabStop = False
        Me.grpSnowLoads.Text = "Snow loads (kN/m²)"
        Me.txtSiteSnowLoad.CanBeNegative = False
        Me.txtSiteSnowLoad.Enabled = False
        Me.txtSiteSnowLoad.FormatString = "0.000"
        Me.txtSiteSnowLoad.FormatZeroASBlank = True
        Me.txtSiteSnowLoad.Location = New System.Drawing.Point(72, 40)
        Me.txtSiteSnowLoad.Max = 100
        Me.txtSiteSnowLoad.MaxLength = 8
        Me.txtSiteSnowLoad.Min = 1
        Me.txtSiteSnowLoad.Name = "txtSiteSnowLoad"
        Me.txtSiteSnowLoad.Numeric = True
        Me.txtSiteSnowLoad.Size = New System.Drawing.Size(88, 20)
        Me.txtSiteSnowLoad.TabIndex = 3
        Me.txtBasicSnowLoad.CanBeNegative = False
        Me.txtBasicSnowLoad.FormatString = "0.000"
        Me.txtBasicSnowLoad.FormatZeroASBlank = True
        Me.txtBasicSnowLoad.Location = New System.Drawing.Point(72, 17)
        Me.txtBasicSnowLoad.Max = 100
        Me.txtBasicSnowLoad.MaxLength = 5
        Me.txtBasicSnowLoad.Min = 1
        Me.txtBasicSnowLoad.Name = "txtBasicSnowLoad"
        Me.txtBasicSnowLoad.Numeric = True
        Me.txtBasicSnowLoad.Size = New System.Drawing.Size(88, 20)
        Me.txtBasicSnowLoad.TabIndex = 1
        Me.lblSiteSnowLoad.Location = New System.Drawing.Point(8, 40)
        Me.lblSiteSnowLoad.Name = "lblSiteSnowLoad"
        Me.lblSiteSnowLoad.Size = New System.Drawing.Size(62, 20)
        Me.lblSiteSnowLoad.TabIndex = 2
        Me.lblSiteSnowLoad.Text = "Site - So"
        Me.lblSiteSnowLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBasicSnowLoad.Location = New System.Drawing.Point(8, 17)
        Me.lblBasicSnowLoad.Name = "lblBasicSnowLoad"
        Me.lblBasicSnowLoad.Size = New System.Drawing.Size(62, 20)
        Me.lblBasicSnowLoad.TabIndex = 0
        Me.lblBasicSnowLoad.Text = "Basic - Sb"
        Me.lblBasicSnowLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.grpObstructionVerticalHeights.Controls.Add(Me.txtHo2)
        Me.grpObstructionVerticalHeights.Controls.Add(Me.txtHo1)
        Me.grpObstructionVerticalHeights.Controls.Add(Me.lblHo2)
        Me.grpObstructionVerticalHeights.Controls.Add(Me.lblHo1)
        Me.grpObstructionVerticalHeights.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpObstructionVerticalHeights.Location = New System.Drawing.Point(403, 80)
        Me.grpObstructionVerticalHeights.Name = "grpObstructionVerticalHeights"
        Me.grpObstructionVerticalHeights.Size = New System.Drawing.Size(175, 67)
        Me.grpObstructionVerticalHeights.TabIndex = 4
        Me.grpObstructionVerticalHeights.TabStop = False
        Me.grpObstructionVerticalHeights.Text = "Obstruction Vertical Heights (mm)"
        Me.txtHo2.CanBeNegative = False
        Me.txtHo2.FormatString = "####0"
        Me.txtHo2.FormatZeroASBlank = True
        Me.txtHo2.Location = New System.Drawing.Point(120, 28)
        Me.txtHo2.Max = 100
        Me.txtHo2.MaxLength = 5
        Me.txtHo2.Min = 1
        Me.txtHo2.Name = "txtHo2"
        Me.txtHo2.Numeric = True
        Me.txtHo2.Size = New System.Drawing.Size(43, 20)
        Me.txtHo2.TabIndex = 3
        Me.txtHo1.CanBeNegative = False
        Me.txtHo1.FormatString = "####0"
        Me.txtHo1.FormatZeroASBlank = True
        Me.txtHo1.Location = New System.Drawing.Point(36, 28)
        Me.txtHo1.Max = 100
        Me.txtHo1.MaxLength = 5
        Me.txtHo1.Min = 1
        Me.txtHo1.Name = "txtHo1"
        Me.txtHo1.Numeric = True
        Me.txtHo1.Size = New System.Drawing.Size(43, 20)
        Me.txtHo1.TabIndex = 1
        Me.lblHo2.Location = New System.Drawing.Point(88, 28)
        Me.lblHo2.Name = "lblHo2"
        Me.lblHo2.Size = New System.Drawing.Size(28, 20)
        Me.lblHo2.TabIndex = 2
        Me.lblHo2.Text = "Ho2"
        Me.lblHo2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHo1.Location = New System.Drawing.Point(8, 28)
        Me.lblHo1.Name = "lblHo1"
        Me.lblHo1.Size = New System.Drawing.Size(28, 20)
        Me.lblHo1.TabIndex = 0
        Me.lblHo1.Text = "Ho1"
        Me.lblHo1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DesignView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DesignView1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.DesignView1.BottomMargin = 0
        Me.DesignView1.Enabled = False
        Me.DesignView1.GridColor = System.Drawing.Color.Aqua
        Me.DesignView1.GridLineWidth = 1
        Me.DesignView1.GridSize = 50.0!
        Me.DesignView1.LeftMargin = 0
        Me.DesignView1.Location = New System.Drawing.Point(8, 152)
        Me.DesignView1.MouseFocus = False
        Me.DesignView1.Name = "DesignView1"
        Me.DesignView1.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.DesignView1.RightMargin = 0
        Me.DesignView1.SelectedObject = Nothing
        Me.DesignView1.ShowGrid = False
        Me.DesignView1.Size = New System.Drawing.Size(972, 300)
        Me.DesignView1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.DesignView1.SurfaceVisible = True
        Me.DesignView1.TabIndex = 7
        Me.DesignView1.TabStop = False
        Me.DesignView1.Toolbar = System.Windows.Forms.DockStyle.None
        Me.DesignView1.TopMargin = 0
        Me.DesignView1.Zoom = 0.5!
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.DesignView1)
        Me.Controls.Add(Me.grpObstructionVerticalHeights)
        Me.Controls.Add(Me.grpSnowLoads)
        Me.Controls.Add(Me.grpHorizontalDimensions)
        Me.Controls.Add(Me.grpSnowDrift2)
        Me.Controls.Add(Me.grpDrift)
        Me.Controls.Add(Me.grpSnowDrift1)
        Me.Controls.Add(Me.grpSite)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "SnowLoadCasePage"
        Me.Text = "SnowLoadCasePage"
        Me.grpSite.ResumeLayout(False)
        Me.grpSite.PerformLayout()
        Me.grpSnowDrift1.ResumeLayout(False)
        Me.grpSnowDrift1.PerformLayout()
        Me.grpDrift.ResumeLayout(False)
        Me.grpSnowDrift2.ResumeLayout(False)
        Me.grpSnowDrift2.PerformLayout()
        Me.grpHorizontalDimensions.ResumeLayout(False)
        Me.grpHorizontalDimensions.PerformLayout()
        Me.grpSnowLoads.ResumeLayout(False)
        Me.grpSnowLoads.PerformLayout()
        Me.grpObstructionVerticalHeights.ResumeLayout(False)
        Me.grpObstructionVerticalHeights.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

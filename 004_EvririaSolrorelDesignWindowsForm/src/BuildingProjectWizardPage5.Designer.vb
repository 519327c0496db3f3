<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage5
    Inherits WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents grpSite As System.Windows.Forms.GroupBox
    Friend WithEvents lblPostCode As System.Windows.Forms.Label
    Friend WithEvents txtPostCode As System.Windows.Forms.TextBox
    Friend WithEvents lblGridRef As System.Windows.Forms.Label
    Friend WithEvents txtGridRef As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectSite As System.Windows.Forms.Button
    Friend WithEvents btnEditSite As System.Windows.Forms.Button
    Friend WithEvents lblAltFactor As System.Windows.Forms.Label
    Friend WithEvents cmbAltFactor As System.Windows.Forms.ComboBox
    Friend WithEvents lblSiteAlt As System.Windows.Forms.Label
    Friend WithEvents lblBasicWindSpeed As System.Windows.Forms.Label
    Friend WithEvents lblAnnualRisk As System.Windows.Forms.Label
    Friend WithEvents txtAnnualRisk As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblProbabilityFactor As System.Windows.Forms.Label
    Friend WithEvents txtProbabilityFactor As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents cmbBuildingLifeTime As System.Windows.Forms.ComboBox
    Friend WithEvents lblBuildingLifeTime As System.Windows.Forms.Label
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents cmbDuration As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartMonth As System.Windows.Forms.Label
    Friend WithEvents cmbStartMonth As System.Windows.Forms.ComboBox
    Friend WithEvents grpOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents chkOrientationUnknown As System.Windows.Forms.CheckBox
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents chkOverride As System.Windows.Forms.CheckBox
    Friend WithEvents grpSeasonalFactors As System.Windows.Forms.GroupBox
    Friend WithEvents txtSiteAlt As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtBasicWindSpeed As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents DesignView1 As Evriria.Solrorel.Design.Controls.DesignView
    Friend WithEvents btnSelectIrishSite As System.Windows.Forms.Button
    Friend WithEvents btnEnterSite As System.Windows.Forms.Button
    Friend WithEvents txtAngle As Evriria.Windows.Forms.NumericTextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpSite = New System.Windows.Forms.GroupBox
        Me.btnEnterSite = New System.Windows.Forms.Button
        Me.btnSelectIrishSite = New System.Windows.Forms.Button
        Me.txtBasicWindSpeed = New Evriria.Windows.Forms.NumericTextBox
        Me.txtSiteAlt = New Evriria.Windows.Forms.NumericTextBox
        Me.txtAnnualRisk = New Evriria.Windows.Forms.NumericTextBox
        Me.lblSiteAlt = New System.Windows.Forms.Label
        Me.cmbAltFactor = New System.Windows.Forms.ComboBox
        Me.lblAltFactor = New System.Windows.Forms.Label
        Me.btnEditSite = New System.Windows.Forms.Button
        Me.btnSelectSite = New System.Windows.Forms.Button
        Me.txtGridRef = New System.Windows.Forms.TextBox
        Me.lblGridRef = New System.Windows.Forms.Label
        Me.txtPostCode = New System.Windows.Forms.TextBox
        Me.lblPostCode = New System.Windows.Forms.Label
        Me.txtProbabilityFactor = New Evriria.Windows.Forms.NumericTextBox
        Me.lblAnnualRisk = New System.Windows.Forms.Label
        Me.lblBasicWindSpeed = New System.Windows.Forms.Label
        Me.lblProbabilityFactor = New System.Windows.Forms.Label
        Me.chkOverride = New System.Windows.Forms.CheckBox
        Me.grpOrientation = New System.Windows.Forms.GroupBox
        Me.txtAngle = New Evriria.Windows.Forms.NumericTextBox
        Me.lblAngle = New System.Windows.Forms.Label
        Me.chkOrientationUnknown = New System.Windows.Forms.CheckBox
        Me.lblStartMonth = New System.Windows.Forms.Label
        Me.cmbStartMonth = New System.Windows.Forms.ComboBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.cmbDuration = New System.Windows.Forms.ComboBox
        Me.lblBuildingLifeTime = New System.Windows.Forms.Label
        Me.cmbBuildingLifeTime = New System.Windows.Forms.ComboBox
        Me.grpSeasonalFactors = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser
        Me.DesignView1 = New Evriria.Solrorel.Design.Controls.DesignView
        Me.grpSite.SuspendLayout()
        Me.grpOrientation.SuspendLayout()
        Me.grpSeasonalFactors.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSite
        '
        Me.grpSite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSite.Controls.Add(Me.btnEnterSite)
        Me.grpSite.Controls.Add(Me.btnSelectIrishSite)
        Me.grpSite.Controls.Add(Me.txtBasicWindSpeed)
        Me.grpSite.Controls.Add(Me.txtSiteAlt)
        Me.grpSite.Controls.Add(Me.txtAnnualRisk)
        Me.grpSite.Controls.Add(Me.lblSiteAlt)
        Me.grpSite.Controls.Add(Me.cmbAltFactor)
        Me.grpSite.Controls.Add(Me.lblAltFactor)
        Me.grpSite.Controls.Add(Me.btnEditSite)
        Me.grpSite.Controls.Add(Me.btnSelectSite)
        Me.grpSite.Controls.Add(Me.txtGridRef)
        Me.grpSite.Controls.Add(Me.lblGridRef)
        Me.grpSite.Controls.Add(Me.txtPostCode)
        Me.grpSite.Controls.Add(Me.lblPostCode)
        Me.grpSite.Controls.Add(Me.txtProbabilityFactor)
        Me.grpSite.Controls.Add(Me.lblAnnualRisk)
        Me.grpSite.Controls.Add(Me.lblBasicWindSpeed)
        Me.grpSite.Controls.Add(Me.lblProbabilityFactor)
        Me.grpSite.Controls.Add(Me.chkOverride)
        Me.grpSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSite.Location = New System.Drawing.Point(8, 8)
        Me.grpSite.Name = "grpSite"
        Me.grpSite.Size = New System.Drawing.Size(972, 82)
        Me.grpSite.TabIndex = 0
        Me.grpSite.TabStop = False
        Me.grpSite.Text = "Site"
        '
        'btnEnterSite
        '
        Me.btnEnterSite.Location = New System.Drawing.Point(409, 17)
        Me.btnEnterSite.Name = "btnEnterSite"
        Me.btnEnterSite.Size = New System.Drawing.Size(62, 20)
        Me.btnEnterSite.TabIndex = 18
        Me.btnEnterSite.Text = "Enter Site"
        '
        'btnSelectIrishSite
        '
        Me.btnSelectIrishSite.Location = New System.Drawing.Point(347, 17)
        Me.btnSelectIrishSite.Name = "btnSelectIrishSite"
        Me.btnSelectIrishSite.Size = New System.Drawing.Size(62, 20)
        Me.btnSelectIrishSite.TabIndex = 17
        Me.btnSelectIrishSite.Text = "Irish Site"
        '
        'txtBasicWindSpeed
        '
        Me.txtBasicWindSpeed.CanBeNegative = False
        Me.txtBasicWindSpeed.FormatString = "##0.0"
        Me.txtBasicWindSpeed.FormatZeroASBlank = True
        Me.txtBasicWindSpeed.Location = New System.Drawing.Point(444, 49)
        Me.txtBasicWindSpeed.Max = 0
        Me.txtBasicWindSpeed.MaxLength = 5
        Me.txtBasicWindSpeed.Min = 0
        Me.txtBasicWindSpeed.Name = "txtBasicWindSpeed"
        Me.txtBasicWindSpeed.Numeric = True
        Me.txtBasicWindSpeed.Size = New System.Drawing.Size(38, 20)
        Me.txtBasicWindSpeed.TabIndex = 12
        '
        'txtSiteAlt
        '
        Me.txtSiteAlt.CanBeNegative = False
        Me.txtSiteAlt.FormatString = "####0.00"
        Me.txtSiteAlt.FormatZeroASBlank = True
        Me.txtSiteAlt.Location = New System.Drawing.Point(260, 49)
        Me.txtSiteAlt.Max = 100
        Me.txtSiteAlt.MaxLength = 8
        Me.txtSiteAlt.Min = 1
        Me.txtSiteAlt.Name = "txtSiteAlt"
        Me.txtSiteAlt.Numeric = True
        Me.txtSiteAlt.Size = New System.Drawing.Size(52, 20)
        Me.txtSiteAlt.TabIndex = 10
        '
        'txtAnnualRisk
        '
        Me.txtAnnualRisk.CanBeNegative = False
        Me.txtAnnualRisk.FormatString = "0.00000"
        Me.txtAnnualRisk.FormatZeroASBlank = True
        Me.txtAnnualRisk.Location = New System.Drawing.Point(552, 49)
        Me.txtAnnualRisk.Max = 0
        Me.txtAnnualRisk.MaxLength = 7
        Me.txtAnnualRisk.Min = 0
        Me.txtAnnualRisk.Name = "txtAnnualRisk"
        Me.txtAnnualRisk.Numeric = True
        Me.txtAnnualRisk.Size = New System.Drawing.Size(48, 20)
        Me.txtAnnualRisk.TabIndex = 14
        '
        'lblSiteAlt
        '
        Me.lblSiteAlt.Location = New System.Drawing.Point(176, 49)
        Me.lblSiteAlt.Name = "lblSiteAlt"
        Me.lblSiteAlt.Size = New System.Drawing.Size(88, 20)
        Me.lblSiteAlt.TabIndex = 9
        Me.lblSiteAlt.Text = "Site Altitude (m)"
        Me.lblSiteAlt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAltFactor
        '
        Me.cmbAltFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAltFactor.Items.AddRange(New Object() {"Altitude", "Topography"})
        Me.cmbAltFactor.Location = New System.Drawing.Point(90, 49)
        Me.cmbAltFactor.Name = "cmbAltFactor"
        Me.cmbAltFactor.Size = New System.Drawing.Size(82, 21)
        Me.cmbAltFactor.TabIndex = 8
        '
        'lblAltFactor
        '
        Me.lblAltFactor.Location = New System.Drawing.Point(8, 49)
        Me.lblAltFactor.Name = "lblAltFactor"
        Me.lblAltFactor.Size = New System.Drawing.Size(83, 21)
        Me.lblAltFactor.TabIndex = 7
        Me.lblAltFactor.Text = "Sa Based Upon"
        Me.lblAltFactor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnEditSite
        '
        Me.btnEditSite.Location = New System.Drawing.Point(471, 17)
        Me.btnEditSite.Name = "btnEditSite"
        Me.btnEditSite.Size = New System.Drawing.Size(62, 20)
        Me.btnEditSite.TabIndex = 5
        Me.btnEditSite.Text = "Edit Site"
        '
        'btnSelectSite
        '
        Me.btnSelectSite.Location = New System.Drawing.Point(285, 17)
        Me.btnSelectSite.Name = "btnSelectSite"
        Me.btnSelectSite.Size = New System.Drawing.Size(62, 20)
        Me.btnSelectSite.TabIndex = 4
        Me.btnSelectSite.Text = "GB Site"
        '
        'txtGridRef
        '
        Me.txtGridRef.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGridRef.Location = New System.Drawing.Point(222, 17)
        Me.txtGridRef.MaxLength = 8
        Me.txtGridRef.Name = "txtGridRef"
        Me.txtGridRef.Size = New System.Drawing.Size(63, 20)
        Me.txtGridRef.TabIndex = 3
        '
        'lblGridRef
        '
        Me.lblGridRef.Location = New System.Drawing.Point(142, 17)
        Me.lblGridRef.Name = "lblGridRef"
        Me.lblGridRef.Size = New System.Drawing.Size(81, 20)
        Me.lblGridRef.TabIndex = 2
        Me.lblGridRef.Text = "Grid Reference"
        Me.lblGridRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPostCode
        '
        Me.txtPostCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPostCode.Location = New System.Drawing.Point(64, 17)
        Me.txtPostCode.MaxLength = 8
        Me.txtPostCode.Name = "txtPostCode"
        Me.txtPostCode.Size = New System.Drawing.Size(62, 20)
        Me.txtPostCode.TabIndex = 1
        '
        'lblPostCode
        '
        Me.lblPostCode.Location = New System.Drawing.Point(8, 17)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.Size = New System.Drawing.Size(57, 20)
        Me.lblPostCode.TabIndex = 0
        Me.lblPostCode.Text = "Post Code"
        Me.lblPostCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtProbabilityFactor
        '
        Me.txtProbabilityFactor.CanBeNegative = False
        Me.txtProbabilityFactor.Enabled = False
        Me.txtProbabilityFactor.FormatString = Nothing
        Me.txtProbabilityFactor.FormatZeroASBlank = True
        Me.txtProbabilityFactor.Location = New System.Drawing.Point(704, 49)
        Me.txtProbabilityFactor.Max = 0
        Me.txtProbabilityFactor.Min = 0
        Me.txtProbabilityFactor.Name = "txtProbabilityFactor"
        Me.txtProbabilityFactor.Numeric = True
        Me.txtProbabilityFactor.Size = New System.Drawing.Size(52, 20)
        Me.txtProbabilityFactor.TabIndex = 16
        '
        'lblAnnualRisk
        '
        Me.lblAnnualRisk.Location = New System.Drawing.Point(488, 49)
        Me.lblAnnualRisk.Name = "lblAnnualRisk"
        Me.lblAnnualRisk.Size = New System.Drawing.Size(65, 20)
        Me.lblAnnualRisk.TabIndex = 13
        Me.lblAnnualRisk.Text = "Annual Risk"
        Me.lblAnnualRisk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBasicWindSpeed
        '
        Me.lblBasicWindSpeed.Location = New System.Drawing.Point(320, 49)
        Me.lblBasicWindSpeed.Name = "lblBasicWindSpeed"
        Me.lblBasicWindSpeed.Size = New System.Drawing.Size(128, 20)
        Me.lblBasicWindSpeed.TabIndex = 11
        Me.lblBasicWindSpeed.Text = "Basic Wind Speed (m/s)"
        Me.lblBasicWindSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProbabilityFactor
        '
        Me.lblProbabilityFactor.Location = New System.Drawing.Point(608, 49)
        Me.lblProbabilityFactor.Name = "lblProbabilityFactor"
        Me.lblProbabilityFactor.Size = New System.Drawing.Size(94, 20)
        Me.lblProbabilityFactor.TabIndex = 15
        Me.lblProbabilityFactor.Text = "Probability Factor"
        Me.lblProbabilityFactor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkOverride
        '
        Me.chkOverride.AutoSize = True
        Me.chkOverride.Location = New System.Drawing.Point(546, 20)
        Me.chkOverride.Name = "chkOverride"
        Me.chkOverride.Size = New System.Drawing.Size(215, 17)
        Me.chkOverride.TabIndex = 6
        Me.chkOverride.Text = "View/override the calculated wind loads"
        '
        'grpOrientation
        '
        Me.grpOrientation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOrientation.Controls.Add(Me.txtAngle)
        Me.grpOrientation.Controls.Add(Me.lblAngle)
        Me.grpOrientation.Controls.Add(Me.chkOrientationUnknown)
        Me.grpOrientation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOrientation.Location = New System.Drawing.Point(567, 93)
        Me.grpOrientation.Name = "grpOrientation"
        Me.grpOrientation.Size = New System.Drawing.Size(413, 49)
        Me.grpOrientation.TabIndex = 2
        Me.grpOrientation.TabStop = False
        Me.grpOrientation.Text = "Building Orientation"
        '
        'txtAngle
        '
        Me.txtAngle.CanBeNegative = False
        Me.txtAngle.Enabled = False
        Me.txtAngle.FormatString = "##0"
        Me.txtAngle.FormatZeroASBlank = False
        Me.txtAngle.Location = New System.Drawing.Point(136, 17)
        Me.txtAngle.Max = 0
        Me.txtAngle.MaxLength = 3
        Me.txtAngle.Min = 0
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Numeric = True
        Me.txtAngle.Size = New System.Drawing.Size(62, 20)
        Me.txtAngle.TabIndex = 3
        Me.txtAngle.Text = "0"
        '
        'lblAngle
        '
        Me.lblAngle.Enabled = False
        Me.lblAngle.Location = New System.Drawing.Point(100, 17)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(33, 20)
        Me.lblAngle.TabIndex = 1
        Me.lblAngle.Text = "Angle"
        Me.lblAngle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkOrientationUnknown
        '
        Me.chkOrientationUnknown.Checked = True
        Me.chkOrientationUnknown.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOrientationUnknown.Location = New System.Drawing.Point(10, 17)
        Me.chkOrientationUnknown.Name = "chkOrientationUnknown"
        Me.chkOrientationUnknown.Size = New System.Drawing.Size(129, 20)
        Me.chkOrientationUnknown.TabIndex = 0
        Me.chkOrientationUnknown.Text = "Unknown"
        '
        'lblStartMonth
        '
        Me.lblStartMonth.Enabled = False
        Me.lblStartMonth.Location = New System.Drawing.Point(404, 17)
        Me.lblStartMonth.Name = "lblStartMonth"
        Me.lblStartMonth.Size = New System.Drawing.Size(112, 21)
        Me.lblStartMonth.TabIndex = 4
        Me.lblStartMonth.Text = "Start Month"
        Me.lblStartMonth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbStartMonth
        '
        Me.cmbStartMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStartMonth.Enabled = False
        Me.cmbStartMonth.Location = New System.Drawing.Point(468, 17)
        Me.cmbStartMonth.Name = "cmbStartMonth"
        Me.cmbStartMonth.Size = New System.Drawing.Size(80, 21)
        Me.cmbStartMonth.TabIndex = 5
        '
        'lblDuration
        '
        Me.lblDuration.Enabled = False
        Me.lblDuration.Location = New System.Drawing.Point(282, 17)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(112, 21)
        Me.lblDuration.TabIndex = 2
        Me.lblDuration.Text = "Duration"
        Me.lblDuration.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDuration
        '
        Me.cmbDuration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDuration.Enabled = False
        Me.cmbDuration.Items.AddRange(New Object() {"All Year", "Winter", "Summer", "4 Months", "2 Months", "1 Month"})
        Me.cmbDuration.Location = New System.Drawing.Point(330, 17)
        Me.cmbDuration.Name = "cmbDuration"
        Me.cmbDuration.Size = New System.Drawing.Size(70, 21)
        Me.cmbDuration.TabIndex = 3
        '
        'lblBuildingLifeTime
        '
        Me.lblBuildingLifeTime.Location = New System.Drawing.Point(8, 17)
        Me.lblBuildingLifeTime.Name = "lblBuildingLifeTime"
        Me.lblBuildingLifeTime.Size = New System.Drawing.Size(96, 21)
        Me.lblBuildingLifeTime.TabIndex = 0
        Me.lblBuildingLifeTime.Text = "Building Life Time"
        Me.lblBuildingLifeTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbBuildingLifeTime
        '
        Me.cmbBuildingLifeTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuildingLifeTime.Items.AddRange(New Object() {"Permanent", "Temporary/Relocatable Building"})
        Me.cmbBuildingLifeTime.Location = New System.Drawing.Point(104, 17)
        Me.cmbBuildingLifeTime.Name = "cmbBuildingLifeTime"
        Me.cmbBuildingLifeTime.Size = New System.Drawing.Size(176, 21)
        Me.cmbBuildingLifeTime.TabIndex = 1
        '
        'grpSeasonalFactors
        '
        Me.grpSeasonalFactors.Controls.Add(Me.cmbStartMonth)
        Me.grpSeasonalFactors.Controls.Add(Me.cmbDuration)
        Me.grpSeasonalFactors.Controls.Add(Me.cmbBuildingLifeTime)
        Me.grpSeasonalFactors.Controls.Add(Me.lblStartMonth)
        Me.grpSeasonalFactors.Controls.Add(Me.lblBuildingLifeTime)
        Me.grpSeasonalFactors.Controls.Add(Me.lblDuration)
        Me.grpSeasonalFactors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSeasonalFactors.Location = New System.Drawing.Point(8, 93)
        Me.grpSeasonalFactors.Name = "grpSeasonalFactors"
        Me.grpSeasonalFactors.Size = New System.Drawing.Size(556, 49)
        Me.grpSeasonalFactors.TabIndex = 1
        Me.grpSeasonalFactors.TabStop = False
        Me.grpSeasonalFactors.Text = "Seasonal Factor: ?"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.WebBrowser2)
        Me.Panel1.Controls.Add(Me.DesignView1)
        Me.Panel1.Location = New System.Drawing.Point(8, 148)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(972, 304)
        Me.Panel1.TabIndex = 8
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(972, 304)
        Me.WebBrowser2.TabIndex = 10
        Me.WebBrowser2.TabStop = False
        '
        'DesignView1
        '
        Me.DesignView1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.DesignView1.BottomMargin = 0
        Me.DesignView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesignView1.Enabled = False
        Me.DesignView1.GridColor = System.Drawing.Color.LightBlue
        Me.DesignView1.GridLineWidth = 1
        Me.DesignView1.GridSize = 50.0!
        Me.DesignView1.LeftMargin = 0
        Me.DesignView1.Location = New System.Drawing.Point(0, 0)
        Me.DesignView1.MouseFocus = True
        Me.DesignView1.Name = "DesignView1"
        Me.DesignView1.NonPrintingAreaColor = System.Drawing.SystemColors.Window
        Me.DesignView1.RightMargin = 0
        Me.DesignView1.SelectedObject = Nothing
        Me.DesignView1.ShowGrid = False
        Me.DesignView1.Size = New System.Drawing.Size(972, 304)
        Me.DesignView1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.DesignView1.SurfaceVisible = True
        Me.DesignView1.TabIndex = 7
        Me.DesignView1.TabStop = False
        Me.DesignView1.Toolbar = System.Windows.Forms.DockStyle.None
        Me.DesignView1.TopMargin = 0
        Me.DesignView1.Visible = False
        Me.DesignView1.Zoom = 0.502!
        '
        'BuildingProjectWizardPage5
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.grpSite)
        Me.Controls.Add(Me.grpOrientation)
        Me.Controls.Add(Me.grpSeasonalFactors)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage5"
        Me.Text = "BuildingProjectWizardPage5"
        Me.grpSite.ResumeLayout(False)
        Me.grpSite.PerformLayout()
        Me.grpOrientation.ResumeLayout(False)
        Me.grpOrientation.PerformLayout()
        Me.grpSeasonalFactors.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage4
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase


    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents grpUnfactored As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeadLoad As System.Windows.Forms.Label
    Friend WithEvents txtDeadLoad As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtServiceLoad As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblServiceLoad As System.Windows.Forms.Label
    Friend WithEvents lblSuperimposedLoad As System.Windows.Forms.Label
    Friend WithEvents grpLoadFactors As System.Windows.Forms.GroupBox
    Friend WithEvents dgLoadFactors As System.Windows.Forms.DataGrid
    Friend WithEvents grpLoadCombinations As System.Windows.Forms.GroupBox
    Friend WithEvents txtSuperImposedLoad As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents dgLoadCombinations As System.Windows.Forms.DataGrid
    Friend WithEvents cmbSelectedLoadCombination As System.Windows.Forms.ComboBox
    Friend WithEvents txtNumberOfLoadCombinations As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblSelectedLoadCombination As System.Windows.Forms.Label
    Friend WithEvents lblNumberOLoadCombinations As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpUnfactored = New System.Windows.Forms.GroupBox
        Me.txtSuperImposedLoad = New Evriria.Windows.Forms.NumericTextBox
        Me.lblSuperimposedLoad = New System.Windows.Forms.Label
        Me.txtServiceLoad = New Evriria.Windows.Forms.NumericTextBox
        Me.lblServiceLoad = New System.Windows.Forms.Label
        Me.txtDeadLoad = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDeadLoad = New System.Windows.Forms.Label
        Me.grpLoadFactors = New System.Windows.Forms.GroupBox
        Me.dgLoadFactors = New System.Windows.Forms.DataGrid
        Me.grpLoadCombinations = New System.Windows.Forms.GroupBox
        Me.cmbSelectedLoadCombination = New System.Windows.Forms.ComboBox
        Me.txtNumberOfLoadCombinations = New Evriria.Windows.Forms.NumericTextBox
        Me.lblSelectedLoadCombination = New System.Windows.Forms.Label
        Me.lblNumberOLoadCombinations = New System.Windows.Forms.Label
        Me.dgLoadCombinations = New System.Windows.Forms.DataGrid
        Me.grpUnfactored.SuspendLayout()
        Me.grpLoadFactors.SuspendLayout()
        CType(Me.dgLoadFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLoadCombinations.SuspendLayout()
        CType(Me.dgLoadCombinations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpUnfactored
        '
        Me.grpUnfactored.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpUnfactored.Controls.Add(Me.txtSuperImposedLoad)
        Me.grpUnfactored.Controls.Add(Me.lblSuperimposedLoad)
        Me.grpUnfactored.Controls.Add(Me.txtServiceLoad)
        Me.grpUnfactored.Controls.Add(Me.lblServiceLoad)
        Me.grpUnfactored.Controls.Add(Me.txtDeadLoad)
        Me.grpUnfactored.Controls.Add(Me.lblDeadLoad)
        Me.grpUnfactored.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpUnfactored.Location = New System.Drawing.Point(8, 8)
        Me.grpUnfactored.Name = "grpUnfactored"
        Me.grpUnfactored.Size = New System.Drawing.Size(972, 57)
        Me.grpUnfactored.TabIndex = 0
        Me.grpUnfactored.TabStop = False
        Me.grpUnfactored.Text = "Unfactored General Building Loads"
        '
        'txtSuperImposedLoad
        '
        Me.txtSuperImposedLoad.CanBeNegative = False
        Me.txtSuperImposedLoad.FormatString = "#0.000"
        Me.txtSuperImposedLoad.FormatZeroASBlank = True
        Me.txtSuperImposedLoad.Location = New System.Drawing.Point(592, 22)
        Me.txtSuperImposedLoad.Max = 0
        Me.txtSuperImposedLoad.MaxLength = 6
        Me.txtSuperImposedLoad.Min = 0
        Me.txtSuperImposedLoad.Name = "txtSuperImposedLoad"
        Me.txtSuperImposedLoad.Numeric = True
        Me.txtSuperImposedLoad.Size = New System.Drawing.Size(80, 20)
        Me.txtSuperImposedLoad.TabIndex = 5
        '
        'lblSuperimposedLoad
        '
        Me.lblSuperimposedLoad.Location = New System.Drawing.Point(440, 20)
        Me.lblSuperimposedLoad.Name = "lblSuperimposedLoad"
        Me.lblSuperimposedLoad.Size = New System.Drawing.Size(160, 24)
        Me.lblSuperimposedLoad.TabIndex = 4
        Me.lblSuperimposedLoad.Text = "Superimposed Load (kN/m²)"
        Me.lblSuperimposedLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServiceLoad
        '
        Me.txtServiceLoad.CanBeNegative = False
        Me.txtServiceLoad.FormatString = "#0.000"
        Me.txtServiceLoad.FormatZeroASBlank = True
        Me.txtServiceLoad.Location = New System.Drawing.Point(344, 22)
        Me.txtServiceLoad.Max = 0
        Me.txtServiceLoad.MaxLength = 6
        Me.txtServiceLoad.Min = 0
        Me.txtServiceLoad.Name = "txtServiceLoad"
        Me.txtServiceLoad.Numeric = True
        Me.txtServiceLoad.Size = New System.Drawing.Size(80, 20)
        Me.txtServiceLoad.TabIndex = 3
        '
        'lblServiceLoad
        '
        Me.lblServiceLoad.Location = New System.Drawing.Point(224, 20)
        Me.lblServiceLoad.Name = "lblServiceLoad"
        Me.lblServiceLoad.Size = New System.Drawing.Size(112, 24)
        Me.lblServiceLoad.TabIndex = 2
        Me.lblServiceLoad.Text = "Service Load (kN/m²)"
        Me.lblServiceLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDeadLoad
        '
        Me.txtDeadLoad.CanBeNegative = False
        Me.txtDeadLoad.FormatString = "#0.000"
        Me.txtDeadLoad.FormatZeroASBlank = True
        Me.txtDeadLoad.Location = New System.Drawing.Point(128, 22)
        Me.txtDeadLoad.Max = 0
        Me.txtDeadLoad.MaxLength = 6
        Me.txtDeadLoad.Min = 0
        Me.txtDeadLoad.Name = "txtDeadLoad"
        Me.txtDeadLoad.Numeric = True
        Me.txtDeadLoad.Size = New System.Drawing.Size(80, 20)
        Me.txtDeadLoad.TabIndex = 1
        '
        'lblDeadLoad
        '
        Me.lblDeadLoad.Location = New System.Drawing.Point(8, 20)
        Me.lblDeadLoad.Name = "lblDeadLoad"
        Me.lblDeadLoad.Size = New System.Drawing.Size(104, 24)
        Me.lblDeadLoad.TabIndex = 0
        Me.lblDeadLoad.Text = "Dead Load (kN/m²)"
        Me.lblDeadLoad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpLoadFactors
        '
        Me.grpLoadFactors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLoadFactors.Controls.Add(Me.dgLoadFactors)
        Me.grpLoadFactors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLoadFactors.Location = New System.Drawing.Point(8, 71)
        Me.grpLoadFactors.Name = "grpLoadFactors"
        Me.grpLoadFactors.Size = New System.Drawing.Size(972, 214)
        Me.grpLoadFactors.TabIndex = 1
        Me.grpLoadFactors.TabStop = False
        Me.grpLoadFactors.Text = "Load Factors"
        '
        'dgLoadFactors
        '
        Me.dgLoadFactors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgLoadFactors.CaptionVisible = False
        Me.dgLoadFactors.DataMember = ""
        Me.dgLoadFactors.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgLoadFactors.Location = New System.Drawing.Point(8, 19)
        Me.dgLoadFactors.Name = "dgLoadFactors"
        Me.dgLoadFactors.Size = New System.Drawing.Size(956, 187)
        Me.dgLoadFactors.TabIndex = 0
        '
        'grpLoadCombinations
        '
        Me.grpLoadCombinations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLoadCombinations.Controls.Add(Me.cmbSelectedLoadCombination)
        Me.grpLoadCombinations.Controls.Add(Me.txtNumberOfLoadCombinations)
        Me.grpLoadCombinations.Controls.Add(Me.lblSelectedLoadCombination)
        Me.grpLoadCombinations.Controls.Add(Me.lblNumberOLoadCombinations)
        Me.grpLoadCombinations.Controls.Add(Me.dgLoadCombinations)
        Me.grpLoadCombinations.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLoadCombinations.Location = New System.Drawing.Point(8, 291)
        Me.grpLoadCombinations.Name = "grpLoadCombinations"
        Me.grpLoadCombinations.Size = New System.Drawing.Size(972, 162)
        Me.grpLoadCombinations.TabIndex = 2
        Me.grpLoadCombinations.TabStop = False
        Me.grpLoadCombinations.Text = "Load Combinations"
        '
        'cmbSelectedLoadCombination
        '
        Me.cmbSelectedLoadCombination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedLoadCombination.Location = New System.Drawing.Point(424, 20)
        Me.cmbSelectedLoadCombination.Name = "cmbSelectedLoadCombination"
        Me.cmbSelectedLoadCombination.Size = New System.Drawing.Size(120, 21)
        Me.cmbSelectedLoadCombination.TabIndex = 3
        '
        'txtNumberOfLoadCombinations
        '
        Me.txtNumberOfLoadCombinations.CanBeNegative = False
        Me.txtNumberOfLoadCombinations.FormatString = "#0"
        Me.txtNumberOfLoadCombinations.FormatZeroASBlank = False
        Me.txtNumberOfLoadCombinations.Location = New System.Drawing.Point(168, 20)
        Me.txtNumberOfLoadCombinations.Max = 0
        Me.txtNumberOfLoadCombinations.MaxLength = 6
        Me.txtNumberOfLoadCombinations.Min = 0
        Me.txtNumberOfLoadCombinations.Name = "txtNumberOfLoadCombinations"
        Me.txtNumberOfLoadCombinations.Numeric = True
        Me.txtNumberOfLoadCombinations.Size = New System.Drawing.Size(80, 20)
        Me.txtNumberOfLoadCombinations.TabIndex = 1
        Me.txtNumberOfLoadCombinations.Text = "0"
        '
        'lblSelectedLoadCombination
        '
        Me.lblSelectedLoadCombination.Location = New System.Drawing.Point(272, 18)
        Me.lblSelectedLoadCombination.Name = "lblSelectedLoadCombination"
        Me.lblSelectedLoadCombination.Size = New System.Drawing.Size(144, 24)
        Me.lblSelectedLoadCombination.TabIndex = 2
        Me.lblSelectedLoadCombination.Text = "Selected Load Combination"
        Me.lblSelectedLoadCombination.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNumberOLoadCombinations
        '
        Me.lblNumberOLoadCombinations.Location = New System.Drawing.Point(8, 18)
        Me.lblNumberOLoadCombinations.Name = "lblNumberOLoadCombinations"
        Me.lblNumberOLoadCombinations.Size = New System.Drawing.Size(160, 24)
        Me.lblNumberOLoadCombinations.TabIndex = 0
        Me.lblNumberOLoadCombinations.Text = "Number of Load Combinations"
        Me.lblNumberOLoadCombinations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgLoadCombinations
        '
        Me.dgLoadCombinations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgLoadCombinations.CaptionVisible = False
        Me.dgLoadCombinations.DataMember = ""
        Me.dgLoadCombinations.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgLoadCombinations.Location = New System.Drawing.Point(8, 49)
        Me.dgLoadCombinations.Name = "dgLoadCombinations"
        Me.dgLoadCombinations.Size = New System.Drawing.Size(956, 105)
        Me.dgLoadCombinations.TabIndex = 4
        '
        'BuildingProjectWizardPage4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.grpLoadCombinations)
        Me.Controls.Add(Me.grpLoadFactors)
        Me.Controls.Add(Me.grpUnfactored)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage4"
        Me.Text = "BuildingProjectWizardPage4"
        Me.grpUnfactored.ResumeLayout(False)
        Me.grpUnfactored.PerformLayout()
        Me.grpLoadFactors.ResumeLayout(False)
        CType(Me.dgLoadFactors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLoadCombinations.ResumeLayout(False)
        Me.grpLoadCombinations.PerformLayout()
        CType(Me.dgLoadCombinations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage8
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblInternalVolume As System.Windows.Forms.Label
    Friend WithEvents txtInternalVolume As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents tabFaces As System.Windows.Forms.TabControl
    Friend WithEvents TabFace1 As System.Windows.Forms.TabPage
    Friend WithEvents dgFace1 As System.Windows.Forms.DataGrid
    Friend WithEvents TabFace2 As System.Windows.Forms.TabPage
    Friend WithEvents dgFace2 As System.Windows.Forms.DataGrid
    Friend WithEvents TabFace3 As System.Windows.Forms.TabPage
    Friend WithEvents dgFace3 As System.Windows.Forms.DataGrid
    Friend WithEvents TabFace4 As System.Windows.Forms.TabPage
    Friend WithEvents dgFace4 As System.Windows.Forms.DataGrid
    Friend WithEvents cmbFrame As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrameNumber As System.Windows.Forms.Label
    Friend WithEvents lblTypeOfWalls As System.Windows.Forms.Label
    Friend WithEvents lblCPI As System.Windows.Forms.Label
    Friend WithEvents lblplus02 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents lblminus03 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblminus03_1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblminus03plus02 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblMinus03plus0 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblNote As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFrameNumber = New System.Windows.Forms.Label
        Me.cmbFrame = New System.Windows.Forms.ComboBox
        Me.tabFaces = New System.Windows.Forms.TabControl
        Me.TabFace1 = New System.Windows.Forms.TabPage
        Me.dgFace1 = New System.Windows.Forms.DataGrid
        Me.TabFace2 = New System.Windows.Forms.TabPage
        Me.dgFace2 = New System.Windows.Forms.DataGrid
        Me.TabFace3 = New System.Windows.Forms.TabPage
        Me.dgFace3 = New System.Windows.Forms.DataGrid
        Me.TabFace4 = New System.Windows.Forms.TabPage
        Me.dgFace4 = New System.Windows.Forms.DataGrid
        Me.txtInternalVolume = New Evriria.Windows.Forms.NumericTextBox
        Me.lblInternalVolume = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblMinus03plus0 = New System.Windows.Forms.LinkLabel
        Me.lblminus03plus02 = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblminus03_1 = New System.Windows.Forms.LinkLabel
        Me.lblminus03 = New System.Windows.Forms.LinkLabel
        Me.lblplus02 = New System.Windows.Forms.LinkLabel
        Me.lblInstruction = New System.Windows.Forms.Label
        Me.lblCPI = New System.Windows.Forms.Label
        Me.lblTypeOfWalls = New System.Windows.Forms.Label
        Me.lblNote = New System.Windows.Forms.Label
        Me.tabFaces.SuspendLayout()
        Me.TabFace1.SuspendLayout()
        CType(Me.dgFace1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace2.SuspendLayout()
        CType(Me.dgFace2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace3.SuspendLayout()
        CType(Me.dgFace3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace4.SuspendLayout()
        CType(Me.dgFace4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFrameNumber
        '
        Me.lblFrameNumber.Location = New System.Drawing.Point(8, 8)
        Me.lblFrameNumber.Name = "lblFrameNumber"
        Me.lblFrameNumber.Size = New System.Drawing.Size(80, 21)
        Me.lblFrameNumber.TabIndex = 0
        Me.lblFrameNumber.Text = "Frame Number"
        Me.lblFrameNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbFrame
        '
        Me.cmbFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrame.Location = New System.Drawing.Point(96, 8)
        Me.cmbFrame.Name = "cmbFrame"
        Me.cmbFrame.Size = New System.Drawing.Size(56, 21)
        Me.cmbFrame.TabIndex = 1
        '
        'tabFaces
        '
        Me.tabFaces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFaces.Controls.Add(Me.TabFace1)
        Me.tabFaces.Controls.Add(Me.TabFace2)
        Me.tabFaces.Controls.Add(Me.TabFace3)
        Me.tabFaces.Controls.Add(Me.TabFace4)
        Me.tabFaces.Location = New System.Drawing.Point(6, 38)
        Me.tabFaces.Name = "tabFaces"
        Me.tabFaces.SelectedIndex = 0
        Me.tabFaces.Size = New System.Drawing.Size(976, 158)
        Me.tabFaces.TabIndex = 4
        '
        'TabFace1
        '
        Me.TabFace1.Controls.Add(Me.dgFace1)
        Me.TabFace1.Location = New System.Drawing.Point(4, 22)
        Me.TabFace1.Name = "TabFace1"
        Me.TabFace1.Size = New System.Drawing.Size(968, 132)
        Me.TabFace1.TabIndex = 0
        Me.TabFace1.Text = "Wind Normal To Face 1"
        '
        'dgFace1
        '
        Me.dgFace1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgFace1.CaptionVisible = False
        Me.dgFace1.DataMember = ""
        Me.dgFace1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace1.Location = New System.Drawing.Point(0, 0)
        Me.dgFace1.Name = "dgFace1"
        Me.dgFace1.Size = New System.Drawing.Size(972, 132)
        Me.dgFace1.TabIndex = 0
        '
        'TabFace2
        '
        Me.TabFace2.Controls.Add(Me.dgFace2)
        Me.TabFace2.Location = New System.Drawing.Point(4, 22)
        Me.TabFace2.Name = "TabFace2"
        Me.TabFace2.Size = New System.Drawing.Size(959, 129)
        Me.TabFace2.TabIndex = 1
        Me.TabFace2.Text = "Wind Normal To Face 2"
        Me.TabFace2.Visible = False
        '
        'dgFace2
        '
        Me.dgFace2.DataMember = ""
        Me.dgFace2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace2.Location = New System.Drawing.Point(0, 0)
        Me.dgFace2.Name = "dgFace2"
        Me.dgFace2.Size = New System.Drawing.Size(959, 129)
        Me.dgFace2.TabIndex = 0
        '
        'TabFace3
        '
        Me.TabFace3.Controls.Add(Me.dgFace3)
        Me.TabFace3.Location = New System.Drawing.Point(4, 22)
        Me.TabFace3.Name = "TabFace3"
        Me.TabFace3.Size = New System.Drawing.Size(959, 129)
        Me.TabFace3.TabIndex = 2
        Me.TabFace3.Text = "Wind Normal To Face 3"
        Me.TabFace3.Visible = False
        '
        'dgFace3
        '
        Me.dgFace3.DataMember = ""
        Me.dgFace3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace3.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace3.Location = New System.Drawing.Point(0, 0)
        Me.dgFace3.Name = "dgFace3"
        Me.dgFace3.Size = New System.Drawing.Size(959, 129)
        Me.dgFace3.TabIndex = 0
        '
        'TabFace4
        '
        Me.TabFace4.Controls.Add(Me.dgFace4)
        Me.TabFace4.Location = New System.Drawing.Point(4, 22)
        Me.TabFace4.Name = "TabFace4"
        Me.TabFace4.Size = New System.Drawing.Size(959, 129)
        Me.TabFace4.TabIndex = 3
        Me.TabFace4.Text = "Wind Normal To Face 4"
        Me.TabFace4.Visible = False
        '
        'dgFace4
        '
        Me.dgFace4.DataMember = ""
        Me.dgFace4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace4.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace4.Location = New System.Drawing.Point(0, 0)
        Me.dgFace4.Name = "dgFace4"
        Me.dgFace4.Size = New System.Drawing.Size(959, 129)
        Me.dgFace4.TabIndex = 0
        '
        'txtInternalVolume
        '
        Me.txtInternalVolume.CanBeNegative = False
        Me.txtInternalVolume.FormatString = "######0.000"
        Me.txtInternalVolume.FormatZeroASBlank = True
        Me.txtInternalVolume.Location = New System.Drawing.Point(280, 8)
        Me.txtInternalVolume.Max = 0
        Me.txtInternalVolume.MaxLength = 11
        Me.txtInternalVolume.Min = 0
        Me.txtInternalVolume.Name = "txtInternalVolume"
        Me.txtInternalVolume.Numeric = True
        Me.txtInternalVolume.Size = New System.Drawing.Size(112, 20)
        Me.txtInternalVolume.TabIndex = 3
        '
        'lblInternalVolume
        '
        Me.lblInternalVolume.Location = New System.Drawing.Point(160, 8)
        Me.lblInternalVolume.Name = "lblInternalVolume"
        Me.lblInternalVolume.Size = New System.Drawing.Size(112, 20)
        Me.lblInternalVolume.TabIndex = 2
        Me.lblInternalVolume.Text = "Internal Volume (m³)"
        Me.lblInternalVolume.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Location = New System.Drawing.Point(6, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(976, 256)
        Me.Panel2.TabIndex = 16
        Me.Panel2.TabStop = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.lblMinus03plus0)
        Me.Panel1.Controls.Add(Me.lblminus03plus02)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblminus03_1)
        Me.Panel1.Controls.Add(Me.lblminus03)
        Me.Panel1.Controls.Add(Me.lblplus02)
        Me.Panel1.Controls.Add(Me.lblInstruction)
        Me.Panel1.Controls.Add(Me.lblCPI)
        Me.Panel1.Controls.Add(Me.lblTypeOfWalls)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(976, 256)
        Me.Panel1.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(424, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(224, 48)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Overall applied wind load will be determined by the more onerous combination of C" & _
            "pi and Cpe"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Blue
        Me.Label7.Location = New System.Drawing.Point(424, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 40)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Overall applied wind load will be modified by the effect of Cpi"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(88, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 16)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Manual input - enter values in + Cpi or -Cpi as required"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(88, 184)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(216, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "No positive (+ve) internal pressure"
        '
        'lblMinus03plus0
        '
        Me.lblMinus03plus0.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lblMinus03plus0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinus03plus0.LinkColor = System.Drawing.Color.Red
        Me.lblMinus03plus0.Location = New System.Drawing.Point(320, 184)
        Me.lblMinus03plus0.Name = "lblMinus03plus0"
        Me.lblMinus03plus0.Size = New System.Drawing.Size(72, 16)
        Me.lblMinus03plus0.TabIndex = 14
        Me.lblMinus03plus0.TabStop = True
        Me.lblMinus03plus0.Text = "-0.3 & +0.0"
        Me.lblMinus03plus0.UseMnemonic = False
        '
        'lblminus03plus02
        '
        Me.lblminus03plus02.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lblminus03plus02.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblminus03plus02.LinkColor = System.Drawing.Color.Red
        Me.lblminus03plus02.Location = New System.Drawing.Point(320, 160)
        Me.lblminus03plus02.Name = "lblminus03plus02"
        Me.lblminus03plus02.Size = New System.Drawing.Size(72, 16)
        Me.lblminus03plus02.TabIndex = 11
        Me.lblminus03plus02.TabStop = True
        Me.lblminus03plus02.Text = "-0.3 & +0.2"
        Me.lblminus03plus02.UseMnemonic = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(72, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Enclosed buildings subdivided into rooms"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(40, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(272, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Four wall equally permeable; roof impermeable"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(104, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "- Wind Normal to Impermeable Face"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(104, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "- Wind Normal to Permeable Face"
        '
        'lblminus03_1
        '
        Me.lblminus03_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblminus03_1.Location = New System.Drawing.Point(320, 128)
        Me.lblminus03_1.Name = "lblminus03_1"
        Me.lblminus03_1.Size = New System.Drawing.Size(32, 16)
        Me.lblminus03_1.TabIndex = 9
        Me.lblminus03_1.TabStop = True
        Me.lblminus03_1.Text = "-0.3"
        '
        'lblminus03
        '
        Me.lblminus03.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblminus03.Location = New System.Drawing.Point(320, 104)
        Me.lblminus03.Name = "lblminus03"
        Me.lblminus03.Size = New System.Drawing.Size(32, 16)
        Me.lblminus03.TabIndex = 7
        Me.lblminus03.TabStop = True
        Me.lblminus03.Text = "-0.3"
        '
        'lblplus02
        '
        Me.lblplus02.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblplus02.Location = New System.Drawing.Point(320, 80)
        Me.lblplus02.Name = "lblplus02"
        Me.lblplus02.Size = New System.Drawing.Size(32, 24)
        Me.lblplus02.TabIndex = 4
        Me.lblplus02.TabStop = True
        Me.lblplus02.Text = "+0.2"
        '
        'lblInstruction
        '
        Me.lblInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruction.Location = New System.Drawing.Point(432, 24)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(224, 48)
        Me.lblInstruction.TabIndex = 2
        Me.lblInstruction.Text = "Select the required Cpi by clicking on one of the options"
        '
        'lblCPI
        '
        Me.lblCPI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPI.Location = New System.Drawing.Point(320, 24)
        Me.lblCPI.Name = "lblCPI"
        Me.lblCPI.Size = New System.Drawing.Size(72, 16)
        Me.lblCPI.TabIndex = 1
        Me.lblCPI.Text = "Cpi"
        '
        'lblTypeOfWalls
        '
        Me.lblTypeOfWalls.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTypeOfWalls.Location = New System.Drawing.Point(184, 24)
        Me.lblTypeOfWalls.Name = "lblTypeOfWalls"
        Me.lblTypeOfWalls.Size = New System.Drawing.Size(88, 24)
        Me.lblTypeOfWalls.TabIndex = 0
        Me.lblTypeOfWalls.Text = "Type of Walls"
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(408, 8)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(464, 23)
        Me.lblNote.TabIndex = 17
        Me.lblNote.Text = "Note: Internal volume is either that of building, storey or a room if the buildin" & _
            "g is subdivided"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BuildingProjectWizardPage8
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.txtInternalVolume)
        Me.Controls.Add(Me.lblInternalVolume)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblFrameNumber)
        Me.Controls.Add(Me.cmbFrame)
        Me.Controls.Add(Me.tabFaces)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage8"
        Me.Text = "BuildingProjectWizardPage8"
        Me.tabFaces.ResumeLayout(False)
        Me.TabFace1.ResumeLayout(False)
        CType(Me.dgFace1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace2.ResumeLayout(False)
        CType(Me.dgFace2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace3.ResumeLayout(False)
        CType(Me.dgFace3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace4.ResumeLayout(False)
        CType(Me.dgFace4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

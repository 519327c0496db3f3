<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage7
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tabFaces As System.Windows.Forms.TabControl
    Friend WithEvents chkOverride As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFrame As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgFace1 As System.Windows.Forms.DataGrid
    Friend WithEvents dgFace2 As System.Windows.Forms.DataGrid
    Friend WithEvents dgFace3 As System.Windows.Forms.DataGrid
    Friend WithEvents dgFace4 As System.Windows.Forms.DataGrid
    Friend WithEvents TabFace1 As System.Windows.Forms.TabPage
    Friend WithEvents TabFace2 As System.Windows.Forms.TabPage
    Friend WithEvents TabFace3 As System.Windows.Forms.TabPage
    Friend WithEvents TabFace4 As System.Windows.Forms.TabPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DesignView1 As Evriria.Solrorel.Design.Controls.DesignView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DesignView1 = New Evriria.Solrorel.Design.Controls.DesignView
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbFrame = New System.Windows.Forms.ComboBox
        Me.chkOverride = New System.Windows.Forms.CheckBox
        Me.tabFaces = New System.Windows.Forms.TabControl
        Me.TabFace1 = New System.Windows.Forms.TabPage
        Me.dgFace1 = New System.Windows.Forms.DataGrid
        Me.TabFace2 = New System.Windows.Forms.TabPage
        Me.dgFace2 = New System.Windows.Forms.DataGrid
        Me.TabFace3 = New System.Windows.Forms.TabPage
        Me.dgFace3 = New System.Windows.Forms.DataGrid
        Me.TabFace4 = New System.Windows.Forms.TabPage
        Me.dgFace4 = New System.Windows.Forms.DataGrid
        Me.tabFaces.SuspendLayout()
        Me.TabFace1.SuspendLayout()
        CType(Me.dgFace1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace2.SuspendLayout()
        CType(Me.dgFace2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace3.SuspendLayout()
        CType(Me.dgFace3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFace4.SuspendLayout()
        CType(Me.dgFace4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DesignView1
        '
        Me.DesignView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DesignView1.BottomMargin = 0
        Me.DesignView1.GridColor = System.Drawing.Color.LightBlue
        Me.DesignView1.GridLineWidth = 1
        Me.DesignView1.GridSize = 50
        Me.DesignView1.LeftMargin = 0
        Me.DesignView1.Location = New System.Drawing.Point(6, 254)
        Me.DesignView1.MouseFocus = True
        Me.DesignView1.Name = "DesignView1"
        Me.DesignView1.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.DesignView1.RightMargin = 0
        Me.DesignView1.SelectedObject = Nothing
        Me.DesignView1.ShowGrid = True
        Me.DesignView1.Size = New System.Drawing.Size(976, 200)
        Me.DesignView1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.DesignView1.SurfaceVisible = False
        Me.DesignView1.TabIndex = 4
        Me.DesignView1.Toolbar = System.Windows.Forms.DockStyle.None
        Me.DesignView1.TopMargin = 0
        Me.DesignView1.Zoom = 0.5!
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(256, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Frame Number"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbFrame
        '
        Me.cmbFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFrame.Location = New System.Drawing.Point(344, 8)
        Me.cmbFrame.Name = "cmbFrame"
        Me.cmbFrame.Size = New System.Drawing.Size(56, 21)
        Me.cmbFrame.TabIndex = 2
        '
        'chkOverride
        '
        Me.chkOverride.Location = New System.Drawing.Point(8, 8)
        Me.chkOverride.Name = "chkOverride"
        Me.chkOverride.Size = New System.Drawing.Size(240, 24)
        Me.chkOverride.TabIndex = 0
        Me.chkOverride.Text = "Override Calculated Pressure Coefficients"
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
        Me.tabFaces.Size = New System.Drawing.Size(976, 213)
        Me.tabFaces.TabIndex = 3
        '
        'TabFace1
        '
        Me.TabFace1.Controls.Add(Me.dgFace1)
        Me.TabFace1.Location = New System.Drawing.Point(4, 22)
        Me.TabFace1.Name = "TabFace1"
        Me.TabFace1.Size = New System.Drawing.Size(968, 187)
        Me.TabFace1.TabIndex = 0
        Me.TabFace1.Text = "Wind Normal To Face 1"
        '
        'dgFace1
        '
        Me.dgFace1.CaptionVisible = False
        Me.dgFace1.DataMember = ""
        Me.dgFace1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace1.Location = New System.Drawing.Point(0, 0)
        Me.dgFace1.Name = "dgFace1"
        Me.dgFace1.Size = New System.Drawing.Size(968, 187)
        Me.dgFace1.TabIndex = 0
        '
        'TabFace2
        '
        Me.TabFace2.Controls.Add(Me.dgFace2)
        Me.TabFace2.Location = New System.Drawing.Point(4, 22)
        Me.TabFace2.Name = "TabFace2"
        Me.TabFace2.Size = New System.Drawing.Size(959, 184)
        Me.TabFace2.TabIndex = 1
        Me.TabFace2.Text = "Wind Normal To Face 2"
        '
        'dgFace2
        '
        Me.dgFace2.DataMember = ""
        Me.dgFace2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace2.Location = New System.Drawing.Point(0, 0)
        Me.dgFace2.Name = "dgFace2"
        Me.dgFace2.Size = New System.Drawing.Size(959, 184)
        Me.dgFace2.TabIndex = 0
        '
        'TabFace3
        '
        Me.TabFace3.Controls.Add(Me.dgFace3)
        Me.TabFace3.Location = New System.Drawing.Point(4, 22)
        Me.TabFace3.Name = "TabFace3"
        Me.TabFace3.Size = New System.Drawing.Size(959, 184)
        Me.TabFace3.TabIndex = 2
        Me.TabFace3.Text = "Wind Normal To Face 3"
        '
        'dgFace3
        '
        Me.dgFace3.DataMember = ""
        Me.dgFace3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace3.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace3.Location = New System.Drawing.Point(0, 0)
        Me.dgFace3.Name = "dgFace3"
        Me.dgFace3.Size = New System.Drawing.Size(959, 184)
        Me.dgFace3.TabIndex = 0
        '
        'TabFace4
        '
        Me.TabFace4.Controls.Add(Me.dgFace4)
        Me.TabFace4.Location = New System.Drawing.Point(4, 22)
        Me.TabFace4.Name = "TabFace4"
        Me.TabFace4.Size = New System.Drawing.Size(959, 184)
        Me.TabFace4.TabIndex = 3
        Me.TabFace4.Text = "Wind Normal To Face 4"
        '
        'dgFace4
        '
        Me.dgFace4.DataMember = ""
        Me.dgFace4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFace4.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFace4.Location = New System.Drawing.Point(0, 0)
        Me.dgFace4.Name = "dgFace4"
        Me.dgFace4.Size = New System.Drawing.Size(959, 184)
        Me.dgFace4.TabIndex = 0
        '
        'BuildingProjectWizardPage7
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.DesignView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbFrame)
        Me.Controls.Add(Me.chkOverride)
        Me.Controls.Add(Me.tabFaces)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage7"
        Me.Text = "BuildingProjectWizardPage7"
        Me.tabFaces.ResumeLayout(False)
        Me.TabFace1.ResumeLayout(False)
        CType(Me.dgFace1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace2.ResumeLayout(False)
        CType(Me.dgFace2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace3.ResumeLayout(False)
        CType(Me.dgFace3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFace4.ResumeLayout(False)
        CType(Me.dgFace4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

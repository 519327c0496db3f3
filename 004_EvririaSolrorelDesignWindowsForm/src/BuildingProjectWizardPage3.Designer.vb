<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage3
    Inherits Evriria.Solrorel.Design.Windows.Forms.WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OuterSplitContainer = New System.Windows.Forms.SplitContainer
        Me.txtBaysAcross = New Evriria.Windows.Forms.NumericTextBox
        Me.lblBaysAcross = New System.Windows.Forms.Label
        Me.txtBaysAlong = New Evriria.Windows.Forms.NumericTextBox
        Me.lblBaysAlong = New System.Windows.Forms.Label
        Me.InnerSplitContainer = New System.Windows.Forms.SplitContainer
        Me.dgAlong = New System.Windows.Forms.DataGrid
        Me.dgAcross = New System.Windows.Forms.DataGrid
        Me.DesignView1 = New Evriria.Solrorel.Design.Controls.DesignView
        Me.OuterSplitContainer.Panel1.SuspendLayout()
        Me.OuterSplitContainer.Panel2.SuspendLayout()
        Me.OuterSplitContainer.SuspendLayout()
        Me.InnerSplitContainer.Panel1.SuspendLayout()
        Me.InnerSplitContainer.Panel2.SuspendLayout()
        Me.InnerSplitContainer.SuspendLayout()
        CType(Me.dgAlong, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgAcross, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OuterSplitContainer
        '
        Me.OuterSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OuterSplitContainer.Location = New System.Drawing.Point(6, 6)
        Me.OuterSplitContainer.Name = "OuterSplitContainer"
        Me.OuterSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'OuterSplitContainer.Panel1
        '
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.txtBaysAcross)
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.lblBaysAcross)
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.txtBaysAlong)
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.lblBaysAlong)
        Me.OuterSplitContainer.Panel1.Controls.Add(Me.InnerSplitContainer)
        '
        'OuterSplitContainer.Panel2
        '
        Me.OuterSplitContainer.Panel2.Controls.Add(Me.DesignView1)
        Me.OuterSplitContainer.Size = New System.Drawing.Size(976, 448)
        Me.OuterSplitContainer.SplitterDistance = 176
        Me.OuterSplitContainer.TabIndex = 7
        '
        'txtBaysAcross
        '
        Me.txtBaysAcross.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBaysAcross.CanBeNegative = False
        Me.txtBaysAcross.FormatString = "#0"
        Me.txtBaysAcross.FormatZeroASBlank = True
        Me.txtBaysAcross.Location = New System.Drawing.Point(883, 0)
        Me.txtBaysAcross.Max = 0
        Me.txtBaysAcross.MaxLength = 2
        Me.txtBaysAcross.Min = 0
        Me.txtBaysAcross.Name = "txtBaysAcross"
        Me.txtBaysAcross.Numeric = True
        Me.txtBaysAcross.Size = New System.Drawing.Size(93, 20)
        Me.txtBaysAcross.TabIndex = 6
        '
        'lblBaysAcross
        '
        Me.lblBaysAcross.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBaysAcross.Location = New System.Drawing.Point(697, 0)
        Me.lblBaysAcross.Name = "lblBaysAcross"
        Me.lblBaysAcross.Size = New System.Drawing.Size(186, 20)
        Me.lblBaysAcross.TabIndex = 5
        Me.lblBaysAcross.Text = "Number of Bays Across the Building"
        Me.lblBaysAcross.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBaysAlong
        '
        Me.txtBaysAlong.CanBeNegative = False
        Me.txtBaysAlong.FormatString = "#0"
        Me.txtBaysAlong.FormatZeroASBlank = True
        Me.txtBaysAlong.Location = New System.Drawing.Point(182, 0)
        Me.txtBaysAlong.Max = 0
        Me.txtBaysAlong.MaxLength = 2
        Me.txtBaysAlong.Min = 0
        Me.txtBaysAlong.Name = "txtBaysAlong"
        Me.txtBaysAlong.Numeric = True
        Me.txtBaysAlong.Size = New System.Drawing.Size(88, 20)
        Me.txtBaysAlong.TabIndex = 3
        '
        'lblBaysAlong
        '
        Me.lblBaysAlong.Location = New System.Drawing.Point(0, 0)
        Me.lblBaysAlong.Name = "lblBaysAlong"
        Me.lblBaysAlong.Size = New System.Drawing.Size(182, 20)
        Me.lblBaysAlong.TabIndex = 2
        Me.lblBaysAlong.Text = "Number of Bays Along the Building"
        Me.lblBaysAlong.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InnerSplitContainer
        '
        Me.InnerSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InnerSplitContainer.Location = New System.Drawing.Point(0, 26)
        Me.InnerSplitContainer.Name = "InnerSplitContainer"
        '
        'InnerSplitContainer.Panel1
        '
        Me.InnerSplitContainer.Panel1.Controls.Add(Me.dgAlong)
        '
        'InnerSplitContainer.Panel2
        '
        Me.InnerSplitContainer.Panel2.Controls.Add(Me.dgAcross)
        Me.InnerSplitContainer.Size = New System.Drawing.Size(976, 148)
        Me.InnerSplitContainer.SplitterDistance = 501
        Me.InnerSplitContainer.TabIndex = 0
        '
        'dgAlong
        '
        Me.dgAlong.AllowSorting = False
        Me.dgAlong.CaptionVisible = False
        Me.dgAlong.DataMember = ""
        Me.dgAlong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgAlong.FlatMode = True
        Me.dgAlong.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgAlong.Location = New System.Drawing.Point(0, 0)
        Me.dgAlong.Name = "dgAlong"
        Me.dgAlong.Size = New System.Drawing.Size(501, 148)
        Me.dgAlong.TabIndex = 3
        '
        'dgAcross
        '
        Me.dgAcross.AllowNavigation = False
        Me.dgAcross.AllowSorting = False
        Me.dgAcross.CaptionVisible = False
        Me.dgAcross.DataMember = ""
        Me.dgAcross.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgAcross.FlatMode = True
        Me.dgAcross.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgAcross.Location = New System.Drawing.Point(0, 0)
        Me.dgAcross.Name = "dgAcross"
        Me.dgAcross.RowHeadersVisible = False
        Me.dgAcross.Size = New System.Drawing.Size(471, 148)
        Me.dgAcross.TabIndex = 6
        '
        'DesignView1
        '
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
        Me.DesignView1.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.DesignView1.RightMargin = 0
        Me.DesignView1.SelectedObject = Nothing
        Me.DesignView1.ShowGrid = True
        Me.DesignView1.Size = New System.Drawing.Size(976, 268)
        Me.DesignView1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.DesignView1.SurfaceVisible = False
        Me.DesignView1.TabIndex = 7
        Me.DesignView1.Toolbar = System.Windows.Forms.DockStyle.None
        Me.DesignView1.TopMargin = 0
        Me.DesignView1.Zoom = 0.502!
        '
        'BuildingProjectWizardPage3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.OuterSplitContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage3"
        Me.Text = "BuildProjectWizardPage3"
        Me.OuterSplitContainer.Panel1.ResumeLayout(False)
        Me.OuterSplitContainer.Panel1.PerformLayout()
        Me.OuterSplitContainer.Panel2.ResumeLayout(False)
        Me.OuterSplitContainer.ResumeLayout(False)
        Me.InnerSplitContainer.Panel1.ResumeLayout(False)
        Me.InnerSplitContainer.Panel2.ResumeLayout(False)
        Me.InnerSplitContainer.ResumeLayout(False)
        CType(Me.dgAlong, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgAcross, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InnerSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents dgAlong As System.Windows.Forms.DataGrid
    Friend WithEvents DesignView1 As Evriria.Solrorel.Design.Controls.DesignView
    Friend WithEvents txtBaysAlong As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblBaysAlong As System.Windows.Forms.Label
    Friend WithEvents dgAcross As System.Windows.Forms.DataGrid
    Friend WithEvents txtBaysAcross As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblBaysAcross As System.Windows.Forms.Label
    Friend WithEvents OuterSplitContainer As System.Windows.Forms.SplitContainer
End Class

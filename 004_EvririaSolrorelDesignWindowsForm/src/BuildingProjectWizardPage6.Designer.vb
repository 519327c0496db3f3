<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingProjectWizardPage6
    Inherits WizardPageFormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents chkOverride As System.Windows.Forms.CheckBox
    Friend WithEvents dgPressure As System.Windows.Forms.DataGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkOverride = New System.Windows.Forms.CheckBox
        Me.dgPressure = New System.Windows.Forms.DataGrid
        CType(Me.dgPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkOverride
        '
        Me.chkOverride.Location = New System.Drawing.Point(8, 7)
        Me.chkOverride.Name = "chkOverride"
        Me.chkOverride.Size = New System.Drawing.Size(224, 20)
        Me.chkOverride.TabIndex = 0
        Me.chkOverride.Text = "Override Calculated Dynamic Pressures"
        '
        'dgPressure
        '
        Me.dgPressure.AllowNavigation = False
        Me.dgPressure.AllowSorting = False
        Me.dgPressure.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPressure.CaptionVisible = False
        Me.dgPressure.DataMember = ""
        Me.dgPressure.FlatMode = True
        Me.dgPressure.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPressure.Location = New System.Drawing.Point(6, 32)
        Me.dgPressure.Name = "dgPressure"
        Me.dgPressure.RowHeadersVisible = False
        Me.dgPressure.Size = New System.Drawing.Size(977, 423)
        Me.dgPressure.TabIndex = 1
        '
        'BuildingProjectWizardPage6
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.chkOverride)
        Me.Controls.Add(Me.dgPressure)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage6"
        Me.Text = "BuildingProjectWizardPage6"
        CType(Me.dgPressure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

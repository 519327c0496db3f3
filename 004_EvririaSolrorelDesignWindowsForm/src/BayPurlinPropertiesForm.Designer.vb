Partial Class BayPurlinPropertiesForm
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents BayPurlinPropertyGrid As System.Windows.Forms.PropertyGrid
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.BayPurlinPropertyGrid = New System.Windows.Forms.PropertyGrid()
		Me.SuspendLayout()
		'
        'BayPurlinPropertyGrid
		'
        Me.BayPurlinPropertyGrid.CommandsVisibleIfAvailable = True
        Me.BayPurlinPropertyGrid.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.BayPurlinPropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BayPurlinPropertyGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BayPurlinPropertyGrid.HelpVisible = False
        Me.BayPurlinPropertyGrid.LargeButtons = False
        Me.BayPurlinPropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.BayPurlinPropertyGrid.Location = New System.Drawing.Point(0, 0)
        Me.BayPurlinPropertyGrid.Name = "BayPurlinPropertyGrid"
        Me.BayPurlinPropertyGrid.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.BayPurlinPropertyGrid.Size = New System.Drawing.Size(406, 440)
        Me.BayPurlinPropertyGrid.TabIndex = 4
        Me.BayPurlinPropertyGrid.Text = "BayPurlinPropertyGrid"
        Me.BayPurlinPropertyGrid.ToolbarVisible = False
        Me.BayPurlinPropertyGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.BayPurlinPropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
		'
		'BayPurlinPropertiesForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(406, 440)
        Me.Controls.Add(Me.BayPurlinPropertyGrid)
        Me.Name = "BayPurlinPropertiesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Purlin Properties"
        Me.ResumeLayout(False)

    End Sub

End Class

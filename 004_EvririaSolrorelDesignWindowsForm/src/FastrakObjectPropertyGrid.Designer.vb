Partial Class FastrakObjectPropertyGrid
	Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents pgr As System.Windows.Forms.PropertyGrid

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.pgr = New System.Windows.Forms.PropertyGrid()
		Me.SuspendLayout()
		'
		'pgr
		'
		Me.pgr.CommandsVisibleIfAvailable = True
		Me.pgr.Cursor = System.Windows.Forms.Cursors.HSplit
		Me.pgr.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pgr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.pgr.HelpVisible = False
		Me.pgr.LargeButtons = False
		Me.pgr.LineColor = System.Drawing.SystemColors.ScrollBar
		Me.pgr.Location = New System.Drawing.Point(0, 0)
		Me.pgr.Name = "pgr"
		Me.pgr.PropertySort = System.Windows.Forms.PropertySort.NoSort
		Me.pgr.Size = New System.Drawing.Size(292, 266)
		Me.pgr.TabIndex = 3
		Me.pgr.Text = "pgr"
		Me.pgr.ToolbarVisible = False
		Me.pgr.ViewBackColor = System.Drawing.SystemColors.Window
		Me.pgr.ViewForeColor = System.Drawing.SystemColors.WindowText
		'
		'FastrakObjectPropertyGrid
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(292, 266)
		Me.Controls.Add(Me.pgr)
		Me.Name = "FastrakObjectPropertyGrid"
		Me.Text = "FastrakObjectPropertyGrid"
		Me.ResumeLayout(False)

	End Sub

End Class

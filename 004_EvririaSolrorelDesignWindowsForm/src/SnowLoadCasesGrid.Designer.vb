Partial Class SnowLoadCasesGrid

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub 'Dispose

#Region " Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dgr As System.Windows.Forms.DataGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgr = New System.Windows.Forms.DataGrid()
        CType(Me.dgr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgr
        '
        Me.dgr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgr.CaptionVisible = False
        Me.dgr.DataMember = ""
        Me.dgr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgr.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgr.Location = New System.Drawing.Point(0, 0)
        Me.dgr.Name = "dgr"
        Me.dgr.Size = New System.Drawing.Size(292, 266)
        Me.dgr.TabIndex = 1
        '
        'SnowLoadCasesGrid
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.dgr)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SnowLoadCasesGrid"
        Me.Text = "SnowLoadCasesGrid"
        CType(Me.dgr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class

Partial Class BayPurlinsGrid
    Inherits Evriria.Windows.Forms.ChildFormBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents dgr As DataGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgr = New DataGrid
        CType(Me.dgr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgr
        '
        Me.dgr.BorderStyle = BorderStyle.None
        Me.dgr.CaptionVisible = False
        Me.dgr.DataMember = ""
        Me.dgr.Dock = DockStyle.Fill
        Me.dgr.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgr.Location = New System.Drawing.Point(0, 0)
        Me.dgr.Name = "dgr"
        Me.dgr.Size = New System.Drawing.Size(422, 290)
        Me.dgr.TabIndex = 1
        '
        'BayPurlinsGrid
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(422, 290)
        Me.Controls.Add(Me.dgr)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "BayPurlinsGrid"
        Me.Text = "BayPurlinsGrid"
        CType(Me.dgr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

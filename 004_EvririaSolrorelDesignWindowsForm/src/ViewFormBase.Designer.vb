Partial Class ViewFormBase
    Inherits Evriria.Windows.Forms.ChildFormBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents dsu As Evriria.Solrorel.Design.Controls.DesignView
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dsu = New Evriria.Solrorel.Design.Controls.DesignView
        Me.SuspendLayout()
        '
        'dsu
        '
        Me.dsu.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.dsu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dsu.BottomMargin = 0
        Me.dsu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dsu.GridColor = System.Drawing.Color.LightBlue
        Me.dsu.GridLineWidth = CType(1, Short)
        Me.dsu.GridSize = 50.0!
        Me.dsu.LeftMargin = 0
        Me.dsu.Location = New System.Drawing.Point(0, 0)
        Me.dsu.MouseFocus = True
        Me.dsu.Name = "dsu"
        Me.dsu.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.dsu.RightMargin = 0
        Me.dsu.SelectedObject = Nothing
        Me.dsu.ShowGrid = True
        Me.dsu.Size = New System.Drawing.Size(292, 266)
        Me.dsu.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.dsu.SurfaceVisible = False
        Me.dsu.TabIndex = 2
        Me.dsu.Toolbar = System.Windows.Forms.DockStyle.Left
        Me.dsu.TopMargin = 0
        Me.dsu.Zoom = 0.5!
        '
        'ViewFormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.dsu)
        Me.Name = "ViewFormBase"
        Me.Text = "ViewFormBase"
        Me.ResumeLayout(False)

    End Sub

End Class

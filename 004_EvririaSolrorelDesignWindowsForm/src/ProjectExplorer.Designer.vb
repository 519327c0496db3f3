Partial Class ProjectExplorer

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
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectExplorer))
      Me.SuspendLayout()
      '
      'pnl
      '
      Me.pnl.BackColor = System.Drawing.SystemColors.AppWorkspace
      Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.pnl.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
      Me.pnl.Location = New System.Drawing.Point(362, 42)
      Me.pnl.Size = New System.Drawing.Size(182, 145)
      '
      'splVertical
      '
      Me.splVertical.Location = New System.Drawing.Point(359, 42)
      Me.splVertical.Size = New System.Drawing.Size(3, 145)
      '
      'imlToolbarImages
      '
      Me.imlToolbarImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
      Me.imlToolbarImages.ImageSize = New System.Drawing.Size(32, 32)
      Me.imlToolbarImages.ImageStream = CType(resources.GetObject("imlToolbarImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.imlToolbarImages.TransparentColor = System.Drawing.Color.Teal
      Me.imlToolbarImages.Images.SetKeyName(0, "")
      Me.imlToolbarImages.Images.SetKeyName(1, "")
      Me.imlToolbarImages.Images.SetKeyName(2, "")
      Me.imlToolbarImages.Images.SetKeyName(3, "")
      Me.imlToolbarImages.Images.SetKeyName(4, "")
      Me.imlToolbarImages.Images.SetKeyName(5, "")
      Me.imlToolbarImages.Images.SetKeyName(6, "")
      Me.imlToolbarImages.Images.SetKeyName(7, "")
      Me.imlToolbarImages.Images.SetKeyName(8, "")
      Me.imlToolbarImages.Images.SetKeyName(9, "Blank.bmp")
      Me.imlToolbarImages.Images.SetKeyName(10, "DrawingPrint.bmp")
      Me.imlToolbarImages.Images.SetKeyName(11, "DrawingPreview.bmp")
      Me.imlToolbarImages.Images.SetKeyName(12, "DrawingExport.bmp")
      Me.imlToolbarImages.Images.SetKeyName(13, "Blank.bmp")
      Me.imlToolbarImages.Images.SetKeyName(14, "")
      Me.imlToolbarImages.Images.SetKeyName(15, "")
      Me.imlToolbarImages.Images.SetKeyName(16, "")
      Me.imlToolbarImages.Images.SetKeyName(17, "")
      Me.imlToolbarImages.Images.SetKeyName(18, "")
      Me.imlToolbarImages.Images.SetKeyName(19, "")
      Me.imlToolbarImages.Images.SetKeyName(20, "")
      '
      'tvw
      '
      Me.tvw.LineColor = System.Drawing.Color.Black
      Me.tvw.Size = New System.Drawing.Size(359, 145)
      '
      'splHorizontal
      '
      Me.splHorizontal.Location = New System.Drawing.Point(0, 187)
      Me.splHorizontal.Size = New System.Drawing.Size(544, 3)
      '
      'tbr
      '
      Me.tbr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.tbr.Size = New System.Drawing.Size(544, 42)
      '
      'stb
      '
      Me.stb.Location = New System.Drawing.Point(0, 349)
      Me.stb.Size = New System.Drawing.Size(544, 23)
      '
      'tab
      '
      Me.tab.Location = New System.Drawing.Point(0, 190)
      Me.tab.Size = New System.Drawing.Size(544, 159)
      '
      'ProjectExplorer
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
      Me.BackColor = System.Drawing.SystemColors.Control
      Me.ClientSize = New System.Drawing.Size(544, 372)
      Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
      Me.Name = "ProjectExplorer"
      Me.ResumeLayout(False)
      Me.PerformLayout()

  End Sub

End Class

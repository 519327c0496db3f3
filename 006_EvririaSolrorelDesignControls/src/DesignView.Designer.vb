Partial Class DesignView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dsu As Evriria.Solrorel.Design.Controls.DesignSurface
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents btnZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomOut As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomToObject As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomForward As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbr As System.Windows.Forms.ToolBar
    Friend WithEvents btnZoomToPage As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnZoomToWindow As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignView))
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        Me.btnZoomIn = New System.Windows.Forms.ToolBarButton
        Me.btnZoomOut = New System.Windows.Forms.ToolBarButton
        Me.btnZoomToPage = New System.Windows.Forms.ToolBarButton
        Me.btnZoomToObject = New System.Windows.Forms.ToolBarButton
        Me.btnZoomBack = New System.Windows.Forms.ToolBarButton
        Me.btnZoomForward = New System.Windows.Forms.ToolBarButton
        Me.Separator2 = New System.Windows.Forms.ToolBarButton
        Me.btnZoomToWindow = New System.Windows.Forms.ToolBarButton
        Me.tbr = New System.Windows.Forms.ToolBar
        Me.Separator1 = New System.Windows.Forms.ToolBarButton
        Me.Separator3 = New System.Windows.Forms.ToolBarButton
        Me.dsu = New Evriria.Solrorel.Design.Controls.DesignSurface
        Me.SuspendLayout()
        '
        'iml
        '
        Me.iml.ImageStream = CType(resources.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Teal
        Me.iml.Images.SetKeyName(0, "")
        Me.iml.Images.SetKeyName(1, "")
        Me.iml.Images.SetKeyName(2, "")
        Me.iml.Images.SetKeyName(3, "")
        Me.iml.Images.SetKeyName(4, "")
        Me.iml.Images.SetKeyName(5, "")
        Me.iml.Images.SetKeyName(6, "")
        '
        'btnZoomIn
        '
        Me.btnZoomIn.ImageIndex = 1
        Me.btnZoomIn.Name = "btnZoomIn"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.ImageIndex = 2
        Me.btnZoomOut.Name = "btnZoomOut"
        '
        'btnZoomToPage
        '
        Me.btnZoomToPage.ImageIndex = 3
        Me.btnZoomToPage.Name = "btnZoomToPage"
        '
        'btnZoomToObject
        '
        Me.btnZoomToObject.Enabled = False
        Me.btnZoomToObject.ImageIndex = 4
        Me.btnZoomToObject.Name = "btnZoomToObject"
        '
        'btnZoomBack
        '
        Me.btnZoomBack.ImageIndex = 5
        Me.btnZoomBack.Name = "btnZoomBack"
        '
        'btnZoomForward
        '
        Me.btnZoomForward.ImageIndex = 6
        Me.btnZoomForward.Name = "btnZoomForward"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        Me.Separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnZoomToWindow
        '
        Me.btnZoomToWindow.ImageIndex = 0
        Me.btnZoomToWindow.Name = "btnZoomToWindow"
        Me.btnZoomToWindow.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'tbr
        '
        Me.tbr.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.tbr.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbr.AutoSize = False
        Me.tbr.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnZoomToWindow, Me.Separator1, Me.btnZoomIn, Me.btnZoomOut, Me.Separator2, Me.btnZoomToPage, Me.btnZoomToObject, Me.Separator3, Me.btnZoomBack, Me.btnZoomForward})
        Me.tbr.ButtonSize = New System.Drawing.Size(24, 24)
        Me.tbr.Divider = False
        Me.tbr.DropDownArrows = True
        Me.tbr.ImageList = Me.iml
        Me.tbr.Location = New System.Drawing.Point(0, 0)
        Me.tbr.Name = "tbr"
        Me.tbr.ShowToolTips = True
        Me.tbr.Size = New System.Drawing.Size(314, 31)
        Me.tbr.TabIndex = 0
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        Me.Separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'dsu
        '
        Me.dsu.AutoScrollMinSize = New System.Drawing.Size(426, 551)
        Me.dsu.BackColor = System.Drawing.SystemColors.Window
        Me.dsu.BottomMargin = 0
        Me.dsu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dsu.GridColor = System.Drawing.Color.LightBlue
        Me.dsu.GridLineWidth = 1
        Me.dsu.GridSize = 50!
        Me.dsu.LeftMargin = 0
        Me.dsu.Location = New System.Drawing.Point(0, 31)
        Me.dsu.Mode = Evriria.Solrorel.Design.Controls.DesignSurface.SelectionMode.Select
        Me.dsu.MouseFocus = True
        Me.dsu.Name = "dsu"
        Me.dsu.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.dsu.RightMargin = 0
        Me.dsu.SelectedObject = Nothing
        Me.dsu.ShowGrid = True
        Me.dsu.Size = New System.Drawing.Size(314, 175)
        Me.dsu.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 850, 1100)
        Me.dsu.SurfaceVisible = False
        Me.dsu.TabIndex = 1
        Me.dsu.TopMargin = 0
        Me.dsu.Zoom = 0.5!
        '
        'DesignView
        '
        Me.Controls.Add(Me.dsu)
        Me.Controls.Add(Me.tbr)
        Me.Name = "DesignView"
        Me.Size = New System.Drawing.Size(314, 206)
        Me.ResumeLayout(False)

    End Sub

End Class

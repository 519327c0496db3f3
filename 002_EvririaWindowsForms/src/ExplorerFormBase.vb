''' <summary>
''' Explorer window: a tool bar across the top, a tree on the left with a panel beside it, a tab
''' control below them and a status bar at the bottom, with splitters between the tree and the
''' panel and above the tabs. The constructor builds and docks the controls, then calls
''' InitializeToolbar, InitializeTabControl and InitializeStatusBar, which a derived window
''' overrides to fill them. pbr is a progress bar for the derived window to place, usually on the
''' status bar.
''' </summary>
Public Class ExplorerFormBase
    Inherits Form

    Protected WithEvents tbr As ToolBar
    Protected WithEvents tvw As TreeView
    Protected WithEvents splVertical As Splitter
    Protected WithEvents pnl As Panel
    Protected WithEvents splHorizontal As Splitter
    Protected WithEvents tab As TabControl
    Protected WithEvents stb As StatusBar
    Protected WithEvents pbr As ProgressBar
    Protected imlToolbarImages As ImageList

    Public Sub New()
        MyBase.New()

        imlToolbarImages = New ImageList()
        tbr = New ToolBar()
        tbr.ImageList = imlToolbarImages
        tvw = New TreeView()
        tvw.Dock = DockStyle.Left
        splVertical = New Splitter()
        splVertical.Dock = DockStyle.Left
        pnl = New Panel()
        pnl.Dock = DockStyle.Fill
        splHorizontal = New Splitter()
        splHorizontal.Dock = DockStyle.Bottom
        tab = New TabControl()
        tab.Dock = DockStyle.Bottom
        stb = New StatusBar()
        pbr = New ProgressBar()

        ' Docking runs from the last control added to the first, so the tool bar takes the top
        ' and the status bar the bottom before the tabs, the tree and the panel share the rest.
        Me.Controls.AddRange(New Control() {pnl, splVertical, tvw, splHorizontal, tab, stb, tbr})

        InitializeToolbar()
        InitializeTabControl()
        InitializeStatusBar()
    End Sub

    ''' <summary>
    ''' Adds the tool bar's buttons; the tool bar starts empty.
    ''' </summary>
    Protected Overridable Sub InitializeToolbar()
    End Sub

    ''' <summary>
    ''' Adds the tab control's pages; the tab control starts empty.
    ''' </summary>
    Protected Overridable Sub InitializeTabControl()
    End Sub

    ''' <summary>
    ''' Sets up the status bar; it starts with no text and no panels.
    ''' </summary>
    Protected Overridable Sub InitializeStatusBar()
    End Sub

End Class

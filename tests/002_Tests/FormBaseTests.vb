''' <summary>
''' The explorer window and the child forms it shows, as ProjectExplorer builds them.
''' </summary>
Public Class FormBaseTests

    ''' <summary>
    ''' Fills the base form's hooks with one button, one tab page and the progress bar. The counts
    ''' checked below show these overrides have run by the time the window is shown.
    ''' </summary>
    Private Class Explorer
        Inherits ExplorerFormBase
        Public Page As TabPage
        Protected Overrides Sub InitializeToolbar()
            tbr.Buttons.Add("New")
        End Sub
        Protected Overrides Sub InitializeTabControl()
            Page = New TabPage("Plan View")
            tab.TabPages.Add(Page)
        End Sub
        Protected Overrides Sub InitializeStatusBar()
            stb.Controls.Add(pbr)
        End Sub
        Public Function Parts() As Control()
            ' The array follows the layout from top to bottom, and the test refers to the parts by
            ' these indices.
            Return New Control() {tbr, tvw, splVertical, pnl, splHorizontal, tab, stb}
        End Function
        Public ReadOnly Property Panel() As Panel
            Get
                Return pnl
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ExplorerLaysOutItsPartsAndChildFormsShowInsideTheirHost()
        Dim window As New Explorer With {.ClientSize = New Size(544, 372)}
        window.Show()
        Dim parts As Control() = window.Parts()
        Dim bar As ToolBar = CType(parts(0), ToolBar)
        Assert.Equal(1, bar.Buttons.Count)
        Assert.Equal(1, CType(parts(5), TabControl).TabCount)
        Assert.Equal(1, parts(6).Controls.Count)
        ' Tool bar on top; tree, splitter and panel side by side; then splitter, tabs, status bar.
        Assert.Equal(0, bar.Top)
        Assert.Equal(bar.Bottom, parts(1).Top)
        Assert.Equal(parts(1).Right, parts(2).Left)
        Assert.Equal(parts(2).Right, parts(3).Left)
        Assert.Equal(window.ClientSize.Width, parts(3).Right)
        Assert.Equal(parts(3).Bottom, parts(4).Top)
        Assert.Equal(parts(4).Bottom, parts(5).Top)
        Assert.Equal(parts(5).Bottom, parts(6).Top)
        Assert.Equal(window.ClientSize.Height, parts(6).Bottom)

        ' Show(host) puts the child inside the given control and sizes it to that control's client
        ' area. Showing it in a second host moves it there and leaves the first host empty.
        Dim child As New ChildFormBase()
        child.Show(window.Page)
        Assert.Same(window.Page, child.Parent)
        Assert.True(child.Visible)
        Assert.Equal(window.Page.ClientSize, child.Size)
        child.Show(window.Panel)
        Assert.Same(window.Panel, child.Parent)
        Assert.Empty(window.Page.Controls)
        window.Close()
    End Sub

End Class

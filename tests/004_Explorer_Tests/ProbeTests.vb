Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        If Not InOwnProcess(GetType(ProbeTests)) Then Return
        Console.WriteLine("StartupPath=" & Application.StartupPath)
        Console.WriteLine("Process=" & Process.GetCurrentProcess().ProcessName)
        Dim explorer As ProjectExplorer = ExplorerWindow.Open()
        Console.WriteLine("built " & explorer.Text)
        WhenShown(Of WizardContainer)(Sub(w)
                                          Console.WriteLine("wizard " & w.Text)
                                          Press(w, "btnCancel")
                                      End Sub)
        Console.WriteLine("new " & Command(explorer, "NewProject").ToString())
        Assert.True(False, "show output")
    End Sub
End Class

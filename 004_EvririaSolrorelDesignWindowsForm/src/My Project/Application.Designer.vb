Namespace My

  ''' <summary>
  ''' The start of the program: the Visual Basic application framework (MyType WindowsForms)
  ''' opens ProjectExplorer as the main window and ends the program when it closes.
  ''' </summary>
  Partial Friend Class MyApplication

    Protected Overrides Sub OnCreateMainForm()
      Me.MainForm = Global.Evriria.Solrorel.Design.Windows.Forms.ProjectExplorer
    End Sub

  End Class

End Namespace

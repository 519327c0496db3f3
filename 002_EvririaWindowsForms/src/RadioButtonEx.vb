''' <summary>
''' A RadioButton that asks before a click checks it: BeforeCheckChanged is raised first, and a
''' handler that sets Cancel leaves this button and the rest of its group as they were.
''' </summary>
Public Class RadioButtonEx
    Inherits RadioButton

    Public Event BeforeCheckChanged As CheckChangedEventHandler

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If Not Checked Then
            Dim args As New CheckChangedEventArgs()
            RaiseEvent BeforeCheckChanged(Me, args)
            If args.Cancel Then Exit Sub
        End If
        MyBase.OnClick(e)
    End Sub

End Class

''' <summary>
''' A form that is shown inside a host control, such as a tab page or a panel, rather than as a
''' window of its own. Show(host) moves it into the host without a border, filling it and in front
''' of the host's other controls; showing it in another host moves it there.
''' </summary>
Public Class ChildFormBase
    Inherits Form

    Public Overloads Sub Show(ByVal host As Control)
        Me.TopLevel = False
        Me.FormBorderStyle = FormBorderStyle.None
        Me.Dock = DockStyle.Fill
        Me.Parent = host
        Me.BringToFront()
        MyBase.Show()
    End Sub

End Class

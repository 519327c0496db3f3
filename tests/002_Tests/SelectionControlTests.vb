Imports System.Runtime.InteropServices

''' <summary>
''' The radio button and list view that ask before they change, clicked as a user clicks them.
''' </summary>
Public Class SelectionControlTests

    ''' <summary>
    ''' libX11 and libXtst are loaded through P/Invoke to inject real pointer events, so the list
    ''' view handles a click as it would from a user.
    ''' </summary>
    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeMotionEvent(ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As UInteger) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeButtonEvent(ByVal display As IntPtr, ByVal button As UInteger, ByVal press As Boolean, ByVal delay As UInteger) As Integer
    End Function

    ''' <summary>
    ''' Presses and releases the left button over a point of the control through the X server,
    ''' then lets the form handle what follows.
    ''' </summary>
    Private Shared Sub ClickAt(ByVal control As Control, ByVal point As Point)
        Dim screenPoint As Point = control.PointToScreen(point)
        ' A null name opens the display named by the DISPLAY environment variable.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Screen -1 means the current screen. Button 1 is the left button, pressed and then
        ' released.
        XTestFakeMotionEvent(display, -1, screenPoint.X, screenPoint.Y, 0)
        XTestFakeButtonEvent(display, 1, True, 0)
        XTestFakeButtonEvent(display, 1, False, 0)
        ' Closing the display flushes the queued fake events to the server.
        XCloseDisplay(display)
        ' Twenty pauses of 20 ms, about 400 ms, give the server time to deliver the events and the
        ' form time to handle them.
        For i As Integer = 1 To 20
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Next
    End Sub

    <Fact>
    Public Sub BeforeChangeEventsCanCancelTheChange()
        ' Placed at the screen origin so the points clicked through X land on the form.
        Dim form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(400, 300)}
        Dim newProject As New RadioButtonEx With {.Text = "New", .Checked = True, .Bounds = New Rectangle(5, 5, 90, 20)}
        Dim existing As New RadioButtonEx With {.Text = "Existing", .Bounds = New Rectangle(100, 5, 90, 20)}
        Dim files As New ListViewEx With {.View = View.List, .MultiSelect = False, .Bounds = New Rectangle(5, 40, 300, 200)}
        files.Items.AddRange(New ListViewItem() {New ListViewItem("More Projects..."), New ListViewItem("a.xml"), New ListViewItem("b.xml")})
        form.Controls.AddRange(New Control() {newProject, existing, files})
        form.Show()
        Application.DoEvents()

        Dim refuse As Boolean = True
        ' The handler takes its arguments ByRef and reads the captured refuse flag, so one handler
        ' can first refuse and then allow.
        AddHandler existing.BeforeCheckChanged, Sub(sender As Object, ByRef e As CheckChangedEventArgs) e.Cancel = refuse
        existing.PerformClick()
        Assert.True(newProject.Checked)
        Assert.False(existing.Checked)
        refuse = False
        existing.PerformClick()
        Assert.False(newProject.Checked)
        Assert.True(existing.Checked)

        ' Item 1 is selected before any handler is attached, so this setup records nothing.
        files.Items(1).Selected = True
        Dim asked As SelectedIndexChangingEventArgs = Nothing
        Dim reported As New List(Of Integer)
        AddHandler files.BeforeSelectedIndexChange, Sub(sender As Object, ByRef e As SelectedIndexChangingEventArgs)
                                                        asked = e
                                                        ' Only a move to index 2 is refused; the event
                                                        ' arguments are kept for the checks below.
                                                        e.Cancel = (e.NextIndex = 2)
                                                    End Sub
        AddHandler files.SelectedIndexChanged, Sub(sender, e) reported.Add(files.SelectedIndices.Count)
        Dim b As Rectangle = files.Items(2).Bounds
        ' Clicks 5 px into the middle of item 2's row.
        ClickAt(files, New Point(b.X + 5, b.Y + b.Height \ 2))
        Assert.Equal(1, asked.SelectedIndex)
        Assert.Equal(2, asked.NextIndex)
        Assert.True(files.Items(1).Selected)
        Assert.False(files.Items(2).Selected)
        ' A refused change leaves the selection as it was and raises no SelectedIndexChanged.
        Assert.Empty(reported)

        Dim a As Rectangle = files.Items(0).Bounds
        ' Item 0 is allowed. asked now holds the new request, and the change is reported.
        ClickAt(files, New Point(a.X + 5, a.Y + a.Height \ 2))
        Assert.Equal(0, asked.NextIndex)
        Assert.True(files.Items(0).Selected)
        Assert.NotEmpty(reported)
        form.Close()
    End Sub

End Class

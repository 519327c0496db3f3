''' <summary>
''' The controls that draw for themselves, drawn on bitmaps.
''' </summary>
Public Class PaintingTests

    <Fact>
    Public Sub RulerDrawsItsScaleAndReportsTheTrackerPosition()
        ' The form is placed at the screen origin so that the ruler points later given to
        ' Cursor.Position fall on the screen.
        Dim form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(500, 200)}
        Dim ruler As New Ruler With {.Bounds = New Rectangle(0, 0, 400, 30)}
        form.Controls.Add(ruler)
        form.Show()
        Application.DoEvents()

        ' Centimetres at zoom 1 are 38 pixels apart, split into tenths.
        Dim picture As New Bitmap(400, 30)
        ruler.DrawToBitmap(picture, New Rectangle(0, 0, 400, 30))
        ' A black tick at x 38 is the first centimetre. At x 42 the pixel is red near the top but
        ' not further down.
        Assert.Equal(Color.Black.ToArgb(), picture.GetPixel(38, 10).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(42, 5).ToArgb())
        Assert.NotEqual(Color.Red.ToArgb(), picture.GetPixel(42, 15).ToArgb())

        Dim positions As New List(Of Single)
        AddHandler ruler.TrackerMove, Sub(sender, e) positions.Add(e.TrackerPosition)
        ' &H200 is WM_MOUSEMOVE, and its parameters are zero, so the 95 reported comes from
        ' Cursor.Position. The second move is at y 50, below the 30-pixel ruler, and reports
        ' nothing, which leaves one position.
        Cursor.Position = ruler.PointToScreen(New Point(95, 10))
        ruler.PreFilterMessage(Message.Create(ruler.Handle, &H200, IntPtr.Zero, IntPtr.Zero))
        Cursor.Position = ruler.PointToScreen(New Point(95, 50))
        ruler.PreFilterMessage(Message.Create(ruler.Handle, &H200, IntPtr.Zero, IntPtr.Zero))
        Assert.Equal({95.0F}, positions)
        form.Close()
    End Sub

    <Fact>
    Public Sub ThemeControlPaintPaintsItsPartsWithoutATheme()
        ' Without theme data each part falls back to the classic look.
        Dim owner As New Control()
        Dim picture As New Bitmap(100, 60)
        Dim classic As New Bitmap(100, 60)
        Dim rect As New Rectangle(0, 0, 100, 20)
        Using g As Graphics = Graphics.FromImage(picture)
            ThemeControlPaint.DrawEdit(owner, g, rect, ThemeEditState.ETS_FOCUSED, "", rect)
            ThemeControlPaint.DrawButton(owner, g, New Rectangle(0, 20, 100, 20), ThemeButtonState.PBS_PRESSED, rect)
            ThemeControlPaint.DrawScrollButton(owner, g, New Rectangle(0, 40, 20, 20), ScrollButton.Down, ButtonState.Normal, rect)
        End Using
        Using g As Graphics = Graphics.FromImage(classic)
            ControlPaint.DrawButton(g, New Rectangle(0, 20, 100, 20), ButtonState.Pushed)
            ControlPaint.DrawScrollButton(g, New Rectangle(0, 40, 20, 20), ScrollButton.Down, ButtonState.Normal)
        End Using
        ' The focused edit box has a WindowFrame border, a Window-coloured inside and Highlight in
        ' the middle.
        Assert.Equal(SystemColors.WindowFrame.ToArgb(), picture.GetPixel(0, 0).ToArgb())
        Assert.Equal(SystemColors.Window.ToArgb(), picture.GetPixel(1, 1).ToArgb())
        Assert.Equal(SystemColors.Highlight.ToArgb(), picture.GetPixel(50, 10).ToArgb())
        ' Below the edit box, PBS_PRESSED must draw exactly as ButtonState.Pushed, and the scroll
        ' button exactly as ControlPaint draws it.
        For y As Integer = 20 To 59
            For x As Integer = 0 To 99
                Assert.Equal(classic.GetPixel(x, y), picture.GetPixel(x, y))
            Next
        Next
    End Sub

End Class

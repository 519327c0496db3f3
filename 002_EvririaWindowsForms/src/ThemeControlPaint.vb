Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the uxtheme, GDI and user32 calls needed to paint edit fields, push buttons and scroll
''' arrows in the current visual style. Each public Draw method first calls DrawTheme. When that
''' returns False because no theme data could be opened, the method paints a classic look with
''' ControlPaint or GDI+ instead.
''' </summary>
Public Module ThemeControlPaint
    Public Const S_OK As Integer = 0
    Public Const HWND_DESKTOP As Integer = 0
    Public Const BKMODE_TRANSPARENT As Integer = 1
    Public Const BKMODE_OPAQUE As Integer = 2

    ''' <summary>
    ''' THEMESIZE values for the iSize argument of GetThemePartSize: the smallest, true and drawn
    ''' size of a part.
    ''' </summary>
    Public Const TS_MIN As Integer = 0
    Public Const TS_TRUE As Integer = 1
    Public Const TS_DRAW As Integer = 2


    ''' <summary>
    ''' Class names passed to OpenThemeData. Each one selects the set of theme data that the part
    ''' and state ids below refer to.
    ''' </summary>
    Public Const UXTHEMEBUTTONCLASS As String = "Button"
    Public Const UXTHEMETOOLBARCLASS As String = "Toolbar"
    Public Const UXTHEMESCROLLBARCLASS As String = "Scrollbar"
    Public Const UXTHEMEEDITCLASS As String = "Edit"
    Public Const TP_BUTTON As Integer = 1
    Public Const BP_PUSHBUTTON As Integer = 1
    Public Const SBP_ARROWBTN As Integer = 1
    Public Const EP_EDITTEXT As Integer = 1
    ''' <summary>
    ''' Generic theme state ids, numbered 1 to 6.
    ''' </summary>
    Public Const TS_NORMAL As Integer = 1
    Public Const TS_HOT As Integer = 2
    Public Const TS_PRESSED As Integer = 3
    Public Const TS_DISABLED As Integer = 4
    Public Const TS_CHECKED As Integer = 5
    Public Const TS_HOTCHECKED As Integer = 6

    Public Const PBS_DISABLED As Integer = 4

    '  DrawText() Format Flags
    Public Const DT_TOP As Integer = &H0
    Public Const DT_LEFT As Integer = &H0
    Public Const DT_CENTER As Integer = &H1
    Public Const DT_RIGHT As Integer = &H2
    Public Const DT_VCENTER As Integer = &H4
    Public Const DT_BOTTOM As Integer = &H8
    Public Const DT_WORDBREAK As Integer = &H10
    Public Const DT_SINGLELINE As Integer = &H20
    Public Const DT_EXPANDTABS As Integer = &H40
    Public Const DT_TABSTOP As Integer = &H80
    Public Const DT_NOCLIP As Integer = &H100
    Public Const DT_EXTERNALLEADING As Integer = &H200
    Public Const DT_CALCRECT As Integer = &H400
    Public Const DT_NOPREFIX As Integer = &H800
    Public Const DT_INTERNAL As Integer = &H1000
    Public Const DT_EDITCONTROL As Integer = &H2000
    Public Const DT_PATH_ELLIPSIS As Integer = &H4000
    Public Const DT_END_ELLIPSIS As Integer = &H8000
    Public Const DT_MODIFYSTRING As Integer = &H10000
    Public Const DT_RTLREADING As Integer = &H20000
    Public Const DT_WORD_ELLIPSIS As Integer = &H40000
    Public Const DT_NOFULLWIDTHCHARBREAK As Integer = &H80000
    Public Const DT_HIDEPREFIX As Integer = &H100000
    Public Const DT_PREFIXONLY As Integer = &H200000

    ''' <summary>
    ''' Flag for the dwTextFlags2 argument of DrawThemeText, which draws the text greyed.
    ''' </summary>
    Public Const DTT_GRAYED As Integer = &H1
    ''' <summary>
    ''' Returns the object that was selected into the device context before, which is how DrawTheme
    ''' keeps the earlier font handle.
    ''' </summary>
    <DllImport("gdi32")> Public Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32")> Public Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
    End Function
    <DllImport("gdi32")> Public Function SetBkMode(ByVal hdc As IntPtr, ByVal iBKMode As Integer) As Integer
    End Function
    <DllImport("gdi32")> Public Function SetTextColor(ByVal hdc As IntPtr, ByVal crColor As Integer) As Integer
    End Function
    <DllImport("gdi32")> Public Function GetTextColor(ByVal hdc As IntPtr) As Integer
    End Function
    <DllImport("user32")> Public Function GetSysColor(ByVal index As Integer) As Integer
    End Function
    ''' <summary>
    ''' RECT arguments are passed ByRef so the native side receives a pointer to the structure, as
    ''' the Win32 signatures expect.
    ''' </summary>
    <DllImport("user32")> Public Function FillRect(ByVal hdc As IntPtr, ByRef lprc As RECT, _
                    ByVal hbrush As IntPtr) As Integer
    End Function
    <DllImport("user32")> Public Function DrawText(ByVal hdc As IntPtr, ByVal pszText As String, ByVal iCharCount As Integer, _
            ByRef pRect As RECT, ByVal uformat As Integer) As Integer
    End Function
    ''' <summary>
    ''' Returns a zero handle when the window's theme has no data for the class list, for example
    ''' when visual styles are off. DrawTheme treats zero as the signal to fall back and closes
    ''' every nonzero handle with CloseThemeData.
    ''' </summary>
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function OpenThemeData(ByVal hWnd As IntPtr, _
            ByVal pszClassList As String) As IntPtr
    End Function


    ''' <summary>
    ''' Mirrors the Win32 RECT layout field for field, with right and bottom as exclusive edges like
    ''' Rectangle.Right and Bottom. A VB Structure is laid out sequentially, so it marshals as is.
    ''' For example, left 0, top 0, right 10, bottom 5 prints as (0,0)-(10,5).
    ''' </summary>
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
        Public Overrides Function ToString() As String
            Return String.Format("({0},{1})-({2},{3})", left, top, right, bottom)
        End Function
    End Structure
    ''' <summary>
    ''' Mirrors the Win32 SIZE structure that GetThemePartSize fills. For example, cx 16 and cy 8
    ''' print as 16 x 8.
    ''' </summary>
    Public Structure SIZEAPI
        Public cx As Integer
        Public cy As Integer
        Public Overrides Function ToString() As String
            Return String.Format("{0} x {1}", cx, cy)
        End Function
    End Structure
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function CloseThemeData(ByVal hTheme As IntPtr) As Integer
    End Function
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function DrawThemeBackground(ByVal hTheme As IntPtr, _
            ByVal hDC As IntPtr, ByVal iPartId As Integer, _
            ByVal iStateId As Integer, ByRef pRect As RECT, _
            ByRef pClipRect As RECT) As Integer
    End Function
    ' Must be Unicode on all non-US OS's
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function DrawThemeParentBackground(ByVal hTheme As IntPtr, _
     ByVal hDC As IntPtr, ByRef prc As RECT) As Integer
    End Function
    ''' <summary>
    ''' Fills pContentRect with the area inside the part's borders for the given bounding rectangle.
    ''' </summary>
    <DllImport("uxtheme.dll", _
              CharSet:=CharSet.Unicode)> _
    Public Function GetThemeBackgroundContentRect(ByVal hTheme As IntPtr, _
            ByVal hDC As IntPtr, ByVal iPartId As Integer, _
            ByVal iStateId As Integer, ByRef pBoundingRect As RECT, _
            ByRef pContentRect As RECT) As Integer
    End Function
    ''' <summary>
    ''' A character count of -1 tells the API to measure the string up to its terminator.
    ''' </summary>
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function DrawThemeText(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, _
            ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal pszText As String, _
            ByVal iCharCount As Integer, ByVal dwTextFlag As Integer, _
            ByVal dwTextFlags2 As Integer, ByRef pRect As RECT) As Integer
    End Function
    <DllImport("uxtheme.dll", _
               CharSet:=CharSet.Unicode)> _
    Public Function DrawThemeIcon(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, _
            ByVal iPartId As Integer, ByVal iStateId As Integer, ByRef pRect As RECT, _
            ByVal hIml As IntPtr, ByVal iImageIndex As Integer) As Integer
    End Function
    ''' <summary>
    ''' iSize takes one of the TS_ values above, and the size comes back in pSz.
    ''' </summary>
    <DllImport("uxtheme.dll", _
               CharSet:=CharSet.Unicode)> _
    Public Function GetThemePartSize(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, _
            ByVal iPartId As Integer, ByVal iStateId As Integer, _
            ByRef pRect As RECT, ByVal iSize As Integer, ByRef pSz As SIZEAPI) As Integer
    End Function
    <DllImport("uxtheme.dll", _
               CharSet:=CharSet.Unicode)> _
    Public Function GetThemeTextExtent(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, _
            ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal pszText As String, _
            ByVal iCharCount As Integer, ByVal dwTextFlags As Integer, _
            ByRef pBoundingRect As RECT, ByRef pExtentRect As RECT) As Integer
    End Function
    <DllImport("uxtheme.dll", _
             CharSet:=CharSet.Unicode)> _
    Public Function DrawThemeEdge(ByVal hTheme As IntPtr, ByVal hDC As IntPtr, _
            ByVal iPartId As Integer, ByVal iStateId As Integer, _
            ByRef pDestRect As RECT, ByVal uEdge As Integer, _
            ByVal uFlags As Integer, ByRef pContentRect As RECT) As Integer
    End Function
    <DllImport("uxtheme.dll", _
        CharSet:=CharSet.Unicode)> _
    Public Function GetThemeSysColorBrush(ByVal hteme As IntPtr, _
                                          ByVal iColorId As Integer) As IntPtr
    End Function


    ''' <summary>
    ''' Paints an edit field. Without a theme, it fills rect with the window colour and draws the
    ''' text one of two ways. Focused text sits on a highlight band inside contentRect in the
    ''' highlight text colour; otherwise the text is black. The method then outlines rect in the
    ''' window frame colour.
    ''' </summary>
    Public Sub DrawEdit(ByVal parentControl As Control, ByVal gfx As Graphics, ByVal rect As Rectangle, ByVal state As ThemeEditState, ByVal text As String, ByVal contentRect As Rectangle)
        Dim result As Boolean

        result = DrawTheme(parentControl, gfx, rect, UXTHEMEEDITCLASS, TP_BUTTON, state, True, text, contentRect)
        If result = False Then
            ' For example, contentRect (0,0,100,20) shrinks to (2,2,96,16), and in the unfocused
            ' branch it then grows to (1,1,97,17). In both branches the text starts 4 pixels below
            ' that rectangle's top.
            contentRect.Height = contentRect.Height - 4
            contentRect.Width = contentRect.Width - 4
            contentRect.X = contentRect.X + 2
            contentRect.Y = contentRect.Y + 2

            gfx.FillRectangle(New SolidBrush(Color.FromKnownColor(KnownColor.Window)), rect)
            If state = ThemeEditState.ETS_FOCUSED Then
                gfx.FillRectangle(New SolidBrush(Color.FromKnownColor(KnownColor.Highlight)), contentRect)
                gfx.DrawString(text, parentControl.Font, New SolidBrush(Color.FromKnownColor(KnownColor.HighlightText)), New RectangleF(contentRect.X, contentRect.Y + 4, contentRect.Width, contentRect.Height))
            Else
                contentRect.Height = contentRect.Height + 1
                contentRect.Width = contentRect.Width + 1
                contentRect.X = contentRect.X - 1
                contentRect.Y = contentRect.Y - 1

                gfx.DrawString(text, parentControl.Font, Brushes.Black, New RectangleF(contentRect.X, contentRect.Y + 4, contentRect.Width, contentRect.Height))
            End If
            ControlPaint.DrawBorder(gfx, rect, Color.FromKnownColor(KnownColor.WindowFrame), ButtonBorderStyle.Solid)
        End If
    End Sub

    ''' <summary>
    ''' Without a theme, PBS_DEFAULTED and PBS_DISABLED map to ButtonState.Inactive, PBS_HOT to
    ''' Checked, PBS_NORMAL to Normal and PBS_PRESSED to Pushed for ControlPaint.DrawButton. An
    ''' unlisted state leaves result2 at zero, which is ButtonState.Normal.
    ''' </summary>
    Public Sub DrawButton(ByVal parentControl As Control, ByVal gfx As Graphics, ByVal rect As Rectangle, ByVal state As ThemeButtonState, ByVal contentRect As Rectangle)
        Dim result As Boolean
        Dim result2 As ButtonState
        result = DrawTheme(parentControl, gfx, rect, UXTHEMEBUTTONCLASS, TP_BUTTON, state, False, "", contentRect)
        If result = False Then
            Select Case state
                Case ThemeButtonState.PBS_DEFAULTED
                    result2 = ButtonState.Inactive

                Case ThemeButtonState.PBS_DISABLED
                    result2 = ButtonState.Inactive

                Case ThemeButtonState.PBS_HOT
                    result2 = ButtonState.Checked

                Case ThemeButtonState.PBS_NORMAL
                    result2 = ButtonState.Normal

                Case ThemeButtonState.PBS_PRESSED
                    result2 = ButtonState.Pushed

            End Select
            ControlPaint.DrawButton(gfx, rect, result2)
        End If
    End Sub

    ''' <summary>
    ''' Picks a themed arrow state for each button in the Normal or Pushed state. Any other state,
    ''' and a failed theme, takes the classic fallback, which passes button and state unchanged to
    ''' ControlPaint.DrawScrollButton.
    ''' </summary>
    Public Sub DrawScrollButton(ByVal parentControl As Control, ByVal gfx As Graphics, ByVal rect As Rectangle, ByVal button As ScrollButton, ByVal state As ButtonState, ByVal contentRect As Rectangle)
        Dim st As ThemeScrollButton
        Select Case button
            Case ScrollButton.Down
                If state = ButtonState.Normal Then
                    st = ThemeScrollButton.ABS_DOWNNORMAL
                End If
                If state = ButtonState.Pushed Then
                    st = ThemeScrollButton.ABS_DOWNPRESSED
                End If

            Case ScrollButton.Left
                If state = ButtonState.Normal Then
                    st = ThemeScrollButton.ABS_LEFTNORMAL
                End If
                If state = ButtonState.Pushed Then
                    st = ThemeScrollButton.ABS_LEFTPRESSED
                End If

            Case ScrollButton.Right
                If state = ButtonState.Normal Then
                    st = ThemeScrollButton.ABS_RIGHTNORMAL
                End If
                If state = ButtonState.Pushed Then
                    st = ThemeScrollButton.ABS_RIGHTPRESSED
                End If

            Case ScrollButton.Up
                If state = ButtonState.Normal Then
                    st = ThemeScrollButton.ABS_UPNORMAL
                End If
                If state = ButtonState.Pushed Then
                    st = ThemeScrollButton.ABS_UPPRESSED
                End If
        End Select

        Dim result As Boolean
        ' bDrawText is False, so only the arrow background is painted.
        If st <> 0 Then result = DrawTheme(parentControl, gfx, rect, UXTHEMESCROLLBARCLASS, SBP_ARROWBTN, st, False, "", contentRect)
        If result = False Then
            ControlPaint.DrawScrollButton(gfx, rect, button, state)
        End If
    End Sub

    ''' <summary>
    ''' Opens theme data for ThemeClass and paints the part background into bounds. When bDrawText
    ''' is set, it also draws text inside contentRect. It returns True whenever a theme handle was
    ''' obtained, whatever the individual API calls return, and returns False with nothing drawn
    ''' otherwise.
    ''' </summary>
    Private Function DrawTheme(ByVal parentControl As Control, ByVal gfx As Graphics, ByVal bounds As Rectangle, ByVal ThemeClass As String, ByVal partid As Integer, ByVal stateid As Integer, ByVal bDrawText As Boolean, ByVal text As String, ByVal contentRect As Rectangle) As Boolean
        Dim res As Integer
        Dim hTheme As IntPtr
        hTheme = OpenThemeData(parentControl.Handle, ThemeClass)
        If hTheme <> IntPtr.Zero Then
            Dim hDC As IntPtr
            ' GetHdc locks the Graphics for native drawing. It must be handed back with ReleaseHdc
            ' before the Graphics is used again, so all native drawing stays between the two
            ' calls.
            hDC = gfx.GetHdc
            Dim rt As RECT
            Dim RectNeeded As RECT
            rt = New RECT()
            ' Rectangle and RECT both treat right and bottom as exclusive, so the edges copy
            ' across unchanged.
            With rt
                .left = bounds.Left
                .right = bounds.Right
                .bottom = bounds.Bottom
                .top = bounds.Top
            End With
            RectNeeded = New RECT()
            ' The six-argument overload is chosen by argument count. Passing rt as both the target
            ' and the clip rectangle keeps the painting inside bounds.
            res = DrawThemeBackground(hTheme, hDC, partid, stateid, rt, rt)
            res = GetThemeBackgroundContentRect(hTheme, hDC, partid, stateid, rt, RectNeeded)
            If bDrawText Then
                ' Selecting the control's font into the DC makes DrawText and DrawThemeText use
                ' it. ToHfont creates a new GDI font handle on each call.
                Dim hFont As IntPtr = parentControl.Font.ToHfont
                Dim oldFont As IntPtr = SelectObject(hDC, hFont)
                ' The highlight fill uses a 2-pixel inset and the text a 3-pixel inset, so the
                ' text sits one pixel inside the highlighted band.
                RectNeeded.left = contentRect.Left + 2
                RectNeeded.top = contentRect.Top + 2
                RectNeeded.right = contentRect.Right - 2
                RectNeeded.bottom = contentRect.Bottom - 2

                ' Only the focused edit-text state gets the highlight band. Other states and
                ' classes draw their text through the theme.
                If ((stateid = ThemeEditState.ETS_FOCUSED) And (partid = EP_EDITTEXT) And (ThemeClass = UXTHEMEEDITCLASS)) Then
                    Dim col As IntPtr = GetThemeSysColorBrush(hTheme, Drawing.KnownColor.Highlight)
                    FillRect(hDC, RectNeeded, col)
                    DeleteObject(col)
                End If

                RectNeeded.left = contentRect.Left + 3
                RectNeeded.top = contentRect.Top + 3
                RectNeeded.right = contentRect.Right - 3
                RectNeeded.bottom = contentRect.Bottom - 3

                If ((stateid = ThemeEditState.ETS_FOCUSED) And (partid = EP_EDITTEXT) And (ThemeClass = UXTHEMEEDITCLASS)) Then
                    ' Transparent background mode keeps DrawText from painting its own background
                    ' over the highlight band.
                    SetBkMode(hDC, BKMODE_TRANSPARENT)
                    SetTextColor(hDC, GetSysColor(Drawing.KnownColor.HighlightText))
                    ' DT_VCENTER takes effect only together with DT_SINGLELINE, which keeps the
                    ' text on one vertically centred line.
                    DrawText(hDC, text, -1, RectNeeded, DT_LEFT Or DT_VCENTER Or DT_WORDBREAK Or DT_SINGLELINE)
                Else
                    res = DrawThemeText(hTheme, hDC, partid, stateid, _
                    text, -1, DT_LEFT Or DT_VCENTER Or DT_WORDBREAK Or DT_SINGLELINE, 0, RectNeeded)
                End If

                SelectObject(hDC, oldFont)
                DeleteObject(hFont)
            End If
            gfx.ReleaseHdc(hDC)
            res = CloseThemeData(hTheme)
            DrawTheme = True
        Else
            DrawTheme = False
        End If
    End Function
End Module

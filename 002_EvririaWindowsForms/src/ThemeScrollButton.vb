''' <summary>
''' uxtheme state ids of the scroll bar arrow part (ARROWBTNSTATES), normal and pressed, for each arrow.
''' </summary>
Public Enum ThemeScrollButton
    ABS_UPNORMAL = 1
    ABS_UPPRESSED = 3
    ABS_DOWNNORMAL = 5
    ABS_DOWNPRESSED = 7
    ABS_LEFTNORMAL = 9
    ABS_LEFTPRESSED = 11
    ABS_RIGHTNORMAL = 13
    ABS_RIGHTPRESSED = 15
End Enum

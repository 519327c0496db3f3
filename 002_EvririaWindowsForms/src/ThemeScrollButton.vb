''' <summary>
''' uxtheme state ids of the scroll bar arrow part (ARROWBTNSTATES) for the down and left arrows.
''' </summary>
Public Enum ThemeScrollButton
    ABS_DOWNNORMAL = 5
    ABS_DOWNPRESSED = 7
    ABS_LEFTNORMAL = 9
    ABS_LEFTPRESSED = 11
End Enum

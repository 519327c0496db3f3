''' <summary>
''' uxtheme state ids of the push-button part (PUSHBUTTONSTATES).
''' </summary>
Public Enum ThemeButtonState
    PBS_NORMAL = 1
    PBS_HOT = 2
    PBS_PRESSED = 3
    PBS_DISABLED = 4
    PBS_DEFAULTED = 5
End Enum

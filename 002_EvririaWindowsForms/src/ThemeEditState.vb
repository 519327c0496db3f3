''' <summary>
''' uxtheme state ids of the edit-text part (EDITTEXTSTATES).
''' </summary>
Public Enum ThemeEditState
    ETS_NORMAL = 1
    ETS_FOCUSED = 5
End Enum

''' <summary>
''' Two values in declared order: horizontal is 0 and vertical is 1.
''' </summary>
Public Enum NumberOrientation
    NumberOrientationHorizontal
    NumberOrientationVertical
End Enum

''' <summary>
''' Nine positions on a three-by-three grid, numbered 0 to 8 row by row from the top left.
''' </summary>
Public Enum NumberPosition
    NumberPositionTopLeft
    NumberPositionTopCentre
    NumberPositionTopRight
    NumberPositionMiddleLeft
    NumberPositionMiddleCentre
    NumberPositionMiddleRight
    NumberPositionBottomLeft
    NumberPositionBottomCentre
    NumberPositionBottomRight
End Enum

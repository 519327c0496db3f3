''' <summary>
''' Values run from 0 to 2 in declared order, and the same names serve horizontal and vertical
''' layouts.
''' </summary>
Public Enum IncrementPosition
    IncrementPositionTopOrLeft
    IncrementPositionMiddle
    IncrementPositionBottomOrRight
End Enum

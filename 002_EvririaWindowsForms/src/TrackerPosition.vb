''' <summary>
''' Where the tracker line sits across the ruler; the same names serve horizontal and vertical
''' rulers.
''' </summary>
Public Enum TrackerPosition
    TrackerPositionTopOrLeft
    TrackerPositionMiddle
    TrackerPositionRightOrBottom
End Enum

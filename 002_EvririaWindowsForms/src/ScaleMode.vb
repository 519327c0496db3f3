''' <summary>
''' Five values numbered 0 to 4 in declared order, with ScaleModeCustom last.
''' </summary>
Public Enum ScaleMode
    ScaleModePoints
    ScaleModePixels
    ScaleModeInches
    ScaleModeCentimetres
    ScaleModeCustom
End Enum

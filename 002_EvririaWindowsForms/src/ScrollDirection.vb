''' <summary>
''' Four values numbered 0 to 3 in the order up, down, left, right.
''' </summary>
Public Enum ScrollDirection
    ScrollDirectionUp
    ScrollDirectionDown
    ScrollDirectionLeft
    ScrollDirectionRight
End Enum

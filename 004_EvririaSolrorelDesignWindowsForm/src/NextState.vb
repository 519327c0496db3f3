''' <summary>
''' What a wizard's forward button does for the page shown: move to the next page, or finish.
''' </summary>
Public Enum NextState
    NextButton
    FinishButton
End Enum

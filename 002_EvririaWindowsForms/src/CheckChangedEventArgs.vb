''' <summary>
''' Raised before a check change; setting Cancel keeps the current state.
''' </summary>
Public Class CheckChangedEventArgs
    Inherits System.ComponentModel.CancelEventArgs
End Class

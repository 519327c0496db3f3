''' <summary>
''' Event data for a Tab key press; it carries nothing beyond the event itself.
''' </summary>
Public Class TabPressedEventArgs
    Inherits EventArgs
End Class

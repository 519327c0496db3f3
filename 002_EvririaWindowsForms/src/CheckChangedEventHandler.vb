''' <summary>
''' e is passed ByRef, so a handler can replace the arguments object the caller sees.
''' </summary>
Public Delegate Sub CheckChangedEventHandler(ByVal sender As Object, ByRef e As CheckChangedEventArgs)

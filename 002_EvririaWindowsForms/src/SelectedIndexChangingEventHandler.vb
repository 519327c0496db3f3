''' <summary>
''' e is passed ByRef, so a handler can replace the arguments object the caller sees.
''' </summary>
Public Delegate Sub SelectedIndexChangingEventHandler(ByVal sender As Object, ByRef e As SelectedIndexChangingEventArgs)

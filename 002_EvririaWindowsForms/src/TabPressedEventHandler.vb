''' <summary>
''' A handler signature taking the sender and a TabPressedEventArgs passed by value.
''' </summary>
Public Delegate Sub TabPressedEventHandler(ByVal sender As Object, ByVal e As TabPressedEventArgs)

''' <summary>
''' A handler signature taking the sender and a DataGridColumnCommittedEventArgs passed by value.
''' </summary>
Public Delegate Sub DataGridColumnCommittedEventHandler(ByVal sender As Object, ByVal e As DataGridColumnCommittedEventArgs)

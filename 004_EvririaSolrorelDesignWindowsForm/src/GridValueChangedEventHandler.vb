''' <summary>
''' Handler of a grid's GridValueChanged event.
''' </summary>
Public Delegate Sub GridValueChangedEventHandler(ByVal sender As Object, ByVal e As GridValueChangedEventArgs)

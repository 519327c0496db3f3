''' <summary>
''' A ListView that asks before a mouse press moves its selection. Pressing an item that is not
''' selected raises BeforeSelectedIndexChange with the selected index (-1 for none) and the
''' pressed one. A handler that sets Cancel keeps the selection: the list view's own change that
''' follows the press is undone before SelectedIndexChanged reports it.
''' </summary>
Public Class ListViewEx
    Inherits ListView

    Public Event BeforeSelectedIndexChange As SelectedIndexChangingEventHandler

    ''' <summary>
    ''' Index to put back after a cancelled press, -1 for none; -2 while no press is cancelled.
    ''' </summary>
    Private _restoreIndex As Integer = -2

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim item As ListViewItem = GetItemAt(e.X, e.Y)
        If item IsNot Nothing AndAlso Not item.Selected Then
            Dim args As New SelectedIndexChangingEventArgs(CurrentIndex(), item.Index)
            RaiseEvent BeforeSelectedIndexChange(Me, args)
            ' The handler may have rebuilt the list, so the index to keep is read afterwards.
            If args.Cancel Then _restoreIndex = CurrentIndex()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' A press ends with the selection changed or not at all; a cancel still pending at the
    ''' button's release had nothing to undo.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        _restoreIndex = -2
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' While a cancelled press is pending, the changes are not reported: once the pressed item is
    ''' selected, the earlier selection is put back, also unreported.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        If _restoreIndex = -2 Then
            MyBase.OnSelectedIndexChanged(e)
        ElseIf CurrentIndex() > -1 AndAlso CurrentIndex() <> _restoreIndex Then
            Dim restoreIndex As Integer = _restoreIndex
            SelectedItems.Clear()
            If restoreIndex > -1 Then Items(restoreIndex).Selected = True
            _restoreIndex = -2
        End If
    End Sub

    Private Function CurrentIndex() As Integer
        If SelectedIndices.Count = 0 Then Return -1
        Return SelectedIndices(0)
    End Function

End Class

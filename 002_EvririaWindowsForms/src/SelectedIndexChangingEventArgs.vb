''' <summary>
''' Raised before a selection moves: SelectedIndex is the item being left (-1 for none) and
''' NextIndex the one asked for; setting Cancel keeps the selection where it is.
''' </summary>
Public Class SelectedIndexChangingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Private _selectedIndex As Integer
    Private _nextIndex As Integer

    Public Sub New(ByVal selectedIndex As Integer, ByVal nextIndex As Integer)
        _selectedIndex = selectedIndex
        _nextIndex = nextIndex
    End Sub

    Public ReadOnly Property SelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
    End Property

    Public ReadOnly Property NextIndex() As Integer
        Get
            Return _nextIndex
        End Get
    End Property

End Class

Namespace ComponentModel

    ''' <summary>
    ''' Handler for ZoomHistory.PositionChanged and the events that pass it on.
    ''' </summary>
    Public Delegate Sub PositionChangedEvent(ByVal sender As Object, ByVal e As PositionChangedEventArgs)

    ''' <summary>
    ''' The history position after a change, counted from 0 for the oldest entry.
    ''' </summary>
    Public Class PositionChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _newPosition As Integer

        Public Sub New(ByVal newPosition As Integer)
            _newPosition = newPosition
        End Sub

        Public ReadOnly Property NewPosition() As Integer
            Get
                Return _newPosition
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Back and forward list of zoom levels, each with the scroll position it was seen at, kept
    ''' like a browser's history: Add drops every entry after the current one, appends the new one
    ''' and makes it current; MovePrevious and MoveNext step through the entries. Every change of
    ''' the current entry raises PositionChanged.
    ''' </summary>
    Public Class ZoomHistory

        Private ReadOnly _zoomLevels As New List(Of Single)
        Private ReadOnly _scrollPositions As New List(Of Point)
        ''' <summary>
        ''' Index of the current entry; -1 while the history is empty.
        ''' </summary>
        Private _position As Integer = -1

        Public Event PositionChanged As PositionChangedEvent

        Public ReadOnly Property Count() As Integer
            Get
                Return _zoomLevels.Count
            End Get
        End Property

        ''' <summary>
        ''' Zoom level of the current entry.
        ''' </summary>
        Public ReadOnly Property ZoomLevel() As Single
            Get
                Return _zoomLevels(_position)
            End Get
        End Property

        ''' <summary>
        ''' Scroll position stored with the current entry.
        ''' </summary>
        Public ReadOnly Property ScrollPosition() As Point
            Get
                Return _scrollPositions(_position)
            End Get
        End Property

        Public Sub Add(ByVal zoomLevel As Single, ByVal scrollPosition As Point)
            Dim following As Integer = _zoomLevels.Count - _position - 1
            _zoomLevels.RemoveRange(_position + 1, following)
            _scrollPositions.RemoveRange(_position + 1, following)
            _zoomLevels.Add(zoomLevel)
            _scrollPositions.Add(scrollPosition)
            MoveTo(_zoomLevels.Count - 1)
        End Sub

        ''' <summary>
        ''' Steps back one entry; False, with nothing changed, at the first entry.
        ''' </summary>
        Public Function MovePrevious() As Boolean
            If _position < 1 Then Return False
            MoveTo(_position - 1)
            Return True
        End Function

        ''' <summary>
        ''' Steps forward one entry; False, with nothing changed, at the last entry.
        ''' </summary>
        Public Function MoveNext() As Boolean
            If _position >= _zoomLevels.Count - 1 Then Return False
            MoveTo(_position + 1)
            Return True
        End Function

        Private Sub MoveTo(ByVal position As Integer)
            _position = position
            RaiseEvent PositionChanged(Me, New PositionChangedEventArgs(position))
        End Sub

    End Class

End Namespace

''' <summary>
''' Carries the forward-button state a page asks its wizard for.
''' </summary>
Public Class NextStateChangedEventArgs
    Inherits EventArgs

    Private _nextState As NextState

    Public Sub New(ByVal nextState As NextState)
        MyBase.New()
        _nextState = nextState
    End Sub

    Public ReadOnly Property NextState() As NextState
        Get
            Return _nextState
        End Get
    End Property

End Class

Public Class DurationChangedEventArgs
    Inherits EventArgs

    Private _Duration As Site.Durations

    ''' <summary>
    ''' The Site.Durations value is kept as given and exposed through a get-only property, so it
    ''' cannot change once the event is raised.
    ''' </summary>
    Public Sub New(ByVal duration As Site.Durations)
        _Duration = duration
    End Sub

    Public ReadOnly Property Duration As Site.Durations
        Get
            Return _Duration
        End Get
    End Property
End Class

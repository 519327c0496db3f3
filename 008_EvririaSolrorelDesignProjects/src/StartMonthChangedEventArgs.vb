Public Class StartMonthChangedEventArgs
    Inherits EventArgs

    Private _startMonth As Site.StartMonths

    ''' <summary>
    ''' Nothing limits the value to the defined Site.StartMonths members, so an integer cast to the
    ''' enum is stored as it is.
    ''' </summary>
    Public Sub New(ByVal startMonth As Site.StartMonths)
        _startMonth = startMonth
    End Sub

    Public ReadOnly Property StartMonth As Site.startMonths
        Get
            Return _startMonth
        End Get
    End Property
End Class

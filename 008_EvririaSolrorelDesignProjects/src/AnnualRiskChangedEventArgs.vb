' Added for Annual Risk Changed Event
Public Class AnnualRiskChangedEventArgs
    Private _annualRisk As Single

    ''' <summary>
    ''' The Single is kept without validation, so any value, including negative, zero or NaN, passes
    ''' to the property unchanged.
    ''' </summary>
    Public Sub New(ByVal annualRisk As Single)
        _annualRisk = annualRisk
    End Sub

    Public ReadOnly Property AnnualRisk() As Single
        Get
            Return _annualRisk
        End Get
    End Property
End Class

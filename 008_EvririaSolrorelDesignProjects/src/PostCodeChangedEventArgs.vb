Public Class PostCodeChangedEventArgs
    Inherits EventArgs
    Private _PostCode As String

    ''' <summary>
    ''' Stores the postcode exactly as passed, with no format check, trimming or null guard, so
    ''' handlers must cope with any string.
    ''' </summary>
    Public Sub New(ByVal postcode As String)
        _PostCode = postcode
    End Sub

    Public ReadOnly Property PostCode() As String
        Get
            Return _PostCode
        End Get

    End Property
End Class

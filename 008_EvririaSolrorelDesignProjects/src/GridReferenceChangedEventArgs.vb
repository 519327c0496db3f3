Public Class GridReferenceChangedEventArgs
    Inherits EventArgs

    Private _gridReference As String

    ''' <summary>
    ''' The string is stored exactly as given, with no check or trimming, so Nothing or an empty
    ''' reference reaches handlers unchanged.
    ''' </summary>
    Public Sub New(ByVal GridReference As String)
        _gridReference = GridReference
    End Sub

    Public ReadOnly Property GridReference() As String
        Get
            Return _gridReference
        End Get

    End Property
End Class

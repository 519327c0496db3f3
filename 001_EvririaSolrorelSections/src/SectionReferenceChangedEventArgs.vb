''' <summary>
''' Event data carrying a section reference before and after a change. Both values are fixed at
''' construction and exposed read-only, and either may be Nothing.
''' </summary>
Public Class SectionReferenceChangedEventArgs
    Inherits EventArgs

    Private _oldValue As String
    Private _newValue As String

    Public Sub New(ByVal oldValue As String, ByVal newValue As String)
        _oldValue = oldValue
        _newValue = newValue
    End Sub

    Public ReadOnly Property OldValue() As String
        Get
            Return _oldValue
        End Get
    End Property

    Public ReadOnly Property NewValue() As String
        Get
            Return _newValue
        End Get
    End Property

End Class

Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Carries the key of the edited grid column and the bay purlin of the edited row.
''' </summary>
Public Class GridValueChangedEventArgs
    Inherits EventArgs

    Private _columnName As String
    Private _bayPurlin As BayPurlin

    Public Sub New(ByVal columnName As String, ByVal bayPurlin As BayPurlin)
        MyBase.New()
        _columnName = columnName
        _bayPurlin = bayPurlin
    End Sub

    Public ReadOnly Property ColumnName() As String
        Get
            Return _columnName
        End Get
    End Property

    Public ReadOnly Property BayPurlin() As BayPurlin
        Get
            Return _bayPurlin
        End Get
    End Property

End Class

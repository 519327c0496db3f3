''' <summary>
''' Raised after a column has written an edited value back: Row is the row of the bound list
''' that changed and Column the column that wrote it.
''' </summary>
Public Class DataGridColumnCommittedEventArgs
    Inherits EventArgs

    Private _row As Integer
    Private _column As DataGridColumnStyle

    Public Sub New(ByVal row As Integer, ByVal column As DataGridColumnStyle)
        _row = row
        _column = column
    End Sub

    Public ReadOnly Property Row() As Integer
        Get
            Return _row
        End Get
    End Property

    Public ReadOnly Property Column() As DataGridColumnStyle
        Get
            Return _column
        End Get
    End Property

End Class

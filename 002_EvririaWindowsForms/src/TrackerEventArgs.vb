''' <summary>
''' Event data holding one Single tracker position, set in the constructor and only read back
''' through the property.
''' </summary>
Public Class TrackerEventArgs
    Inherits EventArgs

    Dim _trackerPosition As Single

    Public Sub New(ByVal TrackerPosition As Single)
        _trackerPosition = TrackerPosition
    End Sub

    Public ReadOnly Property TrackerPosition() As Single
        Get
            Return _trackerPosition
        End Get
    End Property

End Class

''' <summary>
''' Carries a single flag that is fixed when the object is built; with no setter, one handler cannot
''' change what later handlers of the same event read.
''' </summary>
Public Class BuildingOrientationUnknownChangedEventArgs
    Inherits EventArgs

    Private _buildingOrientationUnknown As Boolean

    Public Sub New(ByVal buildingOrientationUnknown As Boolean)
        _buildingOrientationUnknown = buildingOrientationUnknown
    End Sub

    Public ReadOnly Property BuildingOrientationUnknown() As Boolean
        Get
            Return _buildingOrientationUnknown
        End Get

    End Property
End Class

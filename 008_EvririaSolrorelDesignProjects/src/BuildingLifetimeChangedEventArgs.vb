'   Added for building life time
Public Class BuildingLifetimeChangedEventArgs
    Inherits EventArgs
    Private _buildingLifetime As Site.BuildingLifeTimeTypes
    ''' <summary>
    ''' An enum parameter still accepts any integer cast to Site.BuildingLifeTimeTypes, and nothing
    ''' here rejects values outside its defined members.
    ''' </summary>
    Public Sub New(ByVal buildingLifetime As Site.BuildingLifeTimeTypes)
        _buildingLifetime = buildingLifetime
    End Sub

    Public ReadOnly Property BuildingLifetime As Site.BuildingLifeTimeTypes
        Get
            Return _buildingLifetime
        End Get
    End Property
End Class

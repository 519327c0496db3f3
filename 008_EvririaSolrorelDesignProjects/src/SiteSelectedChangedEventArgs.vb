''' <summary>
''' Handlers can read the flag only through a read-only property, so every listener to one
''' raised event sees the same value.
''' </summary>
Public Class SiteSelectedChangedEventArgs
    Inherits EventArgs

    Private _siteSelected As Boolean

    Public Sub New(ByVal siteSelected As Boolean)
        _siteSelected = siteSelected
    End Sub

    Public ReadOnly Property SiteSelected() As Boolean
        Get
            Return _siteSelected
        End Get

    End Property

End Class

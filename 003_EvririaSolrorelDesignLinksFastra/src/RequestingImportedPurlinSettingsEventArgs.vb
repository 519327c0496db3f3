Imports Evriria.Configuration
''' <summary>
''' Carries the purlin-import choices between the code that raises the request and the code that
''' answers it. Every value is a plain read/write property with no validation, so values such as
''' a negative depth or a zero deflection limit pass through unchanged.
''' </summary>
Public Class RequestingImportedPurlinSettingsEventArgs
    Inherits System.EventArgs

#Region "Delegated properties and fields"
    ''' <summary>
    ''' Starts as Nothing, which for this type means its default value, until a handler or the
    ''' full constructor assigns one.
    ''' </summary>
    Private _ImportedPurlinsSystemType As Projects.BayPurlin.SystemTypes = Nothing
    Private _overrideImportedPurlinLayout As Boolean = False
    ''' <summary>
    ''' Follows the same default rule as the system type: Nothing gives the type's default
    ''' value.
    ''' </summary>
    Private _importedPurlinsPositionFrom As Evriria.Solrorel.Design.Projects.BayPurlin.DistanceFromTypes = Nothing
    ''' <summary>
    ''' Read from the shared application settings each time an instance is built, using the key
    ''' with "180" passed alongside it. The full constructor then replaces it with its own
    ''' argument.
    ''' </summary>
    Private _importedPurlinsdeflectionLimit_Downward As Integer = ApplicationSettings.SharedInstance("DeflectionLimit_Downward", "180").Value
    ''' <summary>
    ''' Read in the same way as the downward limit, with "150" passed alongside the key.
    ''' </summary>
    Private _importedPurlinsdeflectionLimit_Upward As Integer = ApplicationSettings.SharedInstance("DeflectionLimit_Upward", "150").Value
    Private _overrideImportedPurlinSections As Boolean = False
    Private _restrictSectionSelection As Boolean = False
    ''' <summary>
    ''' Starts at 235 and changes only through the property or the full constructor.
    ''' </summary>
    Private _restrictToSectionDepth As Integer = 235
    Private _includeP3xxSections As Boolean = False
    Private _restraintOnly As Boolean = False

#End Region

#Region "Properties"

    Public Property ImportedPurlinsSystemType() As Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes
        Get
            Return Me._ImportedPurlinsSystemType
        End Get
        Set(ByVal Value As Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes)
            Me._ImportedPurlinsSystemType = Value
        End Set
    End Property

    Public Property OverrideImportedPurlinLayout() As Boolean
        Get
            Return Me._overrideImportedPurlinLayout
        End Get
        Set(ByVal Value As Boolean)
            Me._overrideImportedPurlinLayout = Value
        End Set
    End Property

    Public Property ImportedPurlinsPositionFrom() As Evriria.Solrorel.Design.Projects.BayPurlin.DistanceFromTypes
        Get
            Return Me._importedPurlinsPositionFrom
        End Get
        Set(ByVal Value As Evriria.Solrorel.Design.Projects.BayPurlin.DistanceFromTypes)
            Me._importedPurlinsPositionFrom = Value
        End Set
    End Property

    Public Property ImportedPurlinsDeflectionLimit_Downward() As Integer
        Get
            Return Me._importedPurlinsdeflectionLimit_Downward
        End Get
        Set(ByVal Value As Integer)
            Me._importedPurlinsdeflectionLimit_Downward = Value
        End Set
    End Property

    Public Property ImportedPurlinsDeflectionLimit_Upward() As Integer
        Get
            Return Me._importedPurlinsdeflectionLimit_Upward
        End Get
        Set(ByVal Value As Integer)
            Me._importedPurlinsdeflectionLimit_Upward = Value
        End Set
    End Property

    Public Property OverrideImportedPurlinSections() As Boolean
        Get
            Return Me._overrideImportedPurlinSections
        End Get
        Set(ByVal Value As Boolean)
            Me._overrideImportedPurlinSections = Value
        End Set
    End Property

    Public Property RestrictSectionSelection() As Boolean
        Get
            Return Me._restrictSectionSelection
        End Get
        Set(ByVal Value As Boolean)
            Me._restrictSectionSelection = Value
        End Set
    End Property

    Public Property RestrictToSectionDepth() As Integer
        Get
            Return Me._restrictToSectionDepth
        End Get
        Set(ByVal Value As Integer)
            Me._restrictToSectionDepth = Value
        End Set
    End Property

    Public Property IncludeP3xxSections() As Boolean
        Get
            Return Me._includeP3xxSections
        End Get
        Set(ByVal Value As Boolean)
            Me._includeP3xxSections = Value
        End Set
    End Property

    Public Property RestraintOnly() As Boolean
        Get
            Return Me._restraintOnly
        End Get
        Set(ByVal Value As Boolean)
            Me._restraintOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False on every new instance, including one built by the full constructor, which
    ''' never sets it.
    ''' </summary>
    Private _handled As Boolean = False

#End Region


#Region "Public Methods"
    ''' <summary>
    ''' Stored here so the handler and the raiser can share it; nothing in this class reads or
    ''' changes it.
    ''' </summary>
    Public Property Handled() As Boolean
        Get
            Return Me._handled
        End Get
        Set(ByVal Value As Boolean)
            Me._handled = Value
        End Set
    End Property
#End Region

#Region "Public Sub New"
    ''' <summary>
    ''' Leaves every field at its declared initial value, so the two deflection limits come from
    ''' the application settings.
    ''' </summary>
    Public Sub New()


    End Sub


    ''' <summary>
    ''' Takes every setting in one call, in the same order as the properties. Handled is not a
    ''' parameter and stays False.
    ''' </summary>
    Public Sub New(ByVal ImportedPurlinsSystemType As Evriria.Solrorel.Design.Projects.BayPurlin.SystemTypes, _
                   ByVal overrideImportedPurlinLayout As Boolean, _
                   ByVal importedPurlinsPositionFrom As Evriria.Solrorel.Design.Projects.BayPurlin.DistanceFromTypes, _
                   ByVal importedPurlinsDeflectionLimit_Downward As Integer, _
                   ByVal importedPurlinsDeflectionLimit_Upward As Integer, _
                   ByVal overrideImportedPurlinSections As Boolean, _
                   ByVal restrictSectionSelection As Boolean, _
                   ByVal restrictToSectionDepth As Integer, _
                   ByVal includeP3xxSections As Boolean, _
                   ByVal restraintOnly As Boolean)
        ' Runs the parameterless constructor first, so the field initialisers, including the
        ' two settings lookups, run before the assignments below overwrite them.
        Me.New()

        ' Each argument is copied straight into its field with no range check; for example,
        ' passing 0 for restrictToSectionDepth replaces the 235 default with 0.
        Me._ImportedPurlinsSystemType = ImportedPurlinsSystemType
        Me._overrideImportedPurlinLayout = overrideImportedPurlinLayout
        Me._importedPurlinsPositionFrom = importedPurlinsPositionFrom
        Me._importedPurlinsdeflectionLimit_Downward = importedPurlinsDeflectionLimit_Downward
        Me._importedPurlinsdeflectionLimit_Upward = importedPurlinsDeflectionLimit_Upward
        Me._overrideImportedPurlinSections = overrideImportedPurlinSections
        Me._restrictSectionSelection = restrictSectionSelection
        Me._restrictToSectionDepth = restrictToSectionDepth
        Me._includeP3xxSections = includeP3xxSections
        Me._restraintOnly = restraintOnly
    End Sub

#End Region

End Class

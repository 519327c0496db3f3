''' <summary>
''' Read-only view of one canopy for a property grid; the sorter named in the TypeConverter
''' attribute fixes the order of its rows. Each getter reads the wrapped canopy when called, so
''' the view follows later changes to it.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(CanopyUISort))> Public Class CanopyUIAdaptor


#Region "Members"
    Private _canopy As Canopy
#End Region


#Region "Public Properties"

    <System.ComponentModel.DisplayName("Member ID")> Public ReadOnly Property MemberId() As String
        Get
            Return Me._canopy.MemberId
        End Get

    End Property


    <System.ComponentModel.DisplayName("Section Name")> Public ReadOnly Property SectionName() As String
        Get
            Return Me._canopy.SectionName
        End Get
    End Property

    <System.ComponentModel.DisplayName("Start Coordinates (mm)")> Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return Me._canopy.StartCoordinates_mm

        End Get
    End Property

    <System.ComponentModel.DisplayName("End Coordinates (mm)")> Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return Me._canopy.EndCoordinates_mm
        End Get
    End Property

#End Region


#Region "Public Constructors"

    ''' <summary>
    ''' Stores the canopy as given with no check for Nothing, so a null canopy fails at the
    ''' first property read.
    ''' </summary>
    Public Sub New(ByVal canopy As Canopy)
        _canopy = canopy
    End Sub
#End Region


End Class

#Region "Comparers"

Friend Class CanopyUISort
    Inherits BaseSorter

    Public Sub New()
        ' These match the adaptor's property names and set the order in which the rows are
        ' listed.
        SortOrder = New String() {"MemberId", "SectionName", "StartCoordinates_mm", "EndCoordinates_mm"}
    End Sub


End Class

#End Region

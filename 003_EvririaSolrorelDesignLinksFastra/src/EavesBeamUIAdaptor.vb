''' <summary>
''' Read-only property-grid view of one eaves beam. Each getter reads the wrapped beam when
''' called, and the sorter named in the attribute sets the row order.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(EavesBeamUISort))> Public Class EavesBeamUIAdaptor

#Region "Members"
    Private _eavesBeam As EavesBeam
#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' Stores the beam as given with no check for Nothing, so a null beam fails at the first
    ''' property read.
    ''' </summary>
    Public Sub New(ByVal eavesBeam As EavesBeam)
        _eavesBeam = eavesBeam
    End Sub
#End Region

#Region "Public Methods"
    <System.ComponentModel.DisplayName("Member ID")> Public ReadOnly Property MemberId() As String
        Get
            Return Me._eavesBeam.MemberId
        End Get

    End Property


    <System.ComponentModel.DisplayName("Sheeting Dimension (mm)")> Public ReadOnly Property SheetingDimension_mm() As Double
        Get
            Return Me._eavesBeam.SheetingDimension_mm
        End Get
    End Property

    <System.ComponentModel.DisplayName("Distance Along Member (mm)")> Public ReadOnly Property DistanceAlongMember_mm() As Double
        Get
            Return Me._eavesBeam.DistanceAlongMember_mm
        End Get
    End Property

    <System.ComponentModel.DisplayName("Start Coordinates (mm)")> Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return Me._eavesBeam.StartCoordinates_mm

        End Get
    End Property

    <System.ComponentModel.DisplayName("End Coordinates (mm)")> Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return Me._eavesBeam.EndCoordinates_mm
        End Get
    End Property

    ''' <summary>
    ''' This property and the next three read through the beam's SectionSize, so it must be set
    ''' when the grid reads them.
    ''' </summary>
    <System.ComponentModel.DisplayName("Section Name")> Public ReadOnly Property SectionName() As String
        Get
            Return Me._eavesBeam.SectionSize.SectionName
        End Get
    End Property

    <System.ComponentModel.DisplayName("Manufacturer")> Public ReadOnly Property Manufacturer() As String
        Get
            Return Me._eavesBeam.SectionSize.Manufacturer
        End Get
    End Property

    <System.ComponentModel.DisplayName("Range Name")> Public ReadOnly Property RangeName() As String
        Get
            Return Me._eavesBeam.SectionSize.RangeName
        End Get
    End Property


    ''' <summary>
    ''' Returns the section's Slope under the label Flange Slope.
    ''' </summary>
    <System.ComponentModel.DisplayName("Flange Slope")> Public ReadOnly Property FlangeSlope() As Short
        Get
            Return Me._eavesBeam.SectionSize.Slope
        End Get
    End Property

#End Region

End Class

#Region "Comparers"

Friend Class EavesBeamUISort
    Inherits BaseSorter


    Public Sub New()
        ' Lists property names in display order; FlangeSlope is not in the list.
        SortOrder = New String() {"MemberId", "SheetingDimension_mm", "DistanceAlongMember_mm", "StartCoordinates_mm", "EndCoordinates_mm", "SectionName", "Manufacturer", "RangeName"}
    End Sub

End Class

#End Region

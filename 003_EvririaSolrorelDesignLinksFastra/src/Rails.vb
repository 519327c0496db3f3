Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Rails of one member list, in import order, plus their combined extents. It uses the same min/max
''' folding as RailList one level down, over each Rail's own extents.
''' </summary>
Public Class Rails
    Inherits System.Collections.CollectionBase
#Region " Private Member Variables "
    ''' <summary>
    ''' Back link to the owning member list. It is typed here, unlike the Object parent that
    ''' Restraints uses.
    ''' </summary>
    Private _parent As MemberRailList
#End Region
    Public Property Parent() As MemberRailList
        Get
            Return _parent
        End Get
        Set(ByVal Value As MemberRailList)
            _parent = Value
        End Set
    End Property
#Region " Import "
    ''' <summary>
    ''' Each child element named Rails, plural, becomes one rail. Child nodes with any other name
    ''' are ignored without an error.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim sourceNode As XmlNode
        Dim currentRail As Rail
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name
                Case "Rails"
                    currentRail = New Rail()
                    ' Linked before Import, so the link already exists while the rail reads its
                    ' attributes and children.
                    currentRail.Parent = Me
                    currentRail.Import(node.Attributes, node.ChildNodes)
                    Add(currentRail)
            End Select
        Next
    End Sub
#End Region

#Region " Export "
    ''' <summary>
    ''' Writes the rails back to back with no wrapping element, so the caller must already have
    ''' opened the element that holds them.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            Dim currentRail As Rail
            For Each currentRail In Me
                currentRail.Export(xmlTextWriter)
            Next
        End With
    End Sub
#End Region

#Region " Properties "
    ''' <summary>Get the minimum x coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' An empty collection returns Double.MaxValue here and Double.MinValue from the
            ' maximum properties. For two rails whose minimum X values are 300 and 1200, the
            ' result is 300.
            Dim minimumXCoord As Double = Double.MaxValue
            Dim currentRail As Rail
            For Each currentRail In Me
                minimumXCoord = Math.Min(minimumXCoord, currentRail.MinimumXCoordinate_mm)
            Next
            Return minimumXCoord
        End Get
    End Property
    ''' <summary>Get the minimum y coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim minimumYCoord As Double = Double.MaxValue
            Dim currentRail As Rail
            For Each currentRail In Me
                minimumYCoord = Math.Min(minimumYCoord, currentRail.MinimumYCoordinate_mm)
            Next
            Return minimumYCoord
        End Get
    End Property
    ''' <summary>Get the minimum z coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim minimumZCoord As Double = Double.MaxValue
            Dim currentRail As Rail
            For Each currentRail In Me
                minimumZCoord = Math.Min(minimumZCoord, currentRail.MinimumZCoordinate_mm)
            Next
            Return minimumZCoord
        End Get
    End Property
    ''' <summary>Get the maximum x coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim maximumXCoord As Double = Double.MinValue
            Dim currentRail As Rail
            For Each currentRail In Me
                maximumXCoord = Math.Max(maximumXCoord, currentRail.MaximumXCoordinate_mm)
            Next
            Return maximumXCoord
        End Get
    End Property
    ''' <summary>Get the maximum y coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim maximumYCoord As Double = Double.MinValue
            Dim currentRail As Rail
            For Each currentRail In Me
                maximumYCoord = Math.Max(maximumYCoord, currentRail.MaximumYCoordinate_mm)
            Next
            Return maximumYCoord
        End Get
    End Property
    ''' <summary>Get the maximum z coordinate on all rails in the current collection.</summary>
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim maximumZCoord As Double = Double.MinValue
            Dim currentRail As Rail
            For Each currentRail In Me
                maximumZCoord = Math.Max(maximumZCoord, currentRail.MaximumZCoordinate_mm)
            Next
            Return maximumZCoord
        End Get
    End Property
#End Region
#Region " Basic Collection Access "
    Default Public ReadOnly Property Item( _
    ByVal index As Integer) As Rail
        Get
            ' The cast requires the entry to be a Rail, which the typed Add enforces.
            Return CType(List(index), Rail)
        End Get
    End Property

    Public Function Add(ByVal value As Rail) As Integer
        Return (List.Add(value))
    End Function

#End Region

End Class

#Region " UI Adaptor "
''' <summary>
''' Read-only view of one Rail for a property grid. Each property forwards to the wrapped rail,
''' DisplayName supplies the label, and RailUISort, named in the TypeConverter attribute, supplies
''' the field order.
''' </summary>
<TypeConverter(GetType(RailUISort))> Public Class RailUIAdaptor
    ''' <summary>
    ''' Held by reference, so each time the grid reads a property it sees the rail's current values,
    ''' not a snapshot.
    ''' </summary>
    Private _rail As Rail
#Region " Constructor "
    ''' <summary>
    ''' The rail must not be Nothing. The constructor does not check it, and every property reads
    ''' through it.
    ''' </summary>
    Public Sub New(ByVal rail As Rail)
        _rail = rail
    End Sub
#End Region
#Region " Public Properties "

    <DisplayName("Member ID")> Public ReadOnly Property MemberId() As String
        Get
            Return (_rail.MemberId)
        End Get
    End Property
    <DisplayName("Sheeting Dimension (mm)")> Public ReadOnly Property SheetingDimension_mm() As Double
        Get
            Return (_rail.SheetingDimension_mm)
        End Get
    End Property
    <DisplayName("Distance Along Member (mm)")> Public ReadOnly Property DistanceAlongMember_mm() As Double
        Get
            Return (_rail.DistanceAlongMember_mm)
        End Get
    End Property
    <DisplayName("Start Coordinates (mm)")> Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return (_rail.StartCoordinates_mm)
        End Get
    End Property
    <DisplayName("End Coordinates (mm)")> Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return (_rail.EndCoordinates_mm)
        End Get
    End Property
    ''' <summary>
    ''' Reads through the rail's SectionSize, so this property and the two that follow throw if that
    ''' SectionSize is Nothing.
    ''' </summary>
    <DisplayName("Section Name")> Public ReadOnly Property SectionName() As String
        Get
            Return (_rail.SectionSize.SectionName)
        End Get
    End Property
    <DisplayName("Manufacturer")> Public ReadOnly Property Manufacturer() As String
        Get
            Return (_rail.SectionSize.Manufacturer)
        End Get
    End Property
    <DisplayName("Range Name")> Public ReadOnly Property RangeName() As String
        Get
            Return (_rail.SectionSize.RangeName)
        End Get
    End Property

#End Region
End Class
''' <summary>
''' Names RailUIAdaptor's properties in the order the grid should list them. If a property is
''' renamed in the adaptor, its string here must be renamed to match.
''' </summary>
Class RailUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"MemberId", "SheetingDimension_mm", "DistanceAlongMember_mm", "StartCoordinates_mm", "EndCoordinates_mm", "SectionName", "Manufacturer", "RangeName"}
    End Sub
End Class
#End Region

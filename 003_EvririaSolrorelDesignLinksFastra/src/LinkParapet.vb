Imports System.Xml
Imports System.ComponentModel

Imports Evriria.Solrorel.Design.Projects
''' <summary>
''' Holds one parapet post as an id, a section name, a whole-degree orientation and two end points
''' in millimetres; the extents are computed on demand from the end points.
''' </summary>
Public Class Parapet
    Private _memberId As String
    Private _sectionName As String
    ''' <summary>
    ''' Held as Short, so only whole degrees are stored.
    ''' </summary>
    Private _columnOrientation_degrees As Short

    ''' <summary>
    ''' Created up front so Import can read values straight into it; the property setter may still
    ''' replace it.
    ''' </summary>
    Private _startCoordinates_mm As New Coordinates
    Private _endCoordinates_mm As New Coordinates

    Public Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal Value As String)
            _memberId = Value
        End Set
    End Property
    Public Property SectionName() As String
        Get
            Return _sectionName
        End Get
        Set(ByVal Value As String)
            _sectionName = Value
        End Set
    End Property
    Public Property ColumnOrientation_Degrees() As Short
        Get
            Return _columnOrientation_degrees
        End Get
        Set(ByVal Value As Short)
            _columnOrientation_degrees = Value
        End Set
    End Property
    Public Property StartCoordinates_mm() As Coordinates
        Get
            Return _startCoordinates_mm
        End Get
        Set(ByVal Value As Coordinates)
            _startCoordinates_mm = Value
        End Set
    End Property
    Public Property EndCoordinates_mm() As Coordinates
        Get
            Return _endCoordinates_mm
        End Get
        Set(ByVal Value As Coordinates)
            _endCoordinates_mm = Value
        End Set
    End Property

    ''' <summary>
    ''' Each of the six extent properties takes the lesser or greater of the two end values on one
    ''' axis, so none depends on which end is the start.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property

    ''' <summary>
    ''' Reads one parapet element. Attribute names are matched exactly, and unknown attributes and
    ''' child elements are skipped. A missing attribute leaves its field unchanged, so Orientation
    ''' stays 0 on a new parapet when absent.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        'Process xml attributes
        For Each sourceAttribute As XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "Id"
                        _memberId = .InnerText
                    Case "SectionName"
                        _sectionName = .InnerText
                    Case "Orientation"
                        ' CShort throws InvalidCastException for non-numeric text and
                        ' OverflowException outside -32768 to 32767. Fractional text is rounded,
                        ' with halves going to the even number, so "44.5" gives 44 and "45.5"
                        ' gives 46.
                        _columnOrientation_degrees = CShort(.InnerText)
                End Select
            End With
        Next

        'Process xml nodes
        For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "StartCoords"
                        _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)
                End Select
            End With
        Next
    End Sub
    ''' <summary>
    ''' Writes the parapet as its own ParapetList element, attributes ahead of children, the layout
    ''' Import reads back. Orientation is written as a whole number, so it survives the round trip
    ''' unchanged.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("ParapetList")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SectionName", _sectionName)
            .WriteAttributeString("Orientation", _columnOrientation_degrees.ToString)

            .WriteStartElement("StartCoords")
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteEndElement()
        End With
    End Sub
    ''' <summary>
    ''' Field initialisers run before this empty body, so both coordinate objects already exist when
    ''' ParapetList.Import reads into them.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
''' <summary>
''' Keeps parapets in insertion order. On an empty list each minimum is Double.MaxValue and each
''' maximum is Double.MinValue, so a minimum above its maximum means there are no members.
''' </summary>
Public Class ParapetList
    Inherits System.Collections.CollectionBase

    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each member As Parapet In Me
                value = Math.Min(value, member.MinimumXCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each member As Parapet In Me
                value = Math.Min(value, member.MinimumYCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each member As Parapet In Me
                value = Math.Min(value, member.MinimumZCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each member As Parapet In Me
                value = Math.Max(value, member.MaximumXCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each member As Parapet In Me
                value = Math.Max(value, member.MaximumYCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each member As Parapet In Me
                value = Math.Max(value, member.MaximumZCoordinate_mm)
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Casts the stored entry back to Parapet; an index outside 0 to Count - 1 throws
    ''' ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Parapet
        Get
            Return DirectCast(Me.List(index), Parapet)
        End Get
    End Property
    ''' <summary>
    ''' Returns the index the parapet was stored at; the same parapet can be added more than once.
    ''' </summary>
    Public Function Add(ByVal value As Parapet) As Integer
        Return MyBase.List.Add(value)
    End Function
    ''' <summary>
    ''' Handles one parapet element per call, appending one new parapet built from that element's
    ''' attributes and children.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        Dim newMember As New Parapet
        newMember.Import(sourceAttributes, sourceNodes)
        Add(newMember)
    End Sub
    ''' <summary>
    ''' Writes only the parapet elements, in list order; the caller opens and closes any enclosing
    ''' element.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            For Each member As Parapet In Me
                member.Export(xmlTextWriter)
            Next
        End With
    End Sub
End Class

''' <summary>
''' Gives a property grid a read-only view of one parapet. Each getter reads the wrapped parapet
''' when called, and ParapetUISort fixes the order the grid shows them in.
''' </summary>
<TypeConverter(GetType(ParapetUISort))> Public Class ParapetUIAdaptor
    Private _parapet As Parapet
    ''' <summary>
    ''' The parapet is kept as given; if it is Nothing, every getter throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal parapet As Parapet)
        _parapet = parapet
    End Sub
    <DisplayName("Member ID")> Public ReadOnly Property MemberId() As String
        Get
            Return _parapet.MemberId()
        End Get
    End Property
    <DisplayName("Section Name")> Public ReadOnly Property SectionName() As String
        Get
            Return _parapet.SectionName()
        End Get
    End Property
    ''' <summary>
    ''' Shown as Post Orientation, but the sorter refers to it by its property name,
    ''' ColumnOrientation_Degrees.
    ''' </summary>
    <DisplayName("Post Orientation (Degrees)")> Public ReadOnly Property ColumnOrientation_Degrees() As Short
        Get
            Return _parapet.ColumnOrientation_Degrees()
        End Get
    End Property
    <DisplayName("Start Coordinates (mm)")> Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return _parapet.StartCoordinates_mm()
        End Get
    End Property
    <DisplayName("End Coordinates (mm)")> Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return _parapet.EndCoordinates_mm()
        End Get
    End Property
End Class
''' <summary>
''' Lists all five adaptor properties by exact property name, so the grid order is fixed as written.
''' A property added to the adaptor but not named here gets whatever place BaseSorter gives unlisted
''' names.
''' </summary>
Friend Class ParapetUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"MemberId", "SectionName", "ColumnOrientation_Degrees", "StartCoordinates_mm", "EndCoordinates_mm"}
    End Sub
End Class

Imports Evriria.Solrorel.Sections
Imports System.Xml
Imports Evriria
#Region " Section Size "
''' <summary>
''' Section description held as the four attributes of one SectionSize element. Each Sleeve carries
''' one, and the rail grid adaptor reads its name, manufacturer and range.
''' </summary>
Public Class SectionSize
#Region " Private Member Variables "
    Private _sectionName As String
    Private _manufacturer As String
    Private _rangeName As String
    ''' <summary>
    ''' Held as a Short, so Import throws on Slope text that is not numeric or lies outside the
    ''' Int16 range.
    ''' </summary>
    Private _slope As Short
#End Region
#Region " Public Properties "

    Public Property SectionName() As String
        Get
            Return _sectionName
        End Get
        Set(ByVal Value As String)
            _sectionName = Value
        End Set
    End Property
    Public Property Manufacturer() As String
        Get
            Return _manufacturer
        End Get
        Set(ByVal Value As String)
            _manufacturer = Value
        End Set
    End Property
    Public Property RangeName() As String
        Get
            Return _rangeName
        End Get
        Set(ByVal Value As String)
            _rangeName = Value
        End Set
    End Property
    Public Property Slope() As Short
        Get
            Return _slope
        End Get
        Set(ByVal Value As Short)
            _slope = Value
        End Set
    End Property

#End Region
#Region " Import / Export "
    ''' <summary>
    ''' Only the four known attributes are read. Absent ones keep their current values, which on a
    ''' new instance are Nothing for the strings and 0 for Slope.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection)
        Dim sourceAttribute As XmlAttribute
        Dim attribute As XmlAttribute
        For Each sourceAttribute In sourceAttributes
            attribute = sourceAttribute
            Select Case attribute.Name
                Case "SectionName" : _sectionName = attribute.InnerText
                Case "Manufacturer" : _manufacturer = attribute.InnerText
                Case "RangeName" : _rangeName = attribute.InnerText
                Case "Slope" : _slope = CType(attribute.InnerText, Short)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes all four attributes on every call, in a fixed order. Import does not need that order,
    ''' because it matches attributes by name.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("SectionSize")
            .WriteAttributeString("SectionName", _sectionName)
            .WriteAttributeString("Manufacturer", _manufacturer)
            .WriteAttributeString("RangeName", _rangeName)
            .WriteAttributeString("Slope", _slope.ToString)
            .WriteEndElement()
        End With
    End Sub
#End Region
End Class

''' <summary>
''' One sleeve on a member, with position and length as attributes and the centre point and section
''' as child elements. It reads and writes one Sleeves element.
''' </summary>
Public Class Sleeve
#Region " Private Member Variables "
    Private _distanceAlongMember_mm As Double
    Private _length_mm As Double
    Private _centreCoordinates_mm As Coordinates
    Private _sectionSize As SectionSize
#End Region
#Region " Public Properties "

    Public Property DistanceAlongMember_mm() As Double
        Get
            Return _distanceAlongMember_mm
        End Get
        Set(ByVal Value As Double)
            _distanceAlongMember_mm = Value
        End Set
    End Property
    Public Property Length_mm() As Double
        Get
            Return _length_mm
        End Get
        Set(ByVal Value As Double)
            _length_mm = Value
        End Set
    End Property
    Public Property CentreCoordinates_mm() As Coordinates
        Get
            Return _centreCoordinates_mm
        End Get
        Set(ByVal Value As Coordinates)
            _centreCoordinates_mm = Value
        End Set
    End Property
    Public Property SectionSize() As SectionSize
        Get
            Return _sectionSize
        End Get
        Set(ByVal Value As SectionSize)
            _sectionSize = Value
        End Set
    End Property

#End Region
#Region " Constructors "
    ''' <summary>
    ''' Both child objects are created here, so Import can fill them in place and Export can write
    ''' them without a Nothing check.
    ''' </summary>
    Public Sub New()
        _centreCoordinates_mm = New Coordinates()
        _sectionSize = New SectionSize()
    End Sub
#End Region
#Region " Import / Export "
    ''' <summary>
    ''' Attributes and child elements are handled independently. Anything missing leaves the
    ''' defaults: 0 for distance and length, and the child objects as the constructor made them.
    ''' </summary>
    Friend Sub Import( _
    ByVal sourceAttributes As XmlAttributeCollection, _
    ByVal sourceNodes As XmlNodeList)
        Dim sourceAttribute As XmlAttribute
        Dim attribute As XmlAttribute
        For Each sourceAttribute In sourceAttributes
            attribute = sourceAttribute
            Select Case attribute.Name
                Case "DistAlongMember" : _distanceAlongMember_mm = CType(attribute.InnerText, Double)
                Case "Length" : _length_mm = CType(attribute.InnerText, Double)
            End Select
        Next
        Dim sourceNode As XmlNode
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name
                ' CentreCoords is a wrapper element whose attributes are handed to
                ' Coordinates.Import. Other child names are skipped.
                Case "CentreCoords" : _centreCoordinates_mm.Import(node.Attributes)
                Case "SectionSize" : _sectionSize.Import(node.Attributes)
            End Select
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' The element is named Sleeves, plural, even for a single sleeve, which matches the
            ' name that Sleeves.Import looks for.
            .WriteStartElement("Sleeves")
            ' The attributes must come before the first child element, because the XML writer
            ' attaches attributes to whichever element is still open.
            .WriteAttributeString("DistAlongMember", _distanceAlongMember_mm.ToString)
            .WriteAttributeString("Length", _length_mm.ToString)
            ' The wrapper is opened and closed here, while Coordinates.Export writes what goes
            ' inside it.
            .WriteStartElement("CentreCoords")
            _centreCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()
            ' SectionSize.Export opens and closes its own element, unlike Coordinates, so no
            ' wrapper is written around it.
            _sectionSize.Export(xmlTextWriter)
            .WriteEndElement()
        End With
    End Sub
#End Region
End Class
''' <summary>
''' Sleeves of one member, in document order. Unlike Rails and Restraints, this collection keeps no
''' parent link.
''' </summary>
Public Class Sleeves
    Inherits System.Collections.CollectionBase

#Region " Basic Collection Access "
    Default Public ReadOnly Property Item( _
    ByVal index As Integer) As Sleeve
        Get
            Return CType(List(index), Sleeve)
        End Get
    End Property

    Public Function Add(ByVal value As Sleeve) As Integer
        Return (List.Add(value))
    End Function

#End Region

    ''' <summary>
    ''' Each child element named Sleeves becomes one Sleeve, and other child names are ignored.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim sourceNode As XmlNode
        Dim currentSleeve As Sleeve
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name
                Case "Sleeves"
                    currentSleeve = New Sleeve()
                    currentSleeve.Import(node.Attributes, node.ChildNodes)
                    Add(currentSleeve)
            End Select
        Next
    End Sub
#Region " Export "
    ''' <summary>
    ''' Sleeves are written back to back with no enclosing element, so the caller owns the element
    ''' that holds them.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            Dim currentSleeve As Sleeve
            For Each currentSleeve In Me
                currentSleeve.Export(xmlTextWriter)
            Next
        End With
    End Sub
#End Region


End Class
#End Region

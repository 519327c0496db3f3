Imports System.Xml

''' <summary>
''' One eaves beam: its id, sheeting dimension, position along the supporting member, end
''' coordinates, section and support members, read from and written to one EavesBeams element
''' in the same shape as a rail.
''' </summary>
Public Class EavesBeam

    ''' <summary>
    ''' Nothing here sets this back-reference; it stays Nothing until the code that holds the beam
    ''' assigns it.
    ''' </summary>
    Private _parent As EavesBeams
    Private _memberId As String
    ''' <summary>
    ''' Both dimensions are millimetres, read with CDbl and written with ToString under the current
    ''' culture, so a file reads back in the culture that wrote it: 1500.5 written as "1500,5" under
    ''' a comma culture reads back as 1500.5 there.
    ''' </summary>
    Private _sheetingDimension_mm As Double
    Private _distanceAlongMember_mm As Double
    ''' <summary>
    ''' Both ends start at (0, 0, 0), so a beam read without StartCoords or EndCoords keeps the
    ''' origin as that end, and the origin counts in the extents below.
    ''' </summary>
    Private _startCoordinates_mm As New Coordinates
    Private _endCoordinates_mm As New Coordinates
    Private _sectionSize As New SectionSize
    Private _supportMembers As New SupportMembers

    ''' <summary>
    ''' The support members get a back-reference to this beam, through which SupportMember
    ''' reaches the frame geometry.
    ''' </summary>
    Public Sub New()
        _supportMembers.Parent = Me
    End Sub

    Public Property Parent() As EavesBeams
        Get
            Return _parent
        End Get
        Set(ByVal Value As EavesBeams)
            _parent = Value
        End Set
    End Property

    Public Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal Value As String)
            _memberId = Value
        End Set
    End Property

    Public Property SheetingDimension_mm() As Double
        Get
            Return _sheetingDimension_mm
        End Get
        Set(ByVal Value As Double)
            _sheetingDimension_mm = Value
        End Set
    End Property

    Public Property DistanceAlongMember_mm() As Double
        Get
            Return _distanceAlongMember_mm
        End Get
        Set(ByVal Value As Double)
            _distanceAlongMember_mm = Value
        End Set
    End Property

    ''' <summary>
    ''' Import fills and Export writes whatever Coordinates instance is held here, so it must not be
    ''' Nothing when either runs; assigning a new instance replaces the old one rather than copying
    ''' into it.
    ''' </summary>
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

    Public Property SectionSize() As SectionSize
        Get
            Return _sectionSize
        End Get
        Set(ByVal Value As SectionSize)
            _sectionSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Attributes carry the id and the two dimensions; child elements fill the coordinates, the
    ''' section and the support members. Other names are skipped.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        ' An attribute that is absent keeps its current value, so MemberId stays Nothing when Id
        ' is missing; text that CDbl cannot convert throws and stops the import.
        For Each sourceAttribute As XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "Id" : _memberId = .InnerText
                    Case "SheetingDim" : _sheetingDimension_mm = CDbl(.InnerText)
                    Case "DistAlongMember" : _distanceAlongMember_mm = CDbl(.InnerText)
                End Select
            End With
        Next

        ' Children are matched by name in any order. A repeated StartCoords or EndCoords reads
        ' into the same instance, so its later attributes win. Each SupportMemberId element passes
        ' its text to _supportMembers.Import, one call per element.
        For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "StartCoords" : _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords" : _endCoordinates_mm.Import(.Attributes)
                    Case "SectionSize" : _sectionSize.Import(.Attributes)
                    Case "SupportMemberId" : _supportMembers.Import(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' The attributes must be written before the first child element, because the writer cannot add
    ''' attributes to EavesBeams once its content has started.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("EavesBeams")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SheetingDim", _sheetingDimension_mm.ToString)
            .WriteAttributeString("DistAlongMember", _distanceAlongMember_mm.ToString)

            ' Coordinates.Export writes only the x, y and z attributes, so the wrapper element is
            ' opened and closed here.
            .WriteStartElement("StartCoords")
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            ' SectionSize and SupportMembers write their own elements while EavesBeams is still
            ' open.
            _sectionSize.Export(xmlTextWriter)

            _supportMembers.Export(xmlTextWriter)

            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' The extents are the bounding box of the two ends; for example, a start of (6000, 0, 4500)
    ''' and an end of (0, 0, 4500) give a minimum x of 0 and a maximum x of 6000, with both z
    ''' extents 4500.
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

End Class

''' <summary>
''' Holds one canopy member: its id, its section name and its two end points in millimetres. The
''' per-axis extents are worked out from those two points, and the canopy can be read from and
''' written to XML.
''' </summary>
Public Class Canopy

#Region "Members"
    Dim _memberId As String
    Dim _sectionName As String
    ''' <summary>
    ''' Created in the constructor and filled in place by Import, so Import never replaces it
    ''' while reading XML.
    ''' </summary>
    Dim _startCoordinates_mm As Coordinates
    Dim _endCoordinates_mm As Coordinates
#End Region

#Region "Public Properties"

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
    ''' Takes the smaller of the two end values, so it does not matter which end was stored as
    ''' the start. For start (1000, 0, 3000) and end (1000, 6000, 2500), the minimum Z is 2500.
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
    ''' <summary>
    ''' Mirrors the minimum. For the same two ends, the maximum Y is 6000 and the maximum X is
    ''' 1000, since both ends share that X value.
    ''' </summary>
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
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Reads the element's attributes first, then its child nodes. Matching is by exact name
    ''' and anything else is ignored, so a field missing from the XML keeps its previous value.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As System.Xml.XmlAttributeCollection, ByVal sourceNodes As System.Xml.XmlNodeList)

        For Each sourceAttribute As System.Xml.XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "Id"
                        _memberId = .InnerText

                    Case "SectionName"
                        _sectionName = .InnerText

                End Select
            End With
        Next

        For Each sourceNode As System.Xml.XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "StartCoords"
                        ' Hands the child's attributes to the existing start point rather than
                        ' building a new one.
                        _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)

                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes one element named CanopyList per canopy, with Id and SectionName as attributes
    ''' and the two points as child elements. These are the names Import matches, so changing
    ''' them on one side breaks reading back.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As System.Xml.XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("CanopyList")

            .WriteAttributeString("Id", _memberId)

            .WriteAttributeString("SectionName", _sectionName)

            .WriteStartElement("StartCoords")
            ' The point writes its own content inside the StartCoords element opened just
            ' above, and the WriteEndElement that follows closes it.
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteEndElement()


        End With
    End Sub
#End Region

#Region "Public Constructors"
    ''' <summary>
    ''' Both points exist from construction onward, which Import and the extent properties rely
    ''' on.
    ''' </summary>
    Public Sub New()
        _startCoordinates_mm = New Coordinates
        _endCoordinates_mm = New Coordinates
    End Sub
#End Region

End Class

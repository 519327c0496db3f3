Imports System.Xml
''' <summary>
''' A column is stored as an Id, section, orientation, start and end points and an optional split.
''' It is mirrored to and from one ColumnList XML element and gives its own axis extents.
''' </summary>
Public Class Column

    Private _memberId As String
    Private _sectionName As String
    ''' <summary>
    ''' Held as Short, so the CShort in Import throws on non-numeric text or on a value outside the
    ''' Short range.
    ''' </summary>
    Private _columnOrientation_degrees As Short
    ''' <summary>
    ''' Created with the column, so Import reads into an existing object and the extent properties
    ''' never see Nothing on a new column.
    ''' </summary>
    Private _startCoordinates_mm As New Coordinates
    Private _endCoordinates_mm As New Coordinates
    Private _splitLevel_mm As Double
    ''' <summary>
    ''' Starts as Omitted, the enum's first member, and Import changes it only for "Outside" or
    ''' "Inside".
    ''' </summary>
    Private _splitSide As SplitSideTypes

    ''' <summary>
    ''' This enum is separate from GablePost.SplitSideTypes despite the same members, and
    ''' ColumnUIAdaptor exposes this one.
    ''' </summary>
    Public Enum SplitSideTypes
        Omitted
        Outside
        Inside
    End Enum

    Public Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal value As String)
            _memberId = value
        End Set
    End Property

    Public Property SectionName() As String
        Get
            Return _sectionName
        End Get
        Set(ByVal value As String)
            _sectionName = value
        End Set
    End Property

    Public Property ColumnOrientation_Degrees() As Short
        Get
            Return _columnOrientation_degrees
        End Get
        Set(ByVal value As Short)
            _columnOrientation_degrees = value
        End Set
    End Property

    Public Property StartCoordinates_mm() As Coordinates
        Get
            Return _startCoordinates_mm
        End Get
        Set(ByVal value As Coordinates)
            _startCoordinates_mm = value
        End Set
    End Property

    Public Property EndCoordinates_mm() As Coordinates
        Get
            Return _endCoordinates_mm
        End Get
        Set(ByVal value As Coordinates)
            _endCoordinates_mm = value
        End Set
    End Property

    Public Property SplitLevel_mm() As Double
        Get
            Return _splitLevel_mm
        End Get
        Set(ByVal value As Double)
            _splitLevel_mm = value
        End Set
    End Property

    Public Property SplitSide() As SplitSideTypes
        Get
            Return _splitSide
        End Get
        Set(ByVal value As SplitSideTypes)
            _splitSide = value
        End Set
    End Property

#Region "Coordinates"

    ''' <summary>
    ''' Extents are per axis across the two ends. For example, start z 0 and end z 6500 give a Z
    ''' minimum of 0 and a maximum of 6500, which ColumnList and then FrameGeometry fold into the
    ''' building's extents.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Return (Math.Min(_startCoordinates_mm.x, _endCoordinates_mm.x))
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return (Math.Min(_startCoordinates_mm.y, _endCoordinates_mm.y))
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return (Math.Min(_startCoordinates_mm.z, _endCoordinates_mm.z))
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return (Math.Max(_startCoordinates_mm.x, _endCoordinates_mm.x))
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return (Math.Max(_startCoordinates_mm.y, _endCoordinates_mm.y))
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return (Math.Max(_startCoordinates_mm.z, _endCoordinates_mm.z))
        End Get
    End Property

#End Region ' Coordinates

    ''' <summary>
    ''' Names are matched exactly; unknown attributes and elements are skipped, and fields the file
    ''' omits keep their current values.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)

        Dim sourceAttribute As XmlAttribute
        For Each sourceAttribute In sourceAttributes
            With sourceAttribute
                Select Case (.Name)
                    Case "Id"
                        _memberId = .InnerText
                    Case "SectionName"
                        _sectionName = .InnerText
                    Case "Orientation"
                        _columnOrientation_degrees = CShort(.InnerText)
                End Select
            End With
        Next

        Dim sourceNode As XmlNode
        For Each sourceNode In sourceNodes
            With sourceNode
                Select Case (.Name)
                    Case "StartCoords"
                        _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)
                    Case "SplitLevel"
                        ' CDbl reads with the current culture, the same one Export's ToString
                        ' writes with.
                        _splitLevel_mm = CDbl(.InnerText)
                    Case "SplitSide"
                        ' Text other than "Outside" or "Inside" leaves _splitSide as it was.
                        Select Case (.InnerText)
                            Case "Outside"
                                _splitSide = SplitSideTypes.Outside
                            Case "Inside"
                                _splitSide = SplitSideTypes.Inside
                        End Select
                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Writes a complete ColumnList element for this one column, the shape that ColumnList.Import
    ''' turns back into exactly one column.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter

            .WriteStartElement("ColumnList")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SectionName", _sectionName)
            .WriteAttributeString("Orientation", _columnOrientation_degrees.ToString())

            .WriteStartElement("StartCoords")
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            ' SplitLevel and SplitSide appear together or not at all, so an unsplit column writes
            ' neither.
            If _splitSide <> SplitSideTypes.Omitted Then
                .WriteElementString("SplitLevel", _splitLevel_mm.ToString())
                ' Enum names become the file text, so renaming Outside or Inside would stop Import
                ' recognising exported files.
                .WriteElementString("SplitSide", _splitSide.ToString())
            End If

            .WriteEndElement()

        End With

    End Sub

End Class

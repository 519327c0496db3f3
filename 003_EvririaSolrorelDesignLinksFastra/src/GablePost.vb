Imports System.Xml

''' <summary>
''' A gable post is stored as an Id, section name, orientation, two end points and an optional
''' split. It is read from and written to the same XML layout, and its per-axis extents come from
''' its two ends.
''' </summary>
Public Class GablePost

    Private _memberId As String
    Private _sectionName As String
    ''' <summary>
    ''' Held as Short, so the CShort in Import throws on non-numeric text or on a value outside the
    ''' Short range.
    ''' </summary>
    Private _columnOrientation_degrees As Short
    ''' <summary>
    ''' Both coordinate objects are created with the post, so Import can read into them directly and
    ''' the extent properties never meet Nothing on a fresh post.
    ''' </summary>
    Private _startCoordinates_mm As New Coordinates
    Private _endCoordinates_mm As New Coordinates
    ''' <summary>
    ''' Export ignores this value unless _splitSide is other than Omitted.
    ''' </summary>
    Private _splitLevel_mm As Double
    Private _splitSide As SplitSideTypes


    ''' <summary>
    ''' Omitted is the first member and so the value a new post starts with. Import never assigns
    ''' it, so a file without a recognised SplitSide leaves the post unsplit.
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

    ''' <summary>
    ''' Attributes and child elements are matched by exact name and anything unrecognised is
    ''' skipped. A field absent from the file keeps whatever value it already had.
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
                        ' The start coordinates are imported into the existing object, not a new
                        ' one.
                        _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)
                    Case "SplitLevel"
                        ' CDbl parses with the current culture, the same culture Export's ToString
                        ' writes with.
                        _splitLevel_mm = CDbl(.InnerText)
                    Case "SplitSide"
                        ' Any other text, including "Omitted", leaves _splitSide unchanged.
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
    ''' Writes one GablePostList element for this single post, using the attribute and child names
    ''' Import reads, so an exported post can be read back by Import.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("GablePostList")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SectionName", _sectionName)
            .WriteAttributeString("Orientation", _columnOrientation_degrees.ToString())

            .WriteStartElement("StartCoords")
            ' Coordinates.Export writes into the StartCoords element opened just above, which is
            ' closed straight after.
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()

            ' SplitLevel and SplitSide are written together or not at all, so an unsplit post
            ' carries neither, whatever _splitLevel_mm holds.
            If _splitSide <> SplitSideTypes.Omitted Then
                .WriteElementString("SplitLevel", _splitLevel_mm.ToString())
                ' The enum's ToString gives "Outside" or "Inside", the exact strings Import
                ' matches, so renaming those members would stop exported files reading back.
                .WriteElementString("SplitSide", _splitSide.ToString())
            End If

            .WriteEndElement()
        End With

    End Sub

    ''' <summary>
    ''' Each extent is the smaller or larger of the two ends on one axis. For example, start x 6000
    ''' and end x 5800 give a minimum of 5800.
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
    ''' With start x 6000 and end x 5800 this returns 6000. Gable post lists use these values to
    ''' build the frame's overall extents.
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

End Class

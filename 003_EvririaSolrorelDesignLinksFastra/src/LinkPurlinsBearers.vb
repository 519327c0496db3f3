Imports System.Xml
Imports System.ComponentModel

Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
Imports Evriria.Solrorel.Design.Projects
''' <summary>
''' Holds one rafter as an id, a section name and two end points in millimetres. Every extent, slope
''' and hit test below is computed on demand from those two points, so changing either point changes
''' them all.
''' </summary>
Public Class JackRafter
    Private _memberId As String
    Private _sectionName As String

    ''' <summary>
    ''' Created up front so Import can read values straight into it without a null check; the
    ''' property setter may still replace it with another instance.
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
    ''' Front when the start lies at a smaller x than the end, and rear otherwise, including when
    ''' both ends share the same x; y and z play no part.
    ''' </summary>
    Public ReadOnly Property BayPosition() As BayPurlin.BayPositions
        Get
            If _startCoordinates_mm.x < _endCoordinates_mm.x Then
                Return BayPurlin.BayPositions.RightHand
            End If

            Return BayPurlin.BayPositions.LeftHand
        End Get
    End Property

    ''' <summary>
    ''' Reads one rafter element. Attribute names are matched exactly, and unrecognised attributes
    ''' and child elements are skipped. Any that are missing leave the field as it was, which is
    ''' Nothing for the strings on a new rafter.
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
                End Select
            End With
        Next

        'Process xml nodes
        For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    ' The coordinate values are taken from this child element's attributes, not
                    ' from its text.
                    Case "StartCoords"
                        _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)
                End Select
            End With
        Next
    End Sub
    ''' <summary>
    ''' Writes the rafter as its own JackRafterList element, the layout Import reads back.
    ''' Attributes go out before the child elements because XmlTextWriter rejects attributes once
    ''' element content has started.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("JackRafterList")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SectionName", _sectionName)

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
    ''' Builds the member's footprint as a rectangle one flange width wide and one member length
    ''' long, lays it along the line from p1 to p2, and reports whether the point falls inside it.
    ''' </summary>
    Public Function HitTest(ByVal point As PointF) As Boolean
        Using graphicsPath As New Drawing2D.GraphicsPath
        Using matrix As New Drawing2D.Matrix

        Dim p1 As PointF
        p1 = _startCoordinates_mm.ToPoint3DR.ToPointF
        Dim p2 As PointF
        p2 = _endCoordinates_mm.ToPoint3DR.ToPointF

        Dim universalSections As Sections.Sections = Sections.Sections.SharedInstance
        ' The section is looked up by name in the shared section table and cast to
        ' UniversalSection; the cast throws InvalidCastException if the entry is of another type.
        Dim universalSection As UniversalSection = DirectCast(universalSections.UniversalBeamSections(_sectionName), UniversalSection)

        Dim flangeWidth_mm As Single = universalSection.FlangeWidth_mm
        Dim memberLength_mm As Single = Line2DF.LengthF(p1, p2)

        ' The rectangle is first drawn axis-aligned from p1, and the matrix then moves and turns
        ' it. Example: p1 (0,0), length 1000 and flange 150 give y 0 to 150, which the translation
        ' moves to y -75 to 75. With a zero rotation, (500,50) is inside and (500,100) is not.
        Dim rect As New RectangleF(p1.X, p1.Y, memberLength_mm, flangeWidth_mm)
        With graphicsPath
            .StartFigure()
            .AddRectangle(rect)
            .CloseFigure()

            'Reposition the path so that p1 is at the middle of the rect's start edge
            matrix.Translate(0, -(rect.Height / 2))

            'Angle the rectangle along the angle of the line.
            matrix.RotateAt(Line2DF.AngleF(p1, p2), p1, Drawing2D.MatrixOrder.Append)
            ' The translation was added first and the rotation appended, so points are shifted
            ' before being turned about p1. In the reverse order the rectangle would be turned
            ' first and then shifted in plain y, leaving it off the line at any angle other than
            ' zero.
            .Transform(matrix)

            Return .IsVisible(point)
        End With
        End Using
        End Using
    End Function

    ''' <summary>
    ''' Signed: positive when the end is higher than the start.
    ''' </summary>
    Public ReadOnly Property RiseHeight_mm() As Double
        Get
            Return (_endCoordinates_mm.z - _startCoordinates_mm.z)
        End Get
    End Property
    ''' <summary>
    ''' Only the x run counts, so a member running purely in y has a rise length of zero.
    ''' </summary>
    Public ReadOnly Property RiseLength_mm() As Double
        Get
            Return Math.Abs(_endCoordinates_mm.x - _startCoordinates_mm.x)
        End Get
    End Property

    ''' <summary>
    ''' Divides the signed rise by the unsigned x run, so the sign follows z alone. Example: start
    ''' (0,0,0) and end (4000,0,1000) give Atan(0.25) = 14.04 degrees, and swapping the z values
    ''' gives -14.04. With equal x the result is ±90, or NaN if z also matches.
    ''' </summary>
    Public ReadOnly Property Pitch_degrees() As Double
        Get
            Return Math.Atan(RiseHeight_mm / RiseLength_mm) * (180 / Math.PI)
        End Get
    End Property

    'Slope Components
    Public Function PlanSlope_degrees() As Double
        ' The value comes from a Line3DR built from both end points.
        Dim line2DR As New Line3DR(_startCoordinates_mm.ToPoint3DR, _endCoordinates_mm.ToPoint3DR)
        With line2DR
            Return .AbsXYSlope_degreesR
        End With
    End Function
    ''' <summary>
    ''' Atan2 gives the plan direction from start to end, from -180 to 180 degrees, measured from +x
    ''' toward +y. Example: deltaX -1000 and deltaY 0 give 180; deltaX 0 and deltaY 1000 give 90;
    ''' coincident ends give 0.
    ''' </summary>
    Public Function PlanAngle_degrees() As Double
        Dim deltaX As Double = _endCoordinates_mm.x - _startCoordinates_mm.x
        Dim deltaY As Double = _endCoordinates_mm.y - _startCoordinates_mm.y
        Return Math.Atan2(deltaY, deltaX) * (180 / Math.PI)
    End Function
    ''' <summary>
    ''' Divides the rise in z by the signed y run, so the result stays within -90 to 90. Example:
    ''' deltaZ 500 and deltaY -1000 give Atan(-0.5) = -26.57. A zero run gives ±90, or NaN when z
    ''' also matches.
    ''' </summary>
    Public Function AlongSlope_degrees() As Double
        Dim deltaZ As Double = _endCoordinates_mm.z - _startCoordinates_mm.z
        Dim deltaY As Double = _endCoordinates_mm.y - _startCoordinates_mm.y
        Return Math.Atan(deltaZ / deltaY) * (180 / Math.PI)
    End Function
    ''' <summary>
    ''' Works like Pitch_degrees, except that the x run keeps its sign, so a rafter whose end lies
    ''' at lower x than its start reports the opposite sign.
    ''' </summary>
    Public Function AcrossSlope_degrees() As Double
        Dim deltaZ As Double = _endCoordinates_mm.z - _startCoordinates_mm.z
        Dim deltaX As Double = _endCoordinates_mm.x - _startCoordinates_mm.x
        Return Math.Atan(deltaZ / deltaX) * (180 / Math.PI)
    End Function
End Class

''' <summary>
''' Keeps rafters in insertion order, and the extents below range over every member. An empty list
''' returns Double.MaxValue for each minimum and Double.MinValue for each maximum, so a minimum
''' above its maximum means there are no members.
''' </summary>
Public Class JackRafterList
    Inherits System.Collections.CollectionBase

    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each storey As JackRafter In Me
                value = Math.Min(value, storey.MinimumXCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each storey As JackRafter In Me
                value = Math.Min(value, storey.MinimumYCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MaxValue
            For Each storey As JackRafter In Me
                value = Math.Min(value, storey.MinimumZCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each storey As JackRafter In Me
                value = Math.Max(value, storey.MaximumXCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each storey As JackRafter In Me
                value = Math.Max(value, storey.MaximumYCoordinate_mm)
            Next
            Return value
        End Get
    End Property
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim value As Double = Double.MinValue
            For Each storey As JackRafter In Me
                value = Math.Max(value, storey.MaximumZCoordinate_mm)
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Casts the stored entry back to JackRafter; an index outside 0 to Count - 1 throws
    ''' ArgumentOutOfRangeException from the underlying list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As JackRafter
        Get
            Return DirectCast(Me.List(index), JackRafter)
        End Get
    End Property
    ''' <summary>
    ''' Returns the index the rafter was stored at; the same rafter can be added more than once.
    ''' </summary>
    Public Function Add(ByVal value As JackRafter) As Integer
        Return MyBase.List.Add(value)
    End Function
    ''' <summary>
    ''' Handles one rafter element per call, so the reader calls it once for each element and the
    ''' list grows by one each time.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        Dim newMember As New JackRafter
        newMember.Import(sourceAttributes, sourceNodes)
        Add(newMember)
    End Sub
    ''' <summary>
    ''' Writes only the rafter elements, in list order, with no wrapping element; the caller opens
    ''' and closes any enclosing element.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            For Each rafter As JackRafter In Me
                rafter.Export(xmlTextWriter)
            Next
        End With
    End Sub
End Class


''' <summary>
''' Gives a property grid a read-only view of one rafter. Each getter reads the wrapped rafter when
''' it is called, so the grid shows current values, and the TypeConverter attribute hands property
''' ordering to JackRafterUISort.
''' </summary>
<TypeConverter(GetType(JackRafterUISort))> Public Class JackRafterUIAdaptor
    Private _jackRafter As JackRafter
    ''' <summary>
    ''' The rafter is kept as given; if it is Nothing, every getter throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal jackRafter As JackRafter)
        _jackRafter = jackRafter
    End Sub
    <DisplayName("Member ID")> Public ReadOnly Property MemberId() As String
        Get
            Return _jackRafter.MemberId()
        End Get
    End Property
    <DisplayName("Section Name")> Public ReadOnly Property SectionName() As String
        Get
            Return _jackRafter.SectionName()
        End Get
    End Property
    <DisplayName("Start Coordinates (mm)")> Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return _jackRafter.StartCoordinates_mm()
        End Get
    End Property
    <DisplayName("End Coordinates (mm)")> Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return _jackRafter.EndCoordinates_mm()
        End Get
    End Property
    <DisplayName("Pitch (degrees)")> Public ReadOnly Property Pitch_degrees() As Double
        Get
            Return _jackRafter.Pitch_degrees
        End Get
    End Property

    'PlanCluster
    <DisplayName("Plan Slope (degrees)")> Public ReadOnly Property PlanSlope_degrees() As Double
        Get
            Return _jackRafter.PlanSlope_degrees
        End Get
    End Property
    <DisplayName("Plan Angle (degrees)")> Public ReadOnly Property PlanAngle_degrees() As Double
        Get
            Return _jackRafter.PlanAngle_degrees
        End Get
    End Property
End Class
''' <summary>
''' The entries are property names, not DisplayName text, and must match them exactly.
''' Pitch_degrees, PlanSlope_degrees and PlanAngle_degrees are not listed, so BaseSorter decides
''' where they appear.
''' </summary>
Friend Class JackRafterUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"MemberId", "SectionName", "StartCoordinates_mm", "EndCoordinates_mm"}
    End Sub
End Class

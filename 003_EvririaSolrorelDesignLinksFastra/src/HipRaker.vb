Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
''' <summary>
''' One hip raker: a member identifier, a section name, and start and end coordinates in
''' millimetres. Its extents, orientation, slopes and a plan outline for hit-testing are all derived
''' from these.
''' </summary>
Public Class HipRaker
    Private _memberId, _sectionName As String
    ''' <summary>
    ''' Created by the constructor so that Import can fill them in place and a new raker's geometry
    ''' properties have objects to read.
    ''' </summary>
    Private _startCoordinates_mm, _endCoordinates_mm As Coordinates

    '* ------------------------------------------------------------------------------
    Public Property MemberId() As String

        Get
            Return _memberId
        End Get

        Set(ByVal Value As String)
            _memberId = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Public Property SectionName() As String
        Get
            Return _sectionName
        End Get

        Set(ByVal Value As String)
            _sectionName = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Public Property StartCoordinates_mm() As Coordinates
        Get
            Return _startCoordinates_mm
        End Get

        Set(ByVal Value As Coordinates)
            _startCoordinates_mm = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Public Property EndCoordinates_mm() As Coordinates
        Get
            Return _endCoordinates_mm
        End Get

        Set(ByVal Value As Coordinates)
            _endCoordinates_mm = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    '*  Placement
    '* ------------------------------------------------------------------------------
    Public ReadOnly Property BayPositionAlong() As Projects.BayPurlin.BayPositions
        Get
            ' Orientation along the building follows the direction of travel in y. Start y 0 to
            ' end y 6000 gives Back; start y 6000 to end y 0 gives Front; equal y values also give
            ' Front.
            If _startCoordinates_mm.y < _endCoordinates_mm.y Then
                Return Projects.BayPurlin.BayPositions.LeftHand
            Else
                Return Projects.BayPurlin.BayPositions.RightHand
            End If
        End Get
    End Property

    Public ReadOnly Property BayPositionAcross() As Projects.BayPurlin.BayPositions
        Get
            ' The same test on x decides the position across the building, again with equal values
            ' falling to Front.
            If _startCoordinates_mm.x < _endCoordinates_mm.x Then
                Return Projects.BayPurlin.BayPositions.LeftHand
            Else
                Return Projects.BayPurlin.BayPositions.RightHand
            End If
        End Get
    End Property

    '*-------------------------------------------------------------------------
    Public Sub New()
        _startCoordinates_mm = New Coordinates()
        _endCoordinates_mm = New Coordinates()
    End Sub

    '*-------------------------------------------------------------------------
    ' *  Import / Export
    '* ------------------------------------------------------------------------------
    Friend Sub [Import](ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        For Each attribute As XmlAttribute In sourceAttributes
            With attribute
                ' Only Id and SectionName are taken from the attributes; any attribute that is
                ' missing leaves its field unchanged.
                Select Case .Name
                    Case "Id"
                        _memberId = .InnerText

                    Case "SectionName"
                        _sectionName = .InnerText
                End Select
            End With
        Next

        For Each node As XmlNode In sourceNodes
            With node
                Select Case .Name
                    Case "StartCoords"
                        ' The coordinates come from the attributes of the StartCoords and
                        ' EndCoords child elements and are read into the objects made by the
                        ' constructor. A missing child leaves that end as constructed.
                        _startCoordinates_mm.Import(.Attributes)

                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)
                End Select
            End With
        Next
    End Sub

    '* ------------------------------------------------------------------------------
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' Each raker becomes a HipRakerList element with Id and SectionName attributes and
            ' StartCoords and EndCoords children, the same names that Import reads.
            .WriteStartElement("HipRakerList")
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

    '* ------------------------------------------------------------------------------
    '*  Properties (geometry)
    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' Extents are taken per axis from the two ends regardless of which end is the start,
            ' so a raker from x 6000 to x 0 reports 0 and 6000.
            Return Math.Min(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    '*  Hit testing
    '* ------------------------------------------------------------------------------
    Public Function HitTest(ByVal point As PointF) As Boolean
        Using gps As New GraphicsPath()
        Using X As New Drawing2D.Matrix()

        'Transform the co-ordinates from 3d to 2d.

        Dim startPoint_mm As Point3DR = _startCoordinates_mm.ToPoint3DR
        Dim Start As PointF = startPoint_mm.ToPointF
        Dim endPoint_mm As Point3DR = _endCoordinates_mm.ToPoint3DR
        Dim [End] As PointF = endPoint_mm.ToPointF

        Dim sectionCatalogue As Sections.Sections = Sections.Sections.SharedInstance
        ' The outline's thickness is the flange width of the section looked up by name in the
        ' shared catalogue's universal beam table, so the raker's section name has to be present
        ' there.
        Dim width_mm As Single = CType(sectionCatalogue.UniversalBeamSections(_sectionName), UniversalSection).FlangeWidth_mm
        Dim length_mm As Single = Line2DF.LengthF(Start, [End])
        ' Before it is moved, the rectangle starts at the start point and runs along +X for the
        ' plan length, lying wholly on one side of the member line.
        Dim rectangle As RectangleF = New RectangleF(Start.X, Start.Y, length_mm, width_mm)

        With gps
            .StartFigure()
            .AddRectangle(rectangle)
            .CloseFigure()
        End With

        ' The translation is applied first and the rotation is appended after it. The rectangle is
        ' therefore shifted by half its thickness to centre it on the line through Start, then
        ' turned about Start to the member's direction. A flange width of 200 gives a band 100
        ' either side of the axis.
        X.Translate(0, -rectangle.Height / 2)
        X.RotateAt(Line2DF.AngleF(Start, [End]), Start, MatrixOrder.Append)
        gps.Transform(X)

        ' The point has to be in the same 2D coordinates that ToPointF produces; points inside the
        ' turned rectangle count as hits.
        Return gps.IsVisible(point)
        End Using
        End Using
    End Function

    '* -----------------------------------------------------------------------------
    Public ReadOnly Property RiseHeight_mm() As Double
        Get
            ' Signed, so it is positive when the end is higher than the start: start z 5000 and
            ' end z 6500 give 1500.
            RiseHeight_mm = (_endCoordinates_mm.z - _startCoordinates_mm.z)
        End Get
    End Property

    '* -----------------------------------------------------------------------------
    Public ReadOnly Property RiseLength_mm() As Double
        Get
            ' Rise length should not include the height of the ridge relative to the eaves.
            RiseLength_mm = Math.Abs((_endCoordinates_mm.y - _startCoordinates_mm.y))
        End Get
    End Property

    '* -----------------------------------------------------------------------------
    Public ReadOnly Property Pitch_degrees() As Double
        Get
            ' Divides the signed rise by the unsigned y run, so only the rise sets the sign. A
            ' rise of 1500 over a y run of 3000 gives atan(0.5), about 26.57 degrees, whichever
            ' way y runs. With no y run, the division gives infinity and so 90 or -90 degrees, or
            ' NaN when the rise is also zero.
            Pitch_degrees = Math.Atan(RiseHeight_mm / RiseLength_mm) * 180 / Math.PI
        End Get
    End Property

    '* -----------------------------------------------------------------------------
    Public Function PlanSlope_degrees() As Double
        Dim hipRakerLine3DR As New Line3DR(_startCoordinates_mm.ToPoint3DR, _endCoordinates_mm.ToPoint3DR)
        With hipRakerLine3DR
            Return .AbsXYSlope_degreesR
        End With
    End Function

    '* -----------------------------------------------------------------------------
    Public Function PlanAngle_degrees() As Double
        Dim dx As Double = (_endCoordinates_mm.x - _startCoordinates_mm.x)
        Dim dy As Double = (_endCoordinates_mm.y - _startCoordinates_mm.y)

        ' Atan2 gives the plan direction from start to end between -180 and 180 degrees, measured
        ' from +X towards +Y. For example, dx 0 and dy 3000 give 90, and dx -3000 and dy 0 give
        ' 180.
        Return Math.Atan2(dy, dx) * 180 / Math.PI
    End Function

    '* -----------------------------------------------------------------------------
    Public Function AlongSlope_degrees() As Double
        Dim riseHeight_mm As Double = (_endCoordinates_mm.z - _startCoordinates_mm.z)
        ' Unlike RiseLength_mm, this run keeps its sign, so the result turns negative when y
        ' decreases. A rise of 1500 over dy -3000 gives about -26.57 degrees, where Pitch_degrees
        ' gives +26.57.
        Dim along_mm As Double = (_endCoordinates_mm.y - _startCoordinates_mm.y)
        Dim slope As Double = Math.Atan(riseHeight_mm / along_mm)

        Return slope * 180 / Math.PI
    End Function

    '* -----------------------------------------------------------------------------
    Public Function AcrossSlope_degrees() As Double
        Dim riseHeight_mm As Double = (_endCoordinates_mm.z - _startCoordinates_mm.z)
        ' The same calculation using the x run, so it measures the slope across the building. An x
        ' run of zero gives 90 or -90 degrees, or NaN when the rise is also zero.
        Dim across_mm As Double = (_endCoordinates_mm.x - _startCoordinates_mm.x)
        Dim slope As Double = Math.Atan(riseHeight_mm / across_mm)

        Return slope * 180 / Math.PI
    End Function
End Class

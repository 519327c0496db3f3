Imports System.Xml
Imports System.ComponentModel
Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Holds one roof rafter as two end points in millimetres, a section name and a member type. It
''' reads and writes the rafter as one XML element, and derives bounding-box extents, slopes,
''' angles and a screen hit test from the two points.
''' </summary>
Public Class Rafter
  Implements IComparable

  ''' <summary>
  ''' XML carries these members as the fixed texts in Import and Export, not as these numbers. A
  ''' new rafter has 0 (LHRafter) until Import sets a type.
  ''' </summary>
  Public Enum MemberTypes
    LHRafter = 0
    RHRafter = 1
    MonopitchRafter = 2
    FlatLHRafter = 3
    FlatCentralRafter = 4
    FlatRHRafter = 5
    MansardLHRafter1 = 6
    MansardLHRafter2 = 7
    MansardRHRafter1 = 8
    MansardRHRafter2 = 9
  End Enum

  Private _memberId As String
  Private _sectionName As String
  ''' <summary>
  ''' Both coordinate objects are created at construction so Import can fill them in place on a
  ''' fresh rafter.
  ''' </summary>
  Private _startCoordinates_mm As Coordinates = New Coordinates
  Private _endCoordinates_mm As Coordinates = New Coordinates
  Private _memberType As MemberTypes

  ''' <summary>
  ''' The MemberId comes in text form. It might be integer(required for Autospec) or not if coming out of Portal or some other fascist has been applied
  ''' </summary>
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

  Public Property MemberType() As MemberTypes
    Get
      Return _memberType
    End Get
    Set(ByVal Value As MemberTypes)
      _memberType = Value
    End Set
  End Property

  ''' <summary>
  ''' Determine the Bay Position for a Rafter on the basis of the MemberType property
  ''' </summary>
  Public ReadOnly Property BayPosition() As BayPurlin.BayPositions
    Get
      ' Only the side matters here. MonopitchRafter and FlatCentralRafter fall to Case Else and
      ' report LH, so a bay search for LH can return a monopitch rafter.
      Select Case _memberType
        Case MemberTypes.LHRafter, MemberTypes.FlatLHRafter, MemberTypes.MansardLHRafter1, MemberTypes.MansardLHRafter2
          Return Projects.BayPurlin.BayPositions.LeftHand
        Case MemberTypes.RHRafter, MemberTypes.FlatRHRafter, MemberTypes.MansardRHRafter1, MemberTypes.MansardRHRafter2
          Return Projects.BayPurlin.BayPositions.RightHand
        Case Else
          Return Projects.BayPurlin.BayPositions.LeftHand
      End Select
    End Get
  End Property

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Reads the Id and SectionName attributes and the StartCoords, EndCoords and MemberType
  ''' children. Any other name is skipped, and a missing one leaves its field as it was.
  ''' </summary>
  Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
    Dim sourceAttribute As XmlAttribute
    Dim sourceNode As XmlNode

    For Each sourceAttribute In sourceAttributes
      With sourceAttribute
        Select Case .Name
          Case "Id"
            _memberId = .InnerText
          Case "SectionName"
            _sectionName = .InnerText
        End Select
      End With
    Next sourceAttribute

    For Each sourceNode In sourceNodes
      With sourceNode
        Select Case .Name
          Case "StartCoords"
            _startCoordinates_mm.Import(.Attributes)
          Case "EndCoords"
            _endCoordinates_mm.Import(.Attributes)
          Case "MemberType"
            ' The text must match one of these exactly. Unrecognised text leaves _memberType
            ' unchanged, which on a new rafter means LHRafter.
            Select Case .InnerText
              Case "LH Rafter"
                _memberType = MemberTypes.LHRafter
              Case "RH Rafter"
                _memberType = MemberTypes.RHRafter
              Case "Monopitch Rafter"
                _memberType = MemberTypes.MonopitchRafter
              Case "Flat LH Rafter"
                _memberType = MemberTypes.FlatLHRafter
              Case "Flat Central Rafter"
                _memberType = MemberTypes.FlatCentralRafter
              Case "Flat RH Rafter"
                _memberType = MemberTypes.FlatRHRafter
              Case "Mansard LH Rafter 1"
                _memberType = MemberTypes.MansardLHRafter1
              Case "Mansard LH Rafter 2"
                _memberType = MemberTypes.MansardLHRafter2
              Case "Mansard RH Rafter 1"
                _memberType = MemberTypes.MansardRHRafter1
              Case "Mansard RH Rafter 2"
                _memberType = MemberTypes.MansardRHRafter2
            End Select
        End Select
      End With
    Next sourceNode
  End Sub

  ''' <summary>
  ''' Writes this rafter as one element named RafterList. The MemberType texts match those Import
  ''' accepts, so the output reads back to the same type.
  ''' </summary>
  Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
    With xmlTextWriter
      .WriteStartElement("RafterList")
      ' Attributes are written before any child element starts, because XmlTextWriter rejects
      ' attributes once element content has begun. A Nothing id or section name is written as an
      ' empty attribute and reads back as an empty string.
      .WriteAttributeString("Id", _memberId)
      .WriteAttributeString("SectionName", _sectionName)
      .WriteStartElement("StartCoords")
      _startCoordinates_mm.Export(xmlTextWriter)
      .WriteEndElement()
      .WriteStartElement("EndCoords")
      _endCoordinates_mm.Export(xmlTextWriter)
      .WriteEndElement()
      Select Case _memberType
        Case MemberTypes.LHRafter
          .WriteElementString("MemberType", "LH Rafter")
        Case MemberTypes.RHRafter
          .WriteElementString("MemberType", "RH Rafter")
        Case MemberTypes.MonopitchRafter
          .WriteElementString("MemberType", "Monopitch Rafter")
        Case MemberTypes.FlatLHRafter
          .WriteElementString("MemberType", "Flat LH Rafter")
        Case MemberTypes.FlatCentralRafter
          .WriteElementString("MemberType", "Flat Central Rafter")
        Case MemberTypes.FlatRHRafter
          .WriteElementString("MemberType", "Flat RH Rafter")
        Case MemberTypes.MansardLHRafter1
          .WriteElementString("MemberType", "Mansard LH Rafter 1")
        Case MemberTypes.MansardLHRafter2
          .WriteElementString("MemberType", "Mansard LH Rafter 2")
        Case MemberTypes.MansardRHRafter1
          .WriteElementString("MemberType", "Mansard RH Rafter 1")
        Case MemberTypes.MansardRHRafter2
          .WriteElementString("MemberType", "Mansard RH Rafter 2")
      End Select
      .WriteEndElement()
    End With
  End Sub

#Region "3D Bounding Box"
  ''' <summary>
  ''' Each extent takes the smaller or larger end point on one axis, giving an axis-aligned box
  ''' that RafterList combines across all its rafters.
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

#End Region

  ''' <summary>
  ''' Tests whether a screen point falls on the rafter drawn as a band. The band is as long as the
  ''' distance between the two projected end points and as wide as the section's FlangeWidth_mm,
  ''' lying along the member and centred on its axis.
  ''' </summary>
  Public Function HitTest(ByVal point As PointF) As Boolean
    Dim hitPath As GraphicsPath = New GraphicsPath
    Dim transformMatrix As Matrix = New Matrix
    Dim xMin As Point3DR = _startCoordinates_mm.ToPoint3DR
    Dim xMinF As PointF = xMin.ToPointF
    Dim xMax As Point3DR = _endCoordinates_mm.ToPoint3DR
    Dim xMaxF As PointF = xMax.ToPointF
    Dim sectionData As Global.Evriria.Solrorel.Sections.Sections = Global.Evriria.Solrorel.Sections.Sections.SharedInstance
    ' The width comes from looking up _sectionName among the UniversalBeamSections of the shared
    ' section data.
    Dim depth As Single = CType(sectionData.UniversalBeamSections.Item(_sectionName), UniversalSection).FlangeWidth_mm
    Dim beamLength As Single = Line2DF.LengthF(xMinF, xMaxF)
    ' The rectangle is first laid out unrotated. It runs along +X from the start point with its
    ' top edge on the axis, and the matrix below moves it into place.
    Dim drawRectangle As RectangleF = New RectangleF(xMinF.X, xMinF.Y, beamLength, depth)

    With hitPath
      .StartFigure()
      .AddRectangle(drawRectangle)
      .CloseFigure()
    End With

    With transformMatrix
      ' Translate uses the default prepend order and RotateAt is appended. Points are therefore
      ' shifted by minus half the width in Y first, then turned about the start point. With a
      ' width of 10, the band spans -5 to +5 about the axis before rotation.
      .Translate(0.0F, -(drawRectangle.Height / 2.0F))
      .RotateAt(Line2DF.AngleF(xMinF, xMaxF), xMinF, MatrixOrder.Append)
    End With

    hitPath.Transform(transformMatrix)

    ' IsVisible tests the filled interior, so any point inside the band counts as a hit.
    HitTest = hitPath.IsVisible(point)
    hitPath.Dispose()
    transformMatrix.Dispose()
  End Function

  ''' <summary>
  ''' CType to Integer rounds halves to the even neighbour, so 2500.5 gives 2500 and 2501.5 gives
  ''' 2502. An x outside the Integer range throws OverflowException.
  ''' </summary>
  Public ReadOnly Property DistanceAlongBuilding_mm() As Integer
    Get
      Return CType(_startCoordinates_mm.x, Integer)
    End Get
  End Property

  ''' <summary>
  ''' The rise is signed, so an end lower than the start gives a negative rise and a negative
  ''' Pitch_degrees.
  ''' </summary>
  Public ReadOnly Property RiseHeight_mm() As Double
    Get
      Return _endCoordinates_mm.z - _startCoordinates_mm.z
    End Get
  End Property

  ''' <summary>
  ''' The run is measured in Y only and made positive, so the Y direction never changes the pitch
  ''' sign and any X offset is ignored.
  ''' </summary>
  Public ReadOnly Property RiseLength_mm() As Double
    Get
      Return Math.Abs(_endCoordinates_mm.y - _startCoordinates_mm.y)
    End Get
  End Property

  Public ReadOnly Property Pitch_degrees() As Double
    Get
      ' A rise of 1000 over a run of 4000 gives Atan(0.25), which is 14.04 degrees. A zero run
      ' gives an infinite ratio and plus or minus 90, or NaN when the rise is also zero.
      Return Math.Atan(RiseHeight_mm / RiseLength_mm) * (180.0 / Math.PI)
    End Get
  End Property

  ''' <summary>
  ''' Builds a line from the two end points and returns whatever Line3DR.AbsXYSlope_degreesR
  ''' reports for it.
  ''' </summary>
  Public Function PlanSlope_degrees() As Double
    Dim g As Line3DR = New Line3DR(_startCoordinates_mm.ToPoint3DR, _endCoordinates_mm.ToPoint3DR)

    With g
      PlanSlope_degrees = .AbsXYSlope_degreesR()
    End With
  End Function

  Public Function PlanAngle_degrees() As Double
    Dim deltaX As Double = _endCoordinates_mm.x - _startCoordinates_mm.x
    Dim deltaY As Double = _endCoordinates_mm.y - _startCoordinates_mm.y

    ' Atan2 keeps the quadrant, giving -180 to 180 degrees in plan measured from +X towards +Y.
    ' For example, deltaX 0 with deltaY 5000 gives 90, and deltaX -3000 with deltaY 0 gives 180.
    PlanAngle_degrees = Math.Atan2(deltaY, deltaX) * (180.0 / Math.PI)
  End Function

  Public Function AlongSlope_degrees() As Double
    Dim deltaZ As Double = _endCoordinates_mm.z - _startCoordinates_mm.z
    Dim deltaY As Double = _endCoordinates_mm.y - _startCoordinates_mm.y

    ' The plain ratio keeps the result within -90 to 90 and loses the Y direction. DeltaZ 500
    ' with deltaY -5000 gives -5.71 here but 174.29 from AlongAngle_degrees. A zero deltaY gives
    ' plus or minus 90, or NaN if deltaZ is also zero.
    AlongSlope_degrees = Math.Atan(deltaZ / deltaY) * (180 / Math.PI)
  End Function

  Public Function AlongAngle_degrees() As Double
    Dim deltaY As Double = _endCoordinates_mm.y - _startCoordinates_mm.y
    Dim deltaZ As Double = _endCoordinates_mm.z - _startCoordinates_mm.z

    AlongAngle_degrees = Math.Atan2(deltaZ, deltaY) * (180 / Math.PI)
  End Function

  Public Function AcrossSlope_degrees() As Double
    Dim deltaZ As Double = _endCoordinates_mm.z - _startCoordinates_mm.z
    Dim deltaX As Double = _endCoordinates_mm.x - _startCoordinates_mm.x

    ' Uses the same plain-ratio form in the X-Z plane, limited to -90 to 90. A zero deltaX gives
    ' plus or minus 90, or NaN.
    AcrossSlope_degrees = Math.Atan(deltaZ / deltaX) * (180.0 / Math.PI)
  End Function

  ''' <summary>
  ''' Orders rafters ascending by the higher of their two Y values. If this rafter reaches 6000
  ''' and the other 4000, the result is positive and this one sorts after. Anything not a Rafter,
  ''' including Nothing, throws ArgumentException.
  ''' </summary>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    If TypeOf obj Is Rafter Then
      Dim p1 As Double
      Dim p2 As Double

      With CType(obj, Rafter)
        p1 = Math.Max(.StartCoordinates_mm.y, .EndCoordinates_mm.y)
      End With
      p2 = Math.Max(_startCoordinates_mm.y, _endCoordinates_mm.y)
      Return p2.CompareTo(p1)
    Else
      Throw New ArgumentException("object is not a rafter")
    End If
  End Function
End Class

''' <summary>
''' Typed collection of rafters built one XML element at a time. It offers whole-roof extents,
''' lookups by index, member id or bay, and the next free numeric id.
''' </summary>
Public Class RafterList
  Inherits CollectionBase

  ''' <summary>
  ''' Each call appends exactly one new rafter and does not check whether the id already exists.
  ''' </summary>
  Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
    Dim newRafter As Rafter = New Rafter

    newRafter.Import(sourceAttributes, sourceNodes)
    Add(newRafter)
  End Sub

  ''' <summary>
  ''' Writes each rafter in list order and adds no enclosing element, so the rafters land inside
  ''' whatever element the writer has open.
  ''' </summary>
  Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
    Dim currentRafter As Rafter

    With xmlTextWriter
      For Each currentRafter In Me
        currentRafter.Export(xmlTextWriter)
      Next currentRafter
    End With
  End Sub

#Region "3D Bounding Box"
  ''' <summary>
  ''' Each list extent starts from the opposite Double extreme and folds in every rafter. An empty
  ''' list therefore returns Double.MaxValue for the minima and Double.MinValue for the maxima,
  ''' leaving each minimum above its maximum.
  ''' </summary>
  Public ReadOnly Property MinimumXCoordinate_mm() As Double
    Get
      Dim minX As Double = Double.MaxValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        minX = Math.Min(minX, currentRafter.MinimumXCoordinate_mm)
      Next currentRafter
      Return minX
    End Get
  End Property

  Public ReadOnly Property MinimumYCoordinate_mm() As Double
    Get
      Dim minY As Double = Double.MaxValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        minY = Math.Min(minY, currentRafter.MinimumYCoordinate_mm)
      Next currentRafter
      Return minY
    End Get
  End Property

  Public ReadOnly Property MinimumZCoordinate_mm() As Double
    Get
      Dim minZ As Double = Double.MaxValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        minZ = Math.Min(minZ, currentRafter.MinimumZCoordinate_mm)
      Next currentRafter
      Return minZ
    End Get
  End Property

  Public ReadOnly Property MaximumXCoordinate_mm() As Double
    Get
      Dim maxX As Double = Double.MinValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        maxX = Math.Max(maxX, currentRafter.MaximumXCoordinate_mm)
      Next currentRafter
      Return maxX
    End Get
  End Property

  Public ReadOnly Property MaximumYCoordinate_mm() As Double
    Get
      Dim maxY As Double = Double.MinValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        maxY = Math.Max(maxY, currentRafter.MaximumYCoordinate_mm)
      Next currentRafter
      Return maxY
    End Get
  End Property

  Public ReadOnly Property MaximumZCoordinate_mm() As Double
    Get
      Dim maxZ As Double = Double.MinValue
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        maxZ = Math.Max(maxZ, currentRafter.MaximumZCoordinate_mm)
      Next currentRafter
      Return maxZ
    End Get
  End Property
#End Region

  Default Public ReadOnly Property Item(ByVal index As Integer) As Rafter
    Get
      ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from CollectionBase.
      Item = CType(List.Item(index), Rafter)
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal memberId As String) As Rafter
    Get
      Dim currentRafter As Rafter

      ' Linear search that returns the first rafter with an equal MemberId, or Nothing when none
      ' matches, so a duplicate id is never returned.
      For Each currentRafter In Me
        If currentRafter.MemberId = memberId Then
          Return currentRafter
        End If
      Next currentRafter
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Find the first rafter with the given bay position that lies within the given bay.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal Origin_mm As Point3DF, ByVal frameWidth_mm As Single, ByVal bayOrigin_mm As Point3DF, ByVal bayPosition As BayPurlin.BayPositions) As Rafter
    Get
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        With currentRafter
          '
          ' * y must lie between top of bay and bottom of bay.
          '
          If .BayPosition = bayPosition Then
            ' The start X must lie strictly within 2 mm of the bay origin. The end X is not
            ' tested.
            If Math.Abs(.StartCoordinates_mm.x - bayOrigin_mm.X) < 2 Then
              ' Both end Y values must lie in a band widened by 1 mm, taking its low edge from
              ' bayOrigin_mm and its high edge from Origin_mm plus frameWidth_mm. With both
              ' origins at 0 and a width of 20000, the band is -1 to 20001. The first rafter
              ' passing every test is returned.
              If (.StartCoordinates_mm.y >= bayOrigin_mm.Y - 1.0F) AndAlso _
                  (.StartCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F)) AndAlso _
                  (.EndCoordinates_mm.y >= bayOrigin_mm.Y - 1.0F) AndAlso _
                  (.EndCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F)) Then
                Return currentRafter
              End If
            End If
          End If
        End With
      Next currentRafter
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Adds the rafter and returns the index it was stored at. Nothing stops the same rafter or id
  ''' being added twice.
  ''' </summary>
  Public Overloads Function Add(ByVal value As Rafter) As Integer
    Return List.Add(value)
  End Function

  ''' <summary>
  ''' Returns one more than the largest id, starting from 0, so an empty list gives "1" and ids 3,
  ''' 7 and 5 give "8". Every MemberId must convert to Integer, and a non-numeric id makes CType
  ''' throw InvalidCastException.
  ''' </summary>
  Public ReadOnly Property NextUniqueID() As String
    Get
      Dim nextID As Integer = 0
      Dim currentRafter As Rafter

      For Each currentRafter In Me
        With currentRafter
          If (CType(.MemberId, Integer) > nextID) Then
            nextID = CType(.MemberId, Integer)
          End If
        End With
      Next currentRafter
      Return CStr(nextID + 1)
    End Get
  End Property

End Class

''' <summary>
''' Read-only wrapper that shows one rafter in a property display under the DisplayName labels.
''' Each getter reads the wrapped rafter afresh, so later edits to the rafter show through.
''' </summary>
<TypeConverter(GetType(RafterUISort))> _
Public Class RafterUIAdaptor
  Private _rafter As Rafter

  Public Sub New(ByVal rafter As Rafter)
    _rafter = rafter
  End Sub

  <DisplayName("Member ID")> _
  Public ReadOnly Property MemberId() As String
    Get
      Return _rafter.MemberId
    End Get
  End Property

  <DisplayName("Section Name")> _
  Public ReadOnly Property SectionName() As String
    Get
      Return _rafter.SectionName
    End Get
  End Property

  <DisplayName("Start Coordinates (mm)")> _
  Public ReadOnly Property StartCoordinates_mm() As Coordinates
    Get
      Return _rafter.StartCoordinates_mm
    End Get
  End Property

  <DisplayName("End Coordinates (mm)")> _
  Public ReadOnly Property EndCoordinates_mm() As Coordinates
    Get
      Return _rafter.EndCoordinates_mm
    End Get
  End Property

  <DisplayName("Member Type")> _
  Public ReadOnly Property MemberType() As Rafter.MemberTypes
    Get
      Return _rafter.MemberType
    End Get
  End Property

  <DisplayName("Pitch (degrees)")> _
  Public ReadOnly Property Pitch_degrees() As Double
    Get
      Return _rafter.Pitch_degrees
    End Get
  End Property

  <DisplayName("Plan Slope (degrees)")> _
  Public ReadOnly Property PlanSlope_degrees() As Double
    Get
      Return _rafter.PlanSlope_degrees()
    End Get
  End Property

  <DisplayName("Plan Angle (degrees)")> _
  Public ReadOnly Property PlanAngle_degrees() As Double
    Get
      Return _rafter.PlanAngle_degrees()
    End Get
  End Property

  <DisplayName("Along Angle (degrees)")> _
  Public ReadOnly Property AlongAngle_degrees() As Double
    Get
      Return _rafter.AlongAngle_degrees()
    End Get
  End Property

  <DisplayName("Along Slope (degrees)")> _
  Public ReadOnly Property AlongSlope_degrees() As Double
    Get
      Return _rafter.AlongSlope_degrees()
    End Get
  End Property

End Class

Class RafterUISort
  Inherits BaseSorter

  Public Sub New()
    MyBase.New()
    ' An upper bound of 4 gives these five names, and the derived angle properties are not among
    ' them.
    SortOrder = New String(4) {"MemberId", "SectionName", "StartCoordinates_mm", "EndCoordinates_mm", "MemberType"}
  End Sub

End Class

Imports Evriria.Configuration

Imports Evriria.Drawing
Imports Evriria.Sections
Imports Evriria.Sections.DimensionCodes
Imports System.Xml

Public Class Purlin

    ''' <summary>
    ''' Owning Purlins collection. Its Parent.ParentMember and Parent.ParentMemberId are read by
    ''' SetStartAndEndSupportMembers and the Position methods, so it must be set before any of
    ''' them run.
    ''' </summary>
    Private _parent As Purlins
    Private _memberId As String
    ''' <summary>
    ''' Each positioning method splits this into two parts using the support slope: a sine part
    ''' added to the plan distance and a cosine part added to Z. For example, 100 on a 30 degree
    ''' slope gives 50 and 86.6.
    ''' </summary>
    Private _sheetingDimension_mm As Double
    ''' <summary>
    ''' Read from and written to the DistAlongMember attribute. The Position methods overwrite
    ''' it with the slope distance along whichever support is the parent member.
    ''' </summary>
    Private _distanceAlongMember_mm As Double
    ''' <summary>
    ''' Created up front so Import can call Import on it directly. The Position methods replace
    ''' the object with a new Coordinates instead of editing the existing one.
    ''' </summary>
    Private _startCoordinates_mm As New Coordinates
    Private _endCoordinates_mm As New Coordinates
    Private _sectionSize As New SectionSize
    ''' <summary>
    ''' The constructor gives this collection a back reference to the purlin. Replacing it
    ''' through the SupportMembers setter does not set that Parent.
    ''' </summary>
    Private _supportMembers As New SupportMembers
    Private _stayMembers As New StayMembers
    Private _antiSagComponents As New AntiSagComponents
    ''' <summary>
    ''' Declared without a type, so it holds Object. It is set to a Rafter, HipRaker or
    ''' JackRafter by either SetStartAndEndSupportMembers overload and stays Nothing until a hit
    ''' test or an explicit call assigns it.
    ''' </summary>
    Private _purlinStartSupportMember
    ''' <summary>
    ''' Same as the start field, but for the support found under the purlin's end point. The
    ''' Position methods do nothing while either field is Nothing.
    ''' </summary>
    Private _purlinEndSupportMember

    Public Property Parent() As Purlins
        Get
            Return _parent
        End Get
        Set(ByVal value As Purlins)
            _parent = value
        End Set
    End Property

    Public Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal value As String)
            _memberId = value
        End Set
    End Property

    Public Property SheetingDimension_mm() As Double
        Get
            Return _sheetingDimension_mm
        End Get
        Set(ByVal value As Double)
            _sheetingDimension_mm = value
        End Set
    End Property

    Public Property DistanceAlongMember_mm() As Double
        Get
            Return _distanceAlongMember_mm
        End Get
        Set(ByVal value As Double)
            _distanceAlongMember_mm = value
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

    Public Property SectionSize() As SectionSize
        Get
            Return _sectionSize
        End Get
        Set(ByVal value As SectionSize)
            _sectionSize = value
        End Set
    End Property

    Public Property SupportMembers() As SupportMembers
        Get
            Return _supportMembers
        End Get
        Set(ByVal value As SupportMembers)
            _supportMembers = value
        End Set
    End Property

    Public Property StayMembers() As StayMembers
        Get
            Return _stayMembers
        End Get
        Set(ByVal value As StayMembers)
            _stayMembers = value
        End Set
    End Property

    Public Property AntiSagComponents() As AntiSagComponents
        Get
            Return _antiSagComponents
        End Get
        Set(ByVal value As AntiSagComponents)
            _antiSagComponents = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the untyped field as Object. Callers must check its runtime type before using
    ''' member-specific data.
    ''' </summary>
    Public ReadOnly Property PurlinStartSupportMember()
        Get
            Return _purlinStartSupportMember
        End Get
    End Property

    Public ReadOnly Property PurlinEndSupportMember()
        Get
            Return _purlinEndSupportMember
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the angle from the plan start point to the plan end point equals
    ''' exactly -90 or 0. Every other angle returns the Boolean default, False.
    ''' </summary>
    Public ReadOnly Property BackOfWebOnLeft As Boolean
        Get
            Dim angleR As Double = Line2DF.AngleR(_startCoordinates_mm.ToPoint2DR, _endCoordinates_mm.ToPoint2DR)
            If angleR = -90 Or angleR = 0 Then
                Return True
            End If
        End Get
    End Property


    Public Sub New()

        ' Links the support collection back to this purlin when the purlin is created.
        _supportMembers.Parent = Me

    End Sub

    ''' <summary>
    ''' Reads scalars from the element's attributes and child objects from its child nodes.
    ''' Unknown names are ignored. It then resolves the supports from the coordinates just read.
    ''' </summary>
    Friend Sub Import(ByVal parent As Purlins, ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)

        For Each attribute As XmlAttribute In sourceAttributes
            With attribute
                Select Case .Name
                    Case "Id" : _memberId = .InnerText
                    ' The implicit String to Double conversion uses the current culture,
                    ' matching the culture-dependent ToString used in Export. Non-numeric text
                    ' raises a conversion error.
                    Case "SheetingDim" : _sheetingDimension_mm = .InnerText
                    Case "DistAlongMember" : _distanceAlongMember_mm = .InnerText
                End Select
            End With
        Next
        For Each node As XmlNode In sourceNodes
            With node
                Select Case .Name
                    Case "StartCoords" : _startCoordinates_mm.Import(.Attributes)
                    Case "EndCoords" : _endCoordinates_mm.Import(.Attributes)
                    Case "SectionSize" : _sectionSize.Import(.Attributes)
                    ' Called once for each SupportMemberId node, with the id text of that
                    ' node.
                    Case "SupportMemberId" : _supportMembers.Import(.InnerText)
                    Case "StayMemberId" : _stayMembers.Import(.InnerText)
                    Case "AntiSagComponents" : _antiSagComponents.Import(.Attributes)
                End Select
            End With
        Next
        ' This must run after the loop because the hit tests need the imported coordinates and
        ' support members. It also needs _parent to be the passed collection's chain; the
        ' parent argument is not stored here.
        SetStartAndEndSupportMembers()

    End Sub

    ''' <summary>
    ''' Writes one element per purlin, in the same shape that Import reads: three attributes,
    ''' wrapped StartCoords and EndCoords elements, then the child objects, which write their
    ''' own elements.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

        With xmlTextWriter
            ' Each purlin is written as an element named Purlins. The caller is responsible
            ' for any enclosing element.
            .WriteStartElement("Purlins")
            .WriteAttributeString("Id", _memberId)
            .WriteAttributeString("SheetingDim", _sheetingDimension_mm.ToString)
            .WriteAttributeString("DistAlongMember", _distanceAlongMember_mm.ToString)
            .WriteStartElement("StartCoords")
            ' Coordinates.Export writes only content inside the wrapper element opened here.
            ' Import reads the same wrapper by its attributes.
            _startCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()
            .WriteStartElement("EndCoords")
            _endCoordinates_mm.Export(xmlTextWriter)
            .WriteEndElement()
            ' No wrapper is written for these four, so each Export call writes its own
            ' element. Import matches them by the names SectionSize, SupportMemberId,
            ' StayMemberId and AntiSagComponents.
            _sectionSize.Export(xmlTextWriter)
            _supportMembers.Export(xmlTextWriter)
            _stayMembers.Export(xmlTextWriter)
            _antiSagComponents.Export(xmlTextWriter)
            .WriteEndElement()
        End With

    End Sub

    ''' <summary>
    ''' The six Minimum and Maximum properties give the purlin's axis-aligned bounding box. They
    ''' do not depend on which end is the start. For example, start x 3000 and end x 1000 give a
    ''' minimum of 1000 and a maximum of 3000.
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
    ''' Assigns both supports directly, with no hit test and no type check. Any object is
    ''' accepted, but the Position methods only recognise Rafter, HipRaker and JackRafter.
    ''' </summary>
    Public Sub SetStartAndEndSupportMembers(ByVal startSupport, ByVal endSupport)
        'this function sets the start and end members so they are determinable by the Fastrak filer 
        'it is important that the Purlin line start and end points match the startpoint and endpoint of the start and end support member respectively.

        _purlinStartSupportMember = startSupport
        _purlinEndSupportMember = endSupport

    End Sub

    Public Sub SetStartAndEndSupportMembers()
        'this function sets the start and end members so they are determinable by the Fastrak filer 
        'it is important that the Purlin line start and end points match the startpoint and endpoint of the start and end support member respectively.

        Dim refMemb = _parent.Parent.ParentMember
        Dim supMemb As SupportMember = Nothing

        ' Matching on the full runtime type name means a subclass of these types will not
        ' match. In that case it is skipped silently.
        Select Case refMemb.GetType.ToString  'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"

                Dim r = DirectCast(refMemb, Rafter)
                With r
                    ' HitTest is given the 3D point converted to a PointF. If neither end
                    ' hits, the fields keep whatever value they already held, possibly
                    ' Nothing.
                    If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                    If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                End With

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"

                Dim r = DirectCast(refMemb, HipRaker)
                With r
                    If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                    If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                End With

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"

                Dim r = DirectCast(refMemb, JackRafter)
                With r
                    If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                    If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                End With

        End Select

        'Set the start and end support members that match the start and end points on the purlin
        'Need to modify the start and end support members. Did not have to do for PositionFromNormalDistanceAlongSupport
        For Each st As SupportMember In Me.SupportMembers

            ' Every listed support member is then hit tested in turn. A later hit overwrites
            ' an earlier one, so the last matching member in the collection wins for each end,
            ' even over the parent member tested above.
            refMemb = st.Member

            Select Case refMemb.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
                Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                    Dim s = DirectCast(refMemb, Rafter)

                    With s
                        If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                        If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                    End With

                Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                    Dim s = DirectCast(refMemb, HipRaker)

                    With s
                        If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                        If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                    End With

                Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                    Dim s = DirectCast(refMemb, JackRafter)

                    With s
                        If .HitTest(_startCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinStartSupportMember = refMemb
                        If .HitTest(_endCoordinates_mm.ToPoint3DR.ToPointF) Then _purlinEndSupportMember = refMemb
                    End With

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Delegates to Line3DR for the plan slope, in degrees, of the line from start to end. Z
    ''' plays no part in the name of the call, but the full 3D points are passed.
    ''' </summary>
    Public Function PlanSlope_degrees() As Double

        Dim labelLine As New Line3DR(_startCoordinates_mm.ToPoint3DR, _endCoordinates_mm.ToPoint3DR)

        With labelLine
            PlanSlope_degrees = .AbsXYSlope_degreesR
        End With

    End Function

    ''' <summary>
    ''' Despite the variable names, hypot holds the Y difference and opposite the X difference.
    ''' The result is the Atan2 angle from +X in degrees, in the range -180 to 180.
    ''' </summary>
    Public Function PlanAngle_degrees() As Double
        Dim hypot, opposite As Double

        opposite = _endCoordinates_mm.x - _startCoordinates_mm.x
        hypot = _endCoordinates_mm.y - _startCoordinates_mm.y

        ' For example, start (0,0) and end (0,1000) give Atan2(1000,0), which is 90 degrees;
        ' end (-1000,0) gives 180.
        PlanAngle_degrees = Math.Atan2(hypot, opposite) * (180 / Math.PI)

    End Function

    ''' <summary>
    ''' The in-plan part of the sheeting dimension. For example, a slope of 0.5236 radians (30
    ''' degrees) with 100 gives 50. It is zero on a flat support.
    ''' </summary>
    Public Function SheetingDimensionOffsetLength_mm(ByVal supportSlope_radians As Double, ByVal sheetingDimension_mm As Double) As Double

        SheetingDimensionOffsetLength_mm = Math.Sin(supportSlope_radians) * sheetingDimension_mm

    End Function

    ''' <summary>
    ''' The vertical part of the sheeting dimension. For example, 30 degrees with 100 gives
    ''' 86.6. On a flat support it equals the full sheeting dimension.
    ''' </summary>
    Public Function SheetingDimensionOffsetHeight_mm(ByVal supportSlope_radians As Double, ByVal sheetingDimension_mm As Double) As Double

        SheetingDimensionOffsetHeight_mm = Math.Cos(supportSlope_radians) * sheetingDimension_mm

    End Function

    ''' <summary>
    ''' Looks up the two support lines and their ids, calls PositionFromYOnPlan, then stores the
    ''' new end points. It also stores the slope distance along whichever support is the parent
    ''' member.
    ''' </summary>
    Public Sub PositionFromY(ByVal y_mm As Double)
        'this function positions the start and end coordinates along their respective supports from a start y location from the logical start of the rafter

        Dim startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm As Double
        Dim startCoords, endCoords As New Point3DR
        Dim myStartSupportCoordinates_mm As Line3DR
        Dim myEndSupportCoordinates_mm As Line3DR
        Dim startSupportId As String
        Dim endSupportId As String


        ' Returns without changing anything if either support has not been resolved by
        ' SetStartAndEndSupportMembers.
        If _purlinStartSupportMember Is Nothing Or _purlinEndSupportMember Is Nothing Then Exit Sub

        '************************************************************************************
        'Determine which is the start support and which is the end support of the Purlin line
        '************************************************************************************

        'Referenced Member is the start support member
        Select Case _purlinStartSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            ' Each case builds the same line from the support's start and end coordinates. The
            ' cases differ only in the cast needed to reach StartCoordinates_mm,
            ' EndCoordinates_mm and MemberId.
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinStartSupportMember, Rafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinStartSupportMember, HipRaker)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinStartSupportMember, JackRafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

        End Select


        'Referenced Member is the end support member
        Select Case _purlinEndSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinEndSupportMember, Rafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinEndSupportMember, HipRaker)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinEndSupportMember, JackRafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

        End Select

        '************************************************************************************
        'Pass properties to function
        '************************************************************************************
        PositionFromYOnPlan(y_mm, myStartSupportCoordinates_mm, myEndSupportCoordinates_mm, _sheetingDimension_mm, startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm, startCoords, endCoords)

        ' The parent member id decides which of the two computed slope distances becomes
        ' DistanceAlongMember_mm. If it matches neither support, the old value is kept while
        ' the coordinates still change.
        Dim selectx = _parent.Parent.ParentMemberId

        If selectx = startSupportId Then
            _distanceAlongMember_mm = startDistanceAlongStartSupportOnSlope_mm

        ElseIf selectx = endSupportId Then
            _distanceAlongMember_mm = endDistanceAlongEndSupportOnSlope_mm

        End If

        ' New Coordinates objects are created from the computed points, so references
        ' previously handed out through StartCoordinates_mm keep the old position.
        _startCoordinates_mm = New Coordinates(startCoords)
        _endCoordinates_mm = New Coordinates(endCoords)


    End Sub

    ''' <summary>
    ''' Pure geometry: it reads only its arguments and writes its ByRef outputs. The start
    ''' support's YZ slope and sheeting offsets are also used for the end point's Z, so both
    ''' ends get the same rise above their own support start.
    ''' </summary>
    Public Sub PositionFromYOnPlan( _
        ByVal yOnPlan_mm As Double, _
        ByVal startSupportCoordinates_mm As Line3DR, _
        ByVal endSupportCoordinates_mm As Line3DR, _
        ByVal purlinSheetingDimension_mm As Double, _
        ByRef distanceAlongStartSupportOnSlope_mm As Double, _
        ByRef distanceAlongEndSupportOnSlope_mm As Double, _
        ByRef purlinStartCoordinates_mm As Point3DR, _
        ByRef purlinEndCoordinates_mm As Point3DR)
        'this function positions the start and end coordinates along their respective supports from a start y location from the logical start of the rafter

        Dim startSupportSlope_radians As Double
        Dim sin As Double
        Dim distanceHorizontal, distanceSlope, distanceVertical, temp, height, sheetingOffsetLength_mm, sheetingOffsetHeight_mm As Double

        ' The support slope used for height is its YZ slope. This is the slope that rises as Y
        ' moves away from the support's start.
        startSupportSlope_radians = startSupportCoordinates_mm.AbsYZSlope_radiansR
        sin = Math.Sin(startSupportSlope_radians)
        sheetingOffsetLength_mm = SheetingDimensionOffsetLength_mm(startSupportSlope_radians, purlinSheetingDimension_mm)
        sheetingOffsetHeight_mm = SheetingDimensionOffsetHeight_mm(startSupportSlope_radians, purlinSheetingDimension_mm)

        'get start point
        distanceVertical = Math.Abs(startSupportCoordinates_mm.StartPoint.Y - yOnPlan_mm) + sheetingOffsetLength_mm
        ' Plan distance in Y from the support's start point to the requested Y, plus the
        ' sheeting length offset. For example, support starting at Y 0, y 1000 and sheeting 0
        ' give 1000.
        distanceHorizontal = distanceVertical
        ' Converts the plan run to a length along the slope. With a 30 degree slope, 1000 /
        ' cos 30 gives 1154.7.
        height = distanceHorizontal / Math.Cos(startSupportSlope_radians)
        distanceSlope = height

        ' A support with zero XY slope is taken to run straight along Y, so the purlin end
        ' keeps the support's start X.
        If startSupportCoordinates_mm.AbsXYSlope_radiansR = 0 Then
            'support member has no horizontality
            purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X
        Else
            'support member has horizontality
            temp = distanceVertical
            ' For an angled support, the X shift needed to follow the support over that Y run
            ' is the Y run divided by the tangent of its plan angle.
            distanceHorizontal = temp / Math.Tan(startSupportCoordinates_mm.AbsXYSlope_radiansR)

            ' Compares doubled mid X values. If the start support lies on the +X side of the
            ' end support, the start point moves toward -X, and otherwise toward +X, so the
            ' shift is always toward the other support.
            If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
                purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X - distanceHorizontal

            Else
                purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X + distanceHorizontal

            End If
        End If

        ' The purlin lies at the requested plan Y at both ends.
        purlinStartCoordinates_mm.Y = yOnPlan_mm

        temp = sin * distanceSlope
        ' Rise along the slope plus the sheeting height offset. For example, with a 30 degree
        ' slope and 1154.7 along it: sin 30 x 1154.7 = 577.4 above the support start, plus 0
        ' sheeting.
        purlinStartCoordinates_mm.Z = startSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        ' Plan length along the angled support: the Y run divided by the sine of its plan
        ' angle.
        height = PlanLengthAlongSupport(temp, startSupportCoordinates_mm.AbsXYSlope_radiansR)
        distanceHorizontal = height

        temp = sin * distanceSlope
        ' Combines that plan length with the rise to give the 3D distance along the support
        ' from its start point.
        distanceAlongStartSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

        'get end point
        Dim deltaSupportY As Double = endSupportCoordinates_mm.StartPoint.Y - startSupportCoordinates_mm.StartPoint.Y
        ' Re-bases the Y run onto the end support's own start point. The sign of the offset
        ' depends on whether that support runs toward -Y or +Y from its start.
        If endSupportCoordinates_mm.StartPoint.Y > endSupportCoordinates_mm.EndPoint.Y Then
            distanceVertical += deltaSupportY
        Else
            distanceVertical -= deltaSupportY
        End If

        ' Same rule as for the start: a support with zero XY slope keeps its start X.
        If endSupportCoordinates_mm.AbsXYSlope_radiansR = 0 Then
            'support member has no horizontality
            purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X
        Else
            'support member has horizontality
            temp = distanceVertical
            distanceHorizontal = temp / Math.Tan(endSupportCoordinates_mm.AbsXYSlope_radiansR)

            ' Same midpoint test as for the start, with the directions reversed so that this
            ' end moves toward the start support.
            If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
                purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X + distanceHorizontal
            Else
                purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X - distanceHorizontal
            End If
        End If

        purlinEndCoordinates_mm.Y = yOnPlan_mm

        temp = sin * distanceSlope
        ' The rise reuses the start support's sine and slope distance, not the re-based run.
        ' Both ends therefore get the same height above their own support start.
        purlinEndCoordinates_mm.Z = endSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        height = PlanLengthAlongSupport(temp, endSupportCoordinates_mm.AbsXYSlope_radiansR)
        distanceHorizontal = height

        temp = sin * distanceSlope
        ' The 3D distance along the end support, from its plan length and the shared rise.
        distanceAlongEndSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

    End Sub

    ''' <summary>
    ''' The X counterpart of PositionFromY. It resolves the support lines and ids, calls
    ''' PositionFromXOnPlan, then stores the new points and the parent member's slope distance.
    ''' </summary>
    Public Sub PositionFromX(ByVal x_mm As Double)
        'this function positions the start and end coordinates along their respective supports from a start x location from the logical start of the purlin

        Dim startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm As Double
        Dim startCoords, endCoords As New Point3DR
        Dim myStartSupportCoordinates_mm As Line3DR
        Dim myEndSupportCoordinates_mm As Line3DR
        Dim startSupportId As String
        Dim endSupportId As String

        ' Both supports must already be resolved, otherwise nothing changes.
        If _purlinStartSupportMember Is Nothing Or _purlinEndSupportMember Is Nothing Then Exit Sub


        '************************************************************************************
        'Determine which is the start support and which is the end support of the Purlin line
        '************************************************************************************

        'Referenced Member is the start support member
        Select Case _purlinStartSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinStartSupportMember, Rafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinStartSupportMember, HipRaker)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinStartSupportMember, JackRafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

        End Select


        'Referenced Member is the end support member
        Select Case _purlinEndSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinEndSupportMember, Rafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinEndSupportMember, HipRaker)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinEndSupportMember, JackRafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

        End Select


        '************************************************************************************
        'Pass properties to function
        '************************************************************************************

        PositionFromXOnPlan(x_mm, myStartSupportCoordinates_mm, myEndSupportCoordinates_mm, _sheetingDimension_mm, startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm, startCoords, endCoords)

        ' As in PositionFromY, only a parent id equal to one of the support ids updates
        ' DistanceAlongMember_mm.
        Dim selectx = _parent.Parent.ParentMemberId

        If selectx = startSupportId Then
            _distanceAlongMember_mm = startDistanceAlongStartSupportOnSlope_mm

        ElseIf selectx = endSupportId Then
            _distanceAlongMember_mm = endDistanceAlongEndSupportOnSlope_mm

        End If


        ' The coordinate objects are replaced, not edited in place.
        _startCoordinates_mm = New Coordinates(startCoords)
        _endCoordinates_mm = New Coordinates(endCoords)


    End Sub

    ''' <summary>
    ''' Mirrors PositionFromYOnPlan with X and Y swapped. The slope for height is the XZ slope,
    ''' the plan angle is the YX slope, and the purlin keeps the requested X at both ends.
    ''' </summary>
    Public Sub PositionFromXOnPlan(ByVal xOnPlan_mm As Double, _
        ByVal startSupportCoordinates_mm As Line3DR, _
        ByVal endSupportCoordinates_mm As Line3DR, _
        ByVal purlinSheetingDimension_mm As Double, _
        ByRef distanceAlongStartSupportOnSlope_mm As Double, _
        ByRef distanceAlongEndSupportOnSlope_mm As Double, _
        ByRef purlinStartCoordinates_mm As Point3DR, _
        ByRef purlinEndCoordinates_mm As Point3DR)
        'this function positions the start and end coordinates of the purlin along their respective supports from a start x location from the logical start of the purlin

        Dim startSupportSlope_radians As Double
        Dim sin As Double
        Dim distanceHorizontal, distanceSlope, distanceVertical, temp, height, sheetingOffsetLength_mm, sheetingOffsetHeight_mm As Double

        ' The height slope here is the XZ slope, so the rise follows movement in X from the
        ' support's start.
        startSupportSlope_radians = startSupportCoordinates_mm.AbsXZSlope_radiansR
        sin = Math.Sin(startSupportSlope_radians)
        sheetingOffsetLength_mm = SheetingDimensionOffsetLength_mm(startSupportSlope_radians, purlinSheetingDimension_mm)
        sheetingOffsetHeight_mm = SheetingDimensionOffsetHeight_mm(startSupportSlope_radians, purlinSheetingDimension_mm)

        'get start point
        distanceVertical = Math.Abs(startSupportCoordinates_mm.StartPoint.X - xOnPlan_mm) + sheetingOffsetLength_mm
        ' Plan X run from the support start to the requested X, plus the sheeting length
        ' offset. For example, start X 2000, x 500 and sheeting 0 give 1500.
        distanceHorizontal = distanceVertical
        height = distanceHorizontal / Math.Cos(startSupportSlope_radians)
        distanceSlope = height

        ' A support with zero YX slope keeps its start Y, since no Y shift is needed to follow
        ' it.
        If startSupportCoordinates_mm.AbsYXSlope_radiansR = 0 Then
            'support member is level
            purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y
        Else
            temp = distanceVertical
            distanceHorizontal = temp / Math.Tan(startSupportCoordinates_mm.AbsYXSlope_radiansR)

            ' Compares doubled mid Y values, so the start point moves in Y toward the end
            ' support.
            If startSupportCoordinates_mm.StartPoint.Y + startSupportCoordinates_mm.EndPoint.Y > endSupportCoordinates_mm.StartPoint.Y + endSupportCoordinates_mm.EndPoint.Y Then
                purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y - distanceHorizontal
            Else
                purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y + distanceHorizontal
            End If
        End If

        ' The requested plan X is fixed for both ends.
        purlinStartCoordinates_mm.X = xOnPlan_mm

        temp = sin * distanceSlope
        ' For example, a 1500 run on a 30 degree slope gives 1732.1 along the slope and a 866
        ' rise, plus the sheeting height offset.
        purlinStartCoordinates_mm.Z = startSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        height = PlanLengthAlongSupport(temp, startSupportCoordinates_mm.AbsYXSlope_radiansR)
        distanceHorizontal = height

        temp = sin * distanceSlope
        ' The 3D distance along the start support, from the plan length along it and the rise.
        distanceAlongStartSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

        'get end point
        Dim deltaSupportX As Double = endSupportCoordinates_mm.StartPoint.X - startSupportCoordinates_mm.StartPoint.X
        ' Moves the X run onto the end support's start point. The sign depends on whether that
        ' support runs toward -X or +X.
        If endSupportCoordinates_mm.StartPoint.X > endSupportCoordinates_mm.EndPoint.X Then
            distanceVertical += deltaSupportX
        Else
            distanceVertical -= deltaSupportX
        End If

        If endSupportCoordinates_mm.AbsYXSlope_radiansR = 0 Then
            'support member is level
            purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y
        Else
            temp = distanceVertical
            distanceHorizontal = temp / Math.Tan(endSupportCoordinates_mm.AbsYXSlope_radiansR)

            If startSupportCoordinates_mm.StartPoint.Y + startSupportCoordinates_mm.EndPoint.Y > endSupportCoordinates_mm.StartPoint.Y + endSupportCoordinates_mm.EndPoint.Y Then
                purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y + distanceHorizontal
            Else
                purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y - distanceHorizontal
            End If
        End If

        ' Both ends keep the same plan X.
        purlinEndCoordinates_mm.X = xOnPlan_mm

        temp = sin * distanceSlope
        ' The end rise reuses the start support's slope values, as in the Y version.
        purlinEndCoordinates_mm.Z = endSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        height = PlanLengthAlongSupport(temp, endSupportCoordinates_mm.AbsYXSlope_radiansR)
        distanceHorizontal = height

        temp = sin * distanceSlope
        distanceAlongEndSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

    End Sub

    ''' <summary>
    ''' Positions the purlin a given distance measured along the slope of the support, rather
    ''' than at a plan coordinate. The sheeting offsets are applied in Y and Z by the overload
    ''' below.
    ''' </summary>
    Public Sub PositionFromNormalDistanceAlongSupport(ByVal normalDistanceAlongSupport_mm As Double)
        'this function positions the start and end coordinates of the purlin along their respective supports from a start normal location from the plane of the rafter

        Dim startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm As Double
        Dim startCoords, endCoords As New Point3DR
        Dim myStartSupportCoordinates_mm As Line3DR
        Dim myEndSupportCoordinates_mm As Line3DR
        Dim startSupportId As String
        Dim endSupportId As String

        ' Both supports must already be resolved, otherwise nothing changes.
        If _purlinStartSupportMember Is Nothing Or _purlinEndSupportMember Is Nothing Then Exit Sub

        '************************************************************************************
        'Determine which is the start support and which is the end support of the Purlin line
        '************************************************************************************

        'Referenced Member is the start support member
        Select Case _purlinStartSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinStartSupportMember, Rafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinStartSupportMember, HipRaker)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinStartSupportMember, JackRafter)

                myStartSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                startSupportId = r.MemberId

        End Select


        'Referenced Member is the end support member
        Select Case _purlinEndSupportMember.GetType.ToString 'Finds out what member type the referenced member is and leaves off the namespace prefix
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                Dim r = DirectCast(_purlinEndSupportMember, Rafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Dim r = DirectCast(_purlinEndSupportMember, HipRaker)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Dim r = DirectCast(_purlinEndSupportMember, JackRafter)

                myEndSupportCoordinates_mm = New Line3DR(r.StartCoordinates_mm.ToPoint3DR, r.EndCoordinates_mm.ToPoint3DR)
                endSupportId = r.MemberId

        End Select


        '************************************************************************************
        'Pass properties to function
        '************************************************************************************

        PositionFromNormalDistanceAlongSupport(normalDistanceAlongSupport_mm, myStartSupportCoordinates_mm, myEndSupportCoordinates_mm, _sheetingDimension_mm, startDistanceAlongStartSupportOnSlope_mm, endDistanceAlongEndSupportOnSlope_mm, startCoords, endCoords)
        ' Chooses which slope distance becomes DistanceAlongMember_mm, by matching the parent
        ' member id against each support id.
        Dim selectx = _parent.Parent.ParentMemberId
        If selectx = startSupportId Then

            _distanceAlongMember_mm = startDistanceAlongStartSupportOnSlope_mm

        ElseIf selectx = endSupportId Then
            _distanceAlongMember_mm = endDistanceAlongEndSupportOnSlope_mm

        End If
        ' New coordinate objects are created from the computed points.
        _startCoordinates_mm = New Coordinates(startCoords)
        _endCoordinates_mm = New Coordinates(endCoords)


    End Sub

    ''' <summary>
    ''' Overload taking the support lines. The input distance lies along the start support's YZ
    ''' slope, and it is split into a Y run (cosine part) and a rise (sine part).
    ''' </summary>
    Public Sub PositionFromNormalDistanceAlongSupport(ByVal normalDistanceAlongSupportOnSlope_mm As Double, _
        ByVal startSupportCoordinates_mm As Line3DR, _
        ByVal endSupportCoordinates_mm As Line3DR, _
        ByVal purlinSheetingDimension_mm As Double, _
        ByRef distanceAlongStartSupportOnSlope_mm As Double, _
        ByRef distanceAlongEndSupportOnSlope_mm As Double, _
        ByRef purlinStartCoordinates_mm As Point3DR, _
        ByRef purlinEndCoordinates_mm As Point3DR)
        'this function positions the start and end coordinates of the purlin along their respective supports from a start normal location from the rafter's plane

        Dim startSupportSlope_radians As Double
        Dim sin As Double
        Dim distanceHorizontal, distanceSlope, distanceVertical, temp, sheetingOffsetLength_mm, sheetingOffsetHeight_mm As Double

        ' The YZ slope converts the distance along the support into a plan Y run and a rise.
        startSupportSlope_radians = startSupportCoordinates_mm.AbsYZSlope_radiansR
        sin = Math.Sin(startSupportSlope_radians)
        sheetingOffsetLength_mm = SheetingDimensionOffsetLength_mm(startSupportSlope_radians, purlinSheetingDimension_mm)
        sheetingOffsetHeight_mm = SheetingDimensionOffsetHeight_mm(startSupportSlope_radians, purlinSheetingDimension_mm)

        'get start point
        distanceHorizontal = Math.Cos(startSupportSlope_radians) * normalDistanceAlongSupportOnSlope_mm
        ' For example, 2000 along a 30 degree slope gives a Y run of 1732.1 and, later, a rise
        ' of 1000.
        distanceVertical = distanceHorizontal

        ' A support with zero XY slope keeps its start X. Otherwise X shifts by the Y run
        ' divided by the tangent of the plan angle, toward the end support.
        If startSupportCoordinates_mm.AbsXYSlope_radiansR = 0 Then
            'support member has no horizontality
            purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X
        Else
            temp = distanceVertical
            distanceHorizontal = temp / Math.Tan(startSupportCoordinates_mm.AbsXYSlope_radiansR)

            If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
                purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X - distanceHorizontal
            Else
                purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X + distanceHorizontal
            End If
        End If

        ' The Y run is applied in the direction the support runs from its start. Here the
        ' sheeting length is subtracted, whereas the plan-based methods add it.
        If startSupportCoordinates_mm.StartPoint.Y > startSupportCoordinates_mm.EndPoint.Y Then
            purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y - (distanceVertical - sheetingOffsetLength_mm)
        Else
            purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y + (distanceVertical - sheetingOffsetLength_mm)
        End If

        ' The rise comes straight from the input distance, 2000 x sin 30 = 1000 in the
        ' example, plus the sheeting height offset.
        temp = sin * normalDistanceAlongSupportOnSlope_mm
        purlinStartCoordinates_mm.Z = startSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        ' The plan length along the angled support is the Y run divided by the sine of its
        ' plan angle.
        distanceSlope = PlanLengthAlongSupport(temp, startSupportCoordinates_mm.AbsXYSlope_radiansR)
        distanceHorizontal = distanceSlope

        temp = sin * normalDistanceAlongSupportOnSlope_mm
        distanceAlongStartSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

        'get end point
        Dim deltaSupportY As Double = endSupportCoordinates_mm.StartPoint.Y - startSupportCoordinates_mm.StartPoint.Y
        ' Re-bases the Y run onto the end support's start point, with the sign set by the end
        ' support's Y direction.
        If endSupportCoordinates_mm.StartPoint.Y > endSupportCoordinates_mm.EndPoint.Y Then
            distanceVertical += deltaSupportY
        Else
            distanceVertical -= deltaSupportY
        End If

        If endSupportCoordinates_mm.AbsXYSlope_radiansR = 0 Then
            'support member has no horizontality
            purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X
        Else
            temp = distanceVertical
            distanceHorizontal = temp / Math.Tan(endSupportCoordinates_mm.AbsXYSlope_radiansR)

            If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
                purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X + distanceHorizontal
            Else
                purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X - distanceHorizontal
            End If
        End If

        ' The end Y follows the end support's direction from its own start, less the sheeting
        ' length.
        If endSupportCoordinates_mm.StartPoint.Y > endSupportCoordinates_mm.EndPoint.Y Then
            purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y - (distanceVertical - sheetingOffsetLength_mm)
        Else
            purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y + (distanceVertical - sheetingOffsetLength_mm)
        End If

        temp = sin * normalDistanceAlongSupportOnSlope_mm
        ' The end rise equals the start rise, measured from the end support's own start Z.
        purlinEndCoordinates_mm.Z = endSupportCoordinates_mm.StartPoint.Z + temp + sheetingOffsetHeight_mm

        temp = distanceVertical
        distanceSlope = PlanLengthAlongSupport(temp, endSupportCoordinates_mm.AbsXYSlope_radiansR)
        distanceHorizontal = distanceSlope

        temp = sin * normalDistanceAlongSupportOnSlope_mm
        ' The 3D distance along the end support, from its plan length and the shared rise.
        distanceAlongEndSupportOnSlope_mm = Math.Sqrt((distanceHorizontal ^ 2) + (temp ^ 2))

    End Sub

    ''' <summary>
    ''' The plan length along a support for a run across it: the run divided by the sine of the
    ''' support's plan angle. A plan angle of 0 is the support taken to run straight along the
    ''' axis of the run, so the length is the run itself.
    ''' </summary>
    Private Shared Function PlanLengthAlongSupport(ByVal run_mm As Double, ByVal planAngle_radians As Double) As Double
        If planAngle_radians = 0 Then Return run_mm
        Return run_mm / Math.Sin(planAngle_radians)
    End Function

End Class

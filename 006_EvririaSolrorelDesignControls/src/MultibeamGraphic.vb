Option Explicit On


#Region " Imports "

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Imports Evriria.Drawing

Imports Evriria.Solrorel.Design.Projects


#End Region


Partial Public MustInherit Class MultibeamGraphic

    Inherits ShapeGraphic

#Region " Private Variables "

    ''' <summary>
    ''' This property holds the value for the DXFStartCoordinates_mm format
    ''' </summary>
    Protected _startCoordinatesForDXF_mm As Point3DR

    ''' <summary>
    ''' This property holds the value for the DXFEndCoordinates_mm format
    ''' </summary>
    Protected _endCoordinatesForDXF_mm As Point3DR

    ''' <summary>The identifier of the section type that can be used to 
    ''' find the section details on the server database.
    ''' </summary>
    Private _sectionName As String

    ''' <summary>
    ''' depth of section
    ''' </summary>
    Protected m_sectionDepth_mm As Single

    ''' <summary>
    ''' width of flange
    ''' </summary>
    Protected m_flangeWidth_mm As Single

    ''' <summary>
    ''' height of middle web
    ''' </summary>
    Protected m_middleWebHeight_mm As Single

    ''' <summary>
    ''' web thickness
    ''' </summary>
    Protected m_thickness_mm As Single

    ''' <summary>
    ''' lip width
    ''' </summary>
    Protected m_lipWidth_mm As Single

    ''' <summary>
    ''' lip height
    ''' </summary>
    Protected m_lipHeight_mm As Single

    ''' <summary>
    ''' Outer radius of the web arc. It is stored exactly as passed, and this class does not
    ''' require it to exceed the inner radius.
    ''' </summary>
    Protected m_webArcRadiusOuter_mm As Single

    ''' <summary>
    ''' Inner web arc radius. It is written only through WebArcRadiusInner_mm and the bulk
    ''' setters, and none of them derives it from the outer radius.
    ''' </summary>
    Protected m_webArcRadiusInner_mm As Single

    ''' <summary>
    ''' Outer flange arc radius. Like every geometry field except depth and flange width, it
    ''' does not feed m_size, so changing it leaves the drawn bounds unchanged.
    ''' </summary>
    Protected m_flangeArcRadiusOuter_mm As Single

    ''' <summary>
    ''' Inner flange arc radius. Each bulk setter assigns it together with the outer flange
    ''' radius.
    ''' </summary>
    Protected m_flangeArcRadiusInner_mm As Single

    ''' <summary>
    ''' Web indent in mm. It is a plain stored value with no effect on m_size.
    ''' </summary>
    Protected m_webIndent_mm As Single

    ''' <summary>
    ''' Outer web height, kept apart from m_sectionDepth_mm. Only the depth field drives the
    ''' drawn height, so the two values may differ without anything here reconciling them.
    ''' </summary>
    Protected m_outerWebHeight_mm As Single

    ''' <summary>
    ''' Start point of the beam. It is exposed only through a read-only property, so outside
    ''' code cannot assign it through StartCoordinates_mm.
    ''' </summary>
    Protected m_startCoordinates_mm As Point3DR

    ''' <summary>
    ''' End point of the beam. Unlike the start point it has a public setter, so a caller can
    ''' move the end alone.
    ''' </summary>
    Protected m_endCoordinates_mm As Point3DR

    ''' <summary>
    ''' False until assigned. It is one of the dimension options passed on by the second
    ''' SetProperties overload.
    ''' </summary>
    Protected _backOfWebOnLeft As Boolean

    Protected _dimensionVisible As Boolean

    ''' <summary>
    ''' False until assigned. It is set independently of _dimensionVisible, so the two flags
    ''' carry no enforced relationship.
    ''' </summary>
    Protected _dimensionFromEaves As Boolean

    ''' <summary>
    ''' Nothing until assigned, so anything reading DimensionText must allow for a null string.
    ''' </summary>
    Protected _dimensionText As String

    ''' <summary>
    ''' This flag indicates whether the web arm is too small to accomodate the bolts.
    ''' </summary>
    Protected _sectionFailed As Boolean

    ''' <summary>This variable holds the purlin overhang spanA value </summary>
    Protected _spanA As Double

    ''' <summary>This variable holds the purlin overhang spanB value </summary>
    Protected _spanB As Double

    ''' <summary>This variable holds the purlin overhang restraint type 
    ''' (INTERNAL STAY BRACE, PRESSED METAL or NONE) </summary>
    Protected _restraintType As String

    ''' <summary>This variable holds the purlin run number (where this 
    ''' purlin sits on the group of purlins) </summary>
    Protected _purlinRunNumber As Integer

    ''' <summary>This variable holds the area of purlin that the cladding 
    ''' sheets cover behind the eaves beam </summary>
    ''' <remarks>This can be either in plan or on slope, depending on the 
    ''' type of bay</remarks>
    Protected _coverAreaPolygon As Polygon2DF

    ''' <summary>This property defines whether the cover zone on the purlin
    ''' will be shown (will only work if the size of the cover zone is > 0)
    ''' </summary>
    Protected _viewPurlinCoverZone As Boolean

    ''' <summary>This property defines whether the purlin is sleeved to the
    ''' purlin on the right in an external lap bay
    ''' </summary>
    Protected _sleevedToPreviousBayPurlin As Boolean

    ''' <summary>This property defines whether the purlin connections will 
    ''' be shown</summary>
    Protected _viewPurlinConnections As Boolean

    ''' <summary>This property defines whether the purlin stays will be 
    ''' shown</summary>
    Protected _viewPurlinStays As Boolean

    ''' <summary>This property defines whether the purlin restraints will be
    ''' shown
    ''' </summary>
    Protected _viewPurlinRestraints As Boolean

    ''' <summary>This property defines whether the purlin labels and keys 
    ''' will be shown</summary>
    Protected _viewPurlinLabelsAndKey As Boolean

    ''' <summary>This variable holds the centers up slope on plan value 
    ''' </summary>
    Protected _centresUpSlopeOnPlan_mm As Double

    ''' <summary>Indicates whether this purlin is to be loaded in the start
    ''' of the bay or at the end in the end bays in a single span 
    ''' lap twice configuration.</summary>
    Protected _isPurlinInStartBay As Boolean

    ''' <summary>Indicates whether or not rafters have stays</summary>
    Protected _rafterStay As Boolean

    ''' <summary>This is the number of restraints allocated to the purlin
    ''' </summary>
    Protected _selectedNumberOfRestraintsA As Integer

    ''' <summary>This is the number of restraints allocated to the purlin
    ''' </summary>
    Protected _selectedNumberOfRestraintsB As Integer

    ''' <summary>This represents the internal span type (SMALLS, LARGE or 
    ''' POINT LOAD (FLOOR)</summary>
    Protected _spantype As BayPurlin.SpanTypes

    ''' <summary>This is the key that is used to relate this purlin key to 
    ''' its corresponding record in the multibeam sections database table
    ''' </summary>
    Protected _multibeamSectionKey As String

    '
    ' This variable is used to define the section color
    '
    Protected _sectionColor As Color

#End Region


#Region " Properties "

    ''' <summary>
    ''' DXF start point, held apart from StartCoordinates_mm. Writing one never changes the
    ''' other, so the caller must keep export and drawing positions in step.
    ''' </summary>
    Public Property StartCoordinatesForDXF_mm() As Point3DR
        Get
            Return _startCoordinatesForDXF_mm
        End Get
        Set(ByVal value As Point3DR)
            _startCoordinatesForDXF_mm = value
        End Set
    End Property


    ''' <summary>
    ''' DXF end point. It is independent of EndCoordinates_mm in the same way the start pair is.
    ''' </summary>
    Public Property EndCoordinatesForDXF_mm() As Point3DR
        Get
            Return _endCoordinatesForDXF_mm
        End Get
        Set(ByVal value As Point3DR)
            _endCoordinatesForDXF_mm = value
        End Set
    End Property

    ''' <summary>Gets or sets the identifier of the section type that can be
    ''' used to find the section details on the server database.</summary>
    Public Property SectionName() As String
        Get
            ' Returns Nothing until a name is set here or by one of the bulk setters.
            Return _sectionName
        End Get
        Set(ByVal value As String)
            _sectionName = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the depth of the Multibeam section in mm
    ''' </summary>
    Public Property SectionDepth_mm() As Single
        Get
            Return m_sectionDepth_mm
        End Get
        Set(ByVal value As Single)
            ' The exact Single is kept in the field, so the getter returns the unrounded depth
            ' even though the size below is rounded.
            m_sectionDepth_mm = value
            ' CInt rounds half to even, so 202.5 gives a height of 202, 203.5 gives 204 and
            ' 202.4 gives 202. A value outside the Integer range raises OverflowException
            ' after the field above has already changed.
            m_size.Height = CInt(m_sectionDepth_mm)
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the width of the flanges in the multibeam section
    ''' </summary>
    Public Property FlangeWidth_mm() As Single
        Get
            Return m_flangeWidth_mm
        End Get
        Set(ByVal value As Single)
            ' As with depth, the unrounded width stays in the field and only m_size carries
            ' the rounded whole number.
            m_flangeWidth_mm = value
            ' Width is rounded the same way, so 75.6 becomes 76 and 74.5 becomes 74. This and
            ' SectionDepth_mm are the only setters in this class that touch m_size.
            m_size.Width = CInt(m_flangeWidth_mm)
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the height of the middle web in mm
    ''' </summary>
    Public Property MiddleWebHeight_mm() As Single
        Get
            Return m_middleWebHeight_mm
        End Get
        Set(ByVal value As Single)
            ' Plain assignment. Middle web height has no effect on m_size.
            m_middleWebHeight_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the thickness of the web(s)
    ''' </summary>
    ''' <remarks>Assume thickness is same for all webs in this section</remarks>
    Public Property Thickness_mm() As Single
        Get
            Return m_thickness_mm
        End Get
        Set(ByVal value As Single)
            ' A single value stands for every web, so no per-web thickness can be stored.
            m_thickness_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the width of the lip
    ''' </summary>
    Public Property LipWidth_mm() As Single
        Get
            Return m_lipWidth_mm
        End Get
        Set(ByVal value As Single)
            ' Lip width and lip height are separate fields; setting one never alters the other
            ' or the drawn size.
            m_lipWidth_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the height of the lip/s
    ''' </summary>
    Public Property LipHeight_mm() As Single
        Get
            Return m_lipHeight_mm
        End Get
        Set(ByVal value As Single)
            m_lipHeight_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the outer radius of the web arc in mm
    ''' </summary>
    Public Property WebArcRadiusOuter_mm() As Single
        Get
            Return m_webArcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            m_webArcRadiusOuter_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the inner radius of the web arc in mm
    ''' </summary>
    Public Property WebArcRadiusInner_mm() As Single
        Get
            Return m_webArcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            m_webArcRadiusInner_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the outer radius of the web flange in mm
    ''' </summary>
    Public Property FlangeArcRadiusOuter_mm() As Single
        Get
            Return m_flangeArcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            m_flangeArcRadiusOuter_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the inner radius of the web flange in mm
    ''' </summary>
    Public Property FlangeArcRadiusInner_mm() As Single
        Get
            Return m_flangeArcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            m_flangeArcRadiusInner_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the web indent in mm
    ''' </summary>
    Public Property WebIndent_mm() As Single
        Get
            Return m_webIndent_mm
        End Get
        Set(ByVal value As Single)
            m_webIndent_mm = value
        End Set
    End Property

    ''' <summary>
    ''' gets or sets the outer height of web/whole cross section in mm
    ''' </summary>
    Public Property OuterWebHeight_mm() As Single
        Get
            Return m_outerWebHeight_mm
        End Get
        Set(ByVal value As Single)
            m_outerWebHeight_mm = value
        End Set
    End Property

    ''' <summary>
    ''' Overridable, so a derived class may add to what setting the start point does. The
    ''' graphic's position follows the start point.
    ''' </summary>
    Public Overridable Property StartCoordinates_mm() As Point3DR
        Get
            Return m_startCoordinates_mm
        End Get
        Set(ByVal value As Point3DR)
            m_startCoordinates_mm = value
            m_position = Point.Round(value.ToPointF())
        End Set
    End Property

    ''' <summary>
    ''' Both accessors are overridable, so a derived class may compute or redirect the end point
    ''' instead of using m_endCoordinates_mm.
    ''' </summary>
    Public Overridable Property EndCoordinates_mm() As Point3DR
        Get
            Return m_endCoordinates_mm
        End Get
        Set(ByVal value As Point3DR)
            m_endCoordinates_mm = value
        End Set
    End Property

    Public Property BackOfWebOnLeft() As Boolean
        Get
            Return _backOfWebOnLeft
        End Get
        Set(ByVal value As Boolean)
            _backOfWebOnLeft = value
        End Set
    End Property

    Public Property DimensionVisible() As Boolean
        Get
            Return _dimensionVisible
        End Get
        Set(ByVal value As Boolean)
            _dimensionVisible = value
        End Set
    End Property

    Public Property DimensionFromEaves() As Boolean
        Get
            Return _dimensionFromEaves
        End Get
        Set(ByVal value As Boolean)
            ' Stored as given. This class does not check it against _dimensionVisible.
            _dimensionFromEaves = value
        End Set
    End Property

    Public Property DimensionText() As String
        Get
            Return _dimensionText
        End Get
        Set(ByVal value As String)
            _dimensionText = value
        End Set
    End Property

    ''' <summary>Gets or sets a 'failed' flag that flags whether the section 
    ''' is inadequate for the applied loads
    ''' </summary>
    Public Property SectionFailed() As Boolean
        Get
            Return _sectionFailed
        End Get
        Set(ByVal value As Boolean)
            ' SetSectionDetails and SetSectionStatusDetails write this flag too, so whichever
            ' call runs last decides its value.
            _sectionFailed = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the purlin overhang spanA value
    ''' </summary>
    Public Property SpanA() As Double
        Get
            Return _spanA
        End Get
        Set(ByVal value As Double)
            ' Stored without any unit conversion or range check. SpanA and SpanB are
            ' independent of each other and of the Single section dimensions.
            _spanA = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the purlin overhang spanB value
    ''' </summary>
    Public Property SpanB() As Double
        Get
            Return _spanB
        End Get
        Set(ByVal value As Double)
            _spanB = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the purlin overhang restraint type 
    ''' (INTERNAL STAY BRACE, PRESSED METAL or NONE)
    ''' </summary>
    Public Property RestraintType() As String
        Get
            Return _restraintType
        End Get
        Set(ByVal value As String)
            ' Free text kept as given, including Nothing. This class compares it against no
            ' list of allowed values.
            _restraintType = value
        End Set
    End Property

    ''' <summary>Gets or sets the purlin run number on the group of purlins
    ''' </summary>
    Public Property PurlinRunNumber() As Integer
        Get
            Return _purlinRunNumber
        End Get
        Set(ByVal value As Integer)
            ' Holds 0 until assigned.
            _purlinRunNumber = value
        End Set
    End Property

    ''' <summary>Gets or sets the area of purlin that the cladding sheets 
    ''' cover behind the eaves beam
    ''' </summary>
    Public Property CoverAreaPolygon() As Polygon2DF
        Get
            Return _coverAreaPolygon
        End Get
        Set(ByVal value As Polygon2DF)
            ' SetSectionDetails and SetSectionStatusDetails also write this field, so a later
            ' call to either replaces a polygon set here.
            _coverAreaPolygon = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that defines whether the cover 
    ''' zone on the purlin is shown
    ''' </summary>
    Public Property ViewPurlinCoverZone() As Boolean
        Get
            Return _viewPurlinCoverZone
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag. This class does not check the size of _coverAreaPolygon
            ' when it is set.
            _viewPurlinCoverZone = value
        End Set
    End Property

    ''' <summary>Gets or sets a value defining whether the purlin is 
    ''' sleeved to the purlin on the previous bay in an external lap bay
    ''' </summary>
    Public Property SleevedToPreviousBayPurlin() As Boolean
        Get
            Return _sleevedToPreviousBayPurlin
        End Get
        Set(ByVal value As Boolean)
            _sleevedToPreviousBayPurlin = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that define whether the purlin  
    ''' connections are shown
    ''' </summary>
    Public Property ViewPurlinConnections() As Boolean
        Get
            Return _viewPurlinConnections
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinConnections = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that defines whether the purlin
    ''' stays are shown
    ''' </summary>
    Public Property ViewPurlinStays() As Boolean
        Get
            Return _viewPurlinStays
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinStays = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that defines whether the purlin 
    ''' restraints are shown
    ''' </summary>
    Public Property ViewPurlinRestraints() As Boolean
        Get
            Return _viewPurlinRestraints
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinRestraints = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that defines whether the purlin
    ''' labels and keys are shown
    ''' </summary>
    Public Property ViewPurlinLabelsAndKey() As Boolean
        Get
            Return _viewPurlinLabelsAndKey
        End Get
        Set(ByVal value As Boolean)
            _viewPurlinLabelsAndKey = value
        End Set
    End Property

    ''' <summary>Gets or sets the purlin centers-up-the-slope-on-plan value
    ''' </summary>
    Public Property CentresUpSlopeOnPlan_mm() As Double
        Get
            Return _centresUpSlopeOnPlan_mm
        End Get
        Set(ByVal value As Double)
            ' A Double, unlike the Single section dimensions, and it has no part in m_size.
            _centresUpSlopeOnPlan_mm = value
        End Set
    End Property

    ''' <summary>Gets or sets the property that indicates whether this 
    ''' purlin is to be loaded in the start of the bay or at the end in 
    ''' the end bays in a single span lap twice configuration.
    ''' </summary>
    Public Property IsPurlinInStartBay() As Boolean
        Get
            Return _isPurlinInStartBay
        End Get
        Set(ByVal value As Boolean)
            _isPurlinInStartBay = value
        End Set
    End Property

    ''' <summary>Gets or sets a value indicating whether this rafter has 
    ''' stays
    ''' </summary>
    Public Property RafterStay() As Boolean
        Get
            Return _rafterStay
        End Get
        Set(ByVal value As Boolean)
            _rafterStay = value
        End Set
    End Property

    ''' <summary>Gets or sets the number of restraints selected for segment 
    ''' A of this purlin
    ''' </summary>
    Public Property SelectedNumberOfRestraintsA() As Integer
        Get
            Return _selectedNumberOfRestraintsA
        End Get
        Set(ByVal value As Integer)
            ' Holds 0 until assigned. The A and B counts are stored independently.
            _selectedNumberOfRestraintsA = value
        End Set
    End Property

    ''' <summary>Gets or sets the number of restraints selected for segment 
    ''' B of this purlin
    ''' </summary>
    Public Property SelectedNumberOfRestraintsB() As Integer
        Get
            Return _selectedNumberOfRestraintsB
        End Get
        Set(ByVal value As Integer)
            _selectedNumberOfRestraintsB = value
        End Set
    End Property

    ''' <summary>Gets or sets the internal span type (SMALLS or LARGE)
    ''' </summary>
    Public Property SpanType() As BayPurlin.SpanTypes
        Get
            Return _spantype
        End Get
        Set(ByVal value As BayPurlin.SpanTypes)
            ' Until assigned, this holds the enumeration's zero value.
            _spantype = value
        End Set
    End Property

    ''' <summary>Gets or sets a key that can be used to find the 
    ''' corresponding record for this purlin in the multibeam sections on the 
    ''' server database.
    ''' </summary>
    Public Property MultibeamSectionKey() As String
        Get
            Return _multibeamSectionKey
        End Get
        Set(ByVal value As String)
            ' Stored as passed with no lookup. SectionName is a separate identifier, and
            ' setting one never updates the other.
            _multibeamSectionKey = value
        End Set
    End Property

    ''' <summary>Gets or sets the purlin color</summary>
    Public Property SectionColor() As Color
        Get
            Return _sectionColor
        End Get
        Set(ByVal value As Color)
            ' Until assigned, this holds the default Color structure, which is Color.Empty.
            _sectionColor = value
        End Set
    End Property

#End Region


#Region " Public Methods "

    ''' <summary>
    ''' Full setter for a placed purlin. It hands position, status and loading values to the
    ''' eleven-argument overload, then writes the section name and the twelve geometry values.
    ''' </summary>
    Public Sub SetProperties(ByVal startCoordinates_mm As Point3DR, _
                             ByVal endCoordinates_mm As Point3DR, _
                             ByVal sectionFailed As Boolean, _
                             ByVal coverAreaPolygon As Polygon2DF, _
                             ByVal sectionName As String, _
                             ByVal sectionDepth_mm As Single, _
                             ByVal flangeWidth_mm As Single, _
                             ByVal middleWebHeight_mm As Single, _
                             ByVal thickness_mm As Single, _
                             ByVal lipWidth_mm As Single, _
                             ByVal lipHeight_mm As Single, _
                             ByVal webArcRadiusOuter_mm As Single, _
                             ByVal webArcRadiusInner_mm As Single, _
                             ByVal flangeArcRadiusOuter_mm As Single, _
                             ByVal flangeArcRadiusInner_mm As Single, _
                             ByVal webIndent_mm As Single, _
                             ByVal outerWebHeight_mm As Single, _
                             ByVal isPurlinInStartBay As Boolean, _
                             ByVal rafterStay As Boolean, _
                             ByVal selectedNumberOfRestraintsA As Integer, _
                             ByVal selectedNumberOfRestraintsB As Integer, _
                             ByVal spanType As BayPurlin.SpanTypes, _
                             ByVal multibeamSectionKey As String, _
                             ByVal sectionColor As Color)
        ' This delegated call runs first. The assignments further down then write
        ' isPurlinInStartBay, rafterStay, both restraint counts, span type, key and colour
        ' again from the same arguments, so those fields end up holding this call's values.
        ' sectionFailed and coverAreaPolygon are handed only to the delegated call and are not
        ' assigned in this method.
        Me.SetProperties(startCoordinates_mm, _
                         endCoordinates_mm, _
                         sectionFailed, _
                         coverAreaPolygon, _
                         isPurlinInStartBay, _
                         rafterStay, _
                         selectedNumberOfRestraintsA, _
                         selectedNumberOfRestraintsB, _
                         spanType, _
                         multibeamSectionKey, _
                         sectionColor)

        ' The name and geometry block is repeated in the other SetProperties overload and in
        ' SetSectionDetails. Changing which section fields exist means editing all three.
        _sectionName = sectionName
        ' Depth and width go through their properties rather than the fields so that m_size is
        ' rounded and updated. For example, a depth of 202.5 and a width of 75.6 leave a size
        ' of 76 wide by 202 high.
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        ' The remaining geometry values are written straight to their fields because their
        ' property setters do nothing beyond the assignment.
        m_middleWebHeight_mm = middleWebHeight_mm
        m_thickness_mm = thickness_mm
        m_lipWidth_mm = lipWidth_mm
        m_lipHeight_mm = lipHeight_mm
        m_webArcRadiusOuter_mm = webArcRadiusOuter_mm
        m_webArcRadiusInner_mm = webArcRadiusInner_mm
        m_flangeArcRadiusOuter_mm = flangeArcRadiusOuter_mm
        m_flangeArcRadiusInner_mm = flangeArcRadiusInner_mm
        m_webIndent_mm = webIndent_mm
        m_outerWebHeight_mm = outerWebHeight_mm

        ' These values were already passed to the delegated call. Assigning them here fixes
        ' their final state to this call's arguments.
        _isPurlinInStartBay = isPurlinInStartBay
        _rafterStay = rafterStay

        _selectedNumberOfRestraintsA = selectedNumberOfRestraintsA
        _selectedNumberOfRestraintsB = selectedNumberOfRestraintsB

        ' Assigned after the delegated call, so the span type given here is what SpanType
        ' returns afterwards.
        _spantype = spanType

        _multibeamSectionKey = multibeamSectionKey
        ' The colour is the last field written, so it reflects this call even if the delegated
        ' call also set it.
        _sectionColor = sectionColor
    End Sub


    ''' <summary>
    ''' Setter for a section drawn with a dimension. It passes position, rotation, dimension
    ''' options and the failed flag to the seven-argument overload, then applies the name and
    ''' geometry. Loading values, cover polygon, key and colour are not among its parameters.
    ''' </summary>
    Public Sub SetProperties(ByVal startCoordinates_mm As Point3DR, _
                             ByVal endCoordinates_mm As Point3DR, _
                             ByVal rotation As Single, _
                             ByVal dimensionText As String, _
                             ByVal backOfWebOnLeft As Boolean, _
                             ByVal dimensionFromEaves As Boolean, _
                             ByVal sectionFailed As Boolean, _
                             ByVal sectionName As String, _
                             ByVal sectionDepth_mm As Single, _
                             ByVal flangeWidth_mm As Single, _
                             ByVal middleWebHeight_mm As Single, _
                             ByVal thickness_mm As Single, _
                             ByVal lipWidth_mm As Single, _
                             ByVal lipHeight_mm As Single, _
                             ByVal webArcRadiusOuter_mm As Single, _
                             ByVal webArcRadiusInner_mm As Single, _
                             ByVal flangeArcRadiusOuter_mm As Single, _
                             ByVal flangeArcRadiusInner_mm As Single, _
                             ByVal webIndent_mm As Single, _
                             ByVal outerWebHeight_mm As Single)
        ' Rotation is only forwarded here. This class declares no rotation field of its own.
        Me.SetProperties(startCoordinates_mm, _
                         endCoordinates_mm, _
                         rotation, _
                         dimensionText, _
                         backOfWebOnLeft, _
                         dimensionFromEaves, _
                         sectionFailed)

        ' Same geometry block as the other SetProperties overload. SectionDepth_mm and
        ' FlangeWidth_mm are again set through their properties so that the rounded m_size
        ' follows them.
        _sectionName = sectionName
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_middleWebHeight_mm = middleWebHeight_mm
        m_thickness_mm = thickness_mm
        m_lipWidth_mm = lipWidth_mm
        m_lipHeight_mm = lipHeight_mm
        m_webArcRadiusOuter_mm = webArcRadiusOuter_mm
        m_webArcRadiusInner_mm = webArcRadiusInner_mm
        m_flangeArcRadiusOuter_mm = flangeArcRadiusOuter_mm
        m_flangeArcRadiusInner_mm = flangeArcRadiusInner_mm
        m_webIndent_mm = webIndent_mm
        m_outerWebHeight_mm = outerWebHeight_mm

    End Sub

    ''' <summary>
    ''' Replaces the section name, geometry, failed flag and cover polygon. It does not touch
    ''' the coordinates, dimension options, loading values, key or colour.
    ''' </summary>
    Public Sub SetSectionDetails(ByVal sectionName As String, _
                                 ByVal sectionDepth_mm As Single, _
                                 ByVal flangeWidth_mm As Single, _
                                 ByVal middleWebHeight_mm As Single, _
                                 ByVal thickness_mm As Single, _
                                 ByVal lipWidth_mm As Single, _
                                 ByVal lipHeight_mm As Single, _
                                 ByVal webArcRadiusOuter_mm As Single, _
                                 ByVal webArcRadiusInner_mm As Single, _
                                 ByVal flangeArcRadiusOuter_mm As Single, _
                                 ByVal flangeArcRadiusInner_mm As Single, _
                                 ByVal webIndent_mm As Single, _
                                 ByVal outerWebHeight_mm As Single, _
                                 ByVal sectionFailed As Boolean, _
                                 ByVal coverAreaPolygon As Polygon2DF)

        _sectionName = sectionName
        ' Depth is set before width through the properties. A depth outside the Integer range
        ' throws here, leaving the new name in place but the width and other geometry from the
        ' previous values.
        Me.SectionDepth_mm = sectionDepth_mm
        Me.FlangeWidth_mm = flangeWidth_mm
        m_middleWebHeight_mm = middleWebHeight_mm
        m_thickness_mm = thickness_mm
        m_lipWidth_mm = lipWidth_mm
        m_lipHeight_mm = lipHeight_mm
        m_webArcRadiusOuter_mm = webArcRadiusOuter_mm
        m_webArcRadiusInner_mm = webArcRadiusInner_mm
        m_flangeArcRadiusOuter_mm = flangeArcRadiusOuter_mm
        m_flangeArcRadiusInner_mm = flangeArcRadiusInner_mm
        m_webIndent_mm = webIndent_mm
        m_outerWebHeight_mm = outerWebHeight_mm

        ' The status pair is written last, with the same assignments SetSectionStatusDetails
        ' makes.
        Me._sectionFailed = sectionFailed
        Me._coverAreaPolygon = coverAreaPolygon

    End Sub

    ''' <summary>
    ''' Updates only the failed flag and the cover polygon. Name, geometry, m_size and
    ''' coordinates keep their current values, so a new status can be applied without
    ''' resupplying the section.
    ''' </summary>
    Public Sub SetSectionStatusDetails(ByVal sectionFailed As Boolean, _
                                       ByVal coverAreaPolygon As Polygon2DF)

        ' Plain assignments with no effect on m_size. A Nothing polygon is stored as given.
        Me._sectionFailed = sectionFailed
        Me._coverAreaPolygon = coverAreaPolygon

    End Sub

    ''' <summary>
    ''' Places a plan purlin and sets its status and loading values, keeping its section. Setting
    ''' the end after the start re-aims the graphic.
    ''' </summary>
    Public Sub SetProperties(ByVal startCoordinates_mm As Point3DR, _
                             ByVal endCoordinates_mm As Point3DR, _
                             ByVal sectionFailed As Boolean, _
                             ByVal coverAreaPolygon As Polygon2DF, _
                             ByVal isPurlinInStartBay As Boolean, _
                             ByVal rafterStay As Boolean, _
                             ByVal selectedNumberOfRestraintsA As Integer, _
                             ByVal selectedNumberOfRestraintsB As Integer, _
                             ByVal spanType As BayPurlin.SpanTypes, _
                             ByVal multibeamSectionKey As String, _
                             ByVal sectionColor As Color)
        Me.SetPositionDetails(startCoordinates_mm, endCoordinates_mm, coverAreaPolygon)
        _sectionFailed = sectionFailed
        _isPurlinInStartBay = isPurlinInStartBay
        _rafterStay = rafterStay
        _selectedNumberOfRestraintsA = selectedNumberOfRestraintsA
        _selectedNumberOfRestraintsB = selectedNumberOfRestraintsB
        _spantype = spanType
        _multibeamSectionKey = multibeamSectionKey
        _sectionColor = sectionColor
    End Sub

    ''' <summary>
    ''' Places an elevation purlin with its dimension and failed flag, keeping its section.
    ''' </summary>
    Public Sub SetProperties(ByVal startCoordinates_mm As Point3DR, _
                             ByVal endCoordinates_mm As Point3DR, _
                             ByVal rotation As Single, _
                             ByVal dimensionText As String, _
                             ByVal backOfWebOnLeft As Boolean, _
                             ByVal dimensionFromEaves As Boolean, _
                             ByVal sectionFailed As Boolean)
        Me.SetPositionDetails(startCoordinates_mm, endCoordinates_mm, dimensionText, backOfWebOnLeft, dimensionFromEaves, rotation)
        _sectionFailed = sectionFailed
    End Sub

    ''' <summary>
    ''' Moves a plan purlin to new end points with its new cover area.
    ''' </summary>
    Public Sub SetPositionDetails(ByVal startCoordinates_mm As Point3DR, _
                                  ByVal endCoordinates_mm As Point3DR, _
                                  ByVal coverAreaPolygon As Polygon2DF)
        Me.StartCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
        _coverAreaPolygon = coverAreaPolygon
    End Sub

    ''' <summary>
    ''' Moves an elevation purlin to new end points with its dimension; the given rotation
    ''' replaces the angle derived from the points.
    ''' </summary>
    Public Sub SetPositionDetails(ByVal startCoordinates_mm As Point3DR, _
                                  ByVal endCoordinates_mm As Point3DR, _
                                  ByVal dimensionText As String, _
                                  ByVal backOfWebOnLeft As Boolean, _
                                  ByVal dimensionFromEaves As Boolean, _
                                  ByVal rotation As Single)
        Me.StartCoordinates_mm = startCoordinates_mm
        Me.EndCoordinates_mm = endCoordinates_mm
        Me.Rotation = rotation
        _dimensionText = dimensionText
        _backOfWebOnLeft = backOfWebOnLeft
        _dimensionFromEaves = dimensionFromEaves
    End Sub

#End Region


End Class

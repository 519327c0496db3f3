Imports Evriria.Drawing

''' <summary>
''' One member of a bay's frame: its kind, section, orientation in degrees and end points in
''' millimetres, from which its slopes are derived.
''' </summary>
Public Class BaySupport

#Region "Constructors"
	Public Sub New()
	End Sub
	Public Sub New(parent As Object)
		Me.New()
		_parent = parent
	End Sub
#End Region

#Region "Enums"
  Public Enum SupportTypes
    Column = 0
    Rafter = 1
    GablePost = 2
    HipRaker = 3
    JackRafter = 4
  End Enum
	Public Enum RafterMemberTypes
		LHRafter
		RHRafter
    MonopitchRafter
		FlatLHRafter
		FlatCentralRafter
		FlatRHRafter
		MansardLHRafter1
		MansardLHRafter2
		MansardRHRafter1
		MansardRHRafter2
	End Enum
	''' <summary>
	''' These are bit flags that combine, so PlanView Or AcrossView is 10 and excludes the member
	''' from both views.
	''' </summary>
	<Flags()> Public Enum ExcludeFromTypes
		None = 0
		FastrakTransfer = 1
		PlanView = 2
		AlongView = 4
    AcrossView = 8
	End Enum
#End Region

#Region "Fields"
	Private _parent As Object = Nothing
	Private _supportType As SupportTypes
	Private _ExcludeFrom As ExcludeFromTypes = ExcludeFromTypes.None
	''' <summary>
	''' The owning collection numbers this per support type and parses it with CInt, so it should
	''' hold integer text.
	''' </summary>
	Private _memberID As String
	Private _sectionName As String
	Private _orientation_degrees As Short
  ''' <summary>
  ''' Held whatever SupportType is; nothing here ties it to rafters.
  ''' </summary>
  Private _rafterMemberType As RafterMemberTypes
  Private _startCoordinates_mm As Point3DR
  Private _endCoordinates_mm As Point3DR
#End Region


#Region "Properties"
	<Xml.Serialization.XmlIgnore()> _
	Public Property Parent() As Object
		Get
			Return _parent
		End Get
		Set(value As Object)
			_parent = value
		End Set
  End Property
  Public Property SupportType As SupportTypes
    Get
      Return _supportType
    End Get
    Set(value As SupportTypes)
      _supportType = value
    End Set
  End Property
  Public Property ExcludeFrom As ExcludeFromTypes
    Get
      Return _ExcludeFrom
    End Get
    Set(value As ExcludeFromTypes)
      _ExcludeFrom = value
    End Set
  End Property
  Public Property MemberID As String
    Get
      Return _memberID
    End Get
    Set(value As String)
      _memberID = value
    End Set
  End Property
  Public Property SectionName As String
    Get
      Return _sectionName
    End Get
    Set(value As String)
      _sectionName = value
    End Set
  End Property
  Public Property Orientation_Degrees As Short
		Get
			Return _orientation_degrees
		End Get
		Set(value As Short)
      _orientation_degrees = value
		End Set
	End Property
  Public Property RafterMemberType As RafterMemberTypes
    Get
      Return _rafterMemberType
    End Get
    Set(value As RafterMemberTypes)
      _rafterMemberType = value
    End Set
  End Property
  Public Property StartCoordinates_mm As Point3DR
    Get
      Return _startCoordinates_mm
    End Get
    Set(value As Point3DR)
      _startCoordinates_mm = value
    End Set
  End Property
  Public Property EndCoordinates_mm As Point3DR
    Get
      Return _endCoordinates_mm
    End Get
    Set(value As Point3DR)
      _endCoordinates_mm = value
    End Set
  End Property
#End Region

#Region "Other Read-only Properties"
  Public ReadOnly Property SlopeAlong_radians() As Double
    Get
      ' Rise in Z over run in X, ignoring Y. Start (0,0,0) to end (4000,0,3000) gives Atan(0.75) ≈
      ' 0.6435 rad. Swapping the ends flips both signs and gives the same slope. The result lies
      ' between -π/2 and π/2. With a run of 0, as for a vertical column, Double division gives
      ' ±Infinity and Atan returns ±π/2, or NaN if the rise is also 0.
      Dim ldY As Double = _endCoordinates_mm.Z - _startCoordinates_mm.Z
      Dim ldX As Double = _endCoordinates_mm.X - _startCoordinates_mm.X
      SlopeAlong_radians = System.Math.Atan(ldY / ldX)
    End Get
  End Property
  Public ReadOnly Property SlopeAlong_degrees() As Double
    Get
      ' Radians to degrees, so 0.6435 rad becomes about 36.87°.
      Return SlopeAlong_radians * (180.0 / Math.PI)
    End Get
  End Property
  Public ReadOnly Property SlopeAcross_radians() As Double
    Get
      ' Same calculation in the YZ plane, with Y as the run.
      Dim ldY As Double = _endCoordinates_mm.Z - _startCoordinates_mm.Z
      Dim ldX As Double = _endCoordinates_mm.Y - _startCoordinates_mm.Y
      SlopeAcross_radians = System.Math.Atan(ldY / ldX)
    End Get
  End Property
  Public ReadOnly Property SlopeAcross_degrees() As Double
    Get
      Return SlopeAcross_radians * (180.0 / Math.PI)
    End Get
  End Property
  ''' <summary>
  ''' Prefixes the enum name because numbers repeat across types, so column 3 is "Column3" and
  ''' rafter 3 is "Rafter3".
  ''' </summary>
  Public ReadOnly Property GlobalMemberID() As String
    Get
      Return _supportType.ToString() & _memberID
    End Get
  End Property
#End Region

End Class

Imports System.ComponentModel
Imports System.Drawing
Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections


Public Class BayPurlin

#Region "BayPurlin Collection associations - not saved to file"

	''' <summary>
	''' Owning collection, expected to be a BayPurlins, held as Object and cast on use.
	''' XmlSerializer writes only public read/write members, and Parent is XmlIgnore, so after a
	''' project loads this is Nothing until the owner assigns it. That assignment is what
	''' rebuilds every cached value in this region.
	''' </summary>
	Private _parent As Object

	''' <summary>
	''' Snapshots that UpdateParentDependentProperties copies from the span A bay and its
	''' collection. They are not refreshed when the bay geometry changes, so that method must
	''' run again after bays move. The slope trig values stay 0 until the whole parent chain up
	''' to BuildingDimensions exists, so every product with the slope cos below gives 0 until
	''' then.
	''' </summary>
	Private _isAlongTheBuildingBays As Boolean
	Private _baySlope_cos As Double
	Private _baySlope_sin As Double
	Private _baySlope_tan As Double
	Private _leftHandApexY_mm As Double
	Private _rightHandApexY_mm As Double
	Private _leftHandEavesY_mm As Double
	Private _rightHandEavesY_mm As Double
	Private _leftHandApexX_mm As Double
	Private _rightHandApexX_mm As Double
	Private _leftHandEavesX_mm As Double
	Private _rightHandEavesX_mm As Double

	<System.Xml.Serialization.XmlIgnore()>
	Public Property Parent() As Object
		Get
			Return _parent
		End Get
		Set(ByVal value As Object)
			' Only a different reference triggers the rebuild. Assigning the same owner again
			' does nothing, so after a geometry change call UpdateParentDependentProperties
			' directly.
			If value IsNot _parent Then
				_parent = value
				UpdateParentDependentProperties()
			End If
		End Set
	End Property

	''' <summary>
	''' Walks up the ownership chain BayPurlins, Bay, Bays, BuildingBays,
	''' BuildingDimensionsFrame, BuildingDimensionsFrames, BuildingDimensions, caching each
	''' level. It stops at the first level whose parent is Nothing and leaves the deeper caches
	''' as they were, so a purlin in a half-built tree has apex and eaves coordinates but no
	''' slope. Each CType throws if a parent is of another type.
	''' </summary>
	Public Sub UpdateParentDependentProperties()
		If _parent Is Nothing Then
			' Don't do anything
		Else

			_parentBayPurlins = CType(_parent, BayPurlins)

			If _parentBayPurlins.Parent Is Nothing Then
				' Don't do anything
			Else
				_spanABay = CType(_parentBayPurlins.Parent, Bay)

				If _spanABay.Parent Is Nothing Then
					' Don't do anything
				Else
					' The apex and eaves coordinates are copied, not read live.
					' PositionFromX/Y, PositionFromDistance and Distance_mm all measure
					' against these copies.
					_bayIndex = _spanABay.Index
					_leftHandApexY_mm = Me.SpanABay.LeftHandApexY_mm
					_rightHandApexY_mm = Me.SpanABay.RightHandApexY_mm
					_leftHandEavesY_mm = Me.SpanABay.LeftHandEavesY_mm
					_rightHandEavesY_mm = Me.SpanABay.RightHandEavesY_mm
					_leftHandApexX_mm = Me.SpanABay.LeftHandApexX_mm
					_rightHandApexX_mm = Me.SpanABay.RightHandApexX_mm
					_leftHandEavesX_mm = Me.SpanABay.LeftHandEavesX_mm
					_rightHandEavesX_mm = Me.SpanABay.RightHandEavesX_mm

					_parentBays = CType(_spanABay.Parent, Bays)
					_isAlongTheBuildingBays = _parentBays.IsAlongTheBuildingBays

					' Span B depends on _spanType at this moment. Changing SpanType later does
					' not move _spanBBay until this method runs again.
					_spanBBay = GetSpanBBay()

					If _parentBays.Parent Is Nothing Then
						' Don't do anything
					Else
						_parentBuildingBays = CType(_parentBays.Parent, BuildingBays)

						If _parentBuildingBays.Parent Is Nothing Then
							' Don't do anything
						Else
							_parentFrame = CType(_parentBuildingBays.Parent, BuildingDimensionsFrame)

							If _parentFrame.Parent Is Nothing Then
								' Don't do anything
							Else
								_parentFrames = CType(_parentFrame.Parent, BuildingDimensionsFrames)

								If _parentFrames.Parent Is Nothing Then
									' Don't do anything
								Else
									_parentBuildingDimensions = CType(_parentFrames.Parent, BuildingDimensions)

									' Slope is resolved last because GetBaySlope_degrees needs
									' both the frame's roof type and the building's pitches.
									' For example, 10 degrees gives 0.1745 rad and a cos of
									' 0.9848, which every plan and slope conversion in the
									' class then uses.
									_baySlope_degrees = GetBaySlope_degrees()
									_baySlope_radians = _baySlope_degrees * (Math.PI / 180)
									_baySlope_cos = Math.Cos(_baySlope_radians)
									_baySlope_sin = Math.Sin(_baySlope_radians)
									_baySlope_tan = Math.Tan(_baySlope_radians)

								End If
							End If
						End If
					End If
				End If
			End If
		End If
	End Sub

	Private _parentBayPurlins As Evriria.Solrorel.Design.Projects.BayPurlins
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property ParentBayPurlins() As BayPurlins
		Get
			Return _parentBayPurlins
		End Get
	End Property

	Private _parentBays As Evriria.Solrorel.Design.Projects.Bays
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property ParentBays() As Bays
		Get
			Return _parentBays
		End Get
	End Property

	Private _parentBuildingBays As Evriria.Solrorel.Design.Projects.BuildingBays
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property BuildingBays() As BuildingBays
		Get
			Return _parentBuildingBays
		End Get
	End Property

	Private _parentFrame As Evriria.Solrorel.Design.Projects.BuildingDimensionsFrame
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property Frame() As BuildingDimensionsFrame
		Get
			Return _parentFrame
		End Get
	End Property

	Private _parentFrames As Evriria.Solrorel.Design.Projects.BuildingDimensionsFrames
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property Frames() As BuildingDimensionsFrames
		Get
			Return _parentFrames
		End Get
	End Property

	Private _parentBuildingDimensions As Evriria.Solrorel.Design.Projects.BuildingDimensions
	<System.Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property ParentBuildingDimensions() As BuildingDimensions
		Get
			Return _parentBuildingDimensions
		End Get
	End Property

#End Region ' BayPurlin Collection associations - not saved to file

	Private _memberID As String
	Public Property MemberID() As String
		Get
			Return _memberID
		End Get

		Set(ByVal value As String)
			_memberID = value
		End Set
	End Property

	''' <summary>
	''' Chooses how the run is built. It decides which capacity routine SelectSection and
	''' UpdateSection call, whether sleeves are considered, and how SleevedToPreviousBayPurlin
	''' and SpanB_mm answer.
	''' </summary>
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SystemTypeConverter))>
	Public Enum SystemTypes
		DoubleSpanSleeved
		SingleSpanSleeved
		HeavyEndBayDoubleSpanLengths
		HeavyEndBaySingleSpanLengths
		SingleSpanLengths
	End Enum

	Private _systemType As SystemTypes
	Public Property SystemType() As SystemTypes
		Get
			Return _systemType
		End Get

		Set(ByVal value As SystemTypes)

			' Outside a collection the value is simply stored; this includes loading by
			' XmlSerializer, which never sets Parent. Inside a collection,
			' UpdatePurlinRun_SystemType writes the value to every purlin of the run, this one
			' included, through SetSystemType, so no purlin calls back into the others.
			If value = _systemType Then
				' Don't do anything
			Else
				If _parent Is Nothing Then
					_systemType = value
				Else
					Me.UpdatePurlinRun_SystemType(value)
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Raw setter with no propagation. The run update uses it so that purlins do not recurse
	''' into each other.
	''' </summary>
	Public Sub SetSystemType(ByVal systemType As SystemTypes)
		_systemType = systemType
	End Sub

	Private _numberOfBaySpans As Integer
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.NumberOfBaySpansConverter))>
	Public Property NumberOfBaySpans() As Integer
		Get
			Return _numberOfBaySpans
		End Get

		Set(ByVal value As Integer)

			' As with SystemType, a purlin inside a collection hands the value to every member
			' of its run through SetNumberOfBaySpans. BayLocation, SleevedToPreviousBayPurlin
			' and the drift checks all count bays from StartBayIndex with this number.
			If value = _numberOfBaySpans Then
				' Don't do anything
			Else
				If _parent Is Nothing Then
					_numberOfBaySpans = value
				Else
					Me.UpdatePurlinRun_NumberOfBaySpans(value)
				End If
			End If
		End Set
	End Property

	Public Sub SetNumberOfBaySpans(ByVal numberOfBaySpans As Integer)
		_numberOfBaySpans = numberOfBaySpans
	End Sub

	Private _baySpan As Integer
	Public Property BaySpan() As Integer
		Get
			Return _baySpan
		End Get

		Set(ByVal value As Integer)
			_baySpan = value
		End Set
	End Property

	''' <summary>
	''' DoubleSpan makes the purlin cross two bays, SingleSpan one. EndSupportingMemberAtPoint…
	''' looks two bays or one bay past span A for the end support, and GetSpanBBay picks the
	''' span B bay from this value.
	''' </summary>
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SpanTypeConverter))>
	Public Enum SpanTypes
		DoubleSpan
		SingleSpan
	End Enum

	''' <summary>
	''' Reference from which DistanceFrom_mm is measured. PositionFromDistance handles the three
	''' on-slope members, while Distance_mm can report the purlin's place against all six.
	''' </summary>
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.DistanceFromConverter))>
	Public Enum DistanceFromTypes
		ApexToEavesOnSlope
		EavesToApexOnSlope
		SupportStartOnSlope
		ApexToEavesOnPlan
		EavesToApexOnPlan
		SupportStartOnPlan
	End Enum

	Private _spanType As SpanTypes
	Public Property SpanType() As SpanTypes
		Get
			Return _spanType
		End Get

		Set(ByVal value As SpanTypes)
			_spanType = value
		End Set
	End Property

	''' <summary>
	''' Span type each member returns to before every repositioning. A run update may fall back
	''' to SingleSpan when a double span finds no end support, and this value keeps the first
	''' choice for the next attempt.
	''' </summary>
	Private _initialSpanType As SpanTypes
	Public Property InitialSpanType() As SpanTypes
		Get
			Return _initialSpanType
		End Get

		Set(ByVal value As SpanTypes)
			_initialSpanType = value
		End Set
	End Property

	' Counterpart to SpanType
	Private _startBaySpanType As SpanTypes
	''' <summary>
	''' Read by SleevedToPreviousBayPurlin to decide the sleeve pattern of DoubleSpanSleeved
	''' runs.
	''' </summary>
	Public Property StartBaySpanType() As SpanTypes
		Get
			Return _startBaySpanType
		End Get

		Set(ByVal value As SpanTypes)
			_startBaySpanType = value
		End Set
	End Property

	Private _startBayIndex As Integer
	''' <summary>
	''' Together with StartPurlinID this identifies a purlin run. Every purlin of a run across
	''' the bays carries the same pair, and the UpdatePurlinRun_ methods and SelectSection find
	''' run members by matching both.
	''' </summary>
	Public Property StartBayIndex() As Integer
		Get
			Return _startBayIndex
		End Get

		Set(ByVal value As Integer)
			_startBayIndex = value
		End Set
	End Property

	Private _startPurlinID As String
	Public Property StartPurlinID() As String
		Get
			Return _startPurlinID
		End Get
		Set(ByVal value As String)
			_startPurlinID = value
		End Set
	End Property

	''' <summary>
	''' Looks up the run's first purlin by bay index, then by ID through the BayPurlins string
	''' indexer. Internal bays read its section and downward capacity, so the start purlin must
	''' be designed before them.
	''' </summary>
	Public ReadOnly Property StartPurlin() As BayPurlin
		Get
			Dim bayPurlins As BayPurlins = _parentBays(_startBayIndex).BayPurlins
			Return bayPurlins(_startPurlinID)
		End Get
	End Property

	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.BayPositionConverter))>
	Public Enum BayPositions
		LeftHand
		RightHand
	End Enum

	Private _bayPosition As BayPositions
	Public Property BayPosition() As BayPositions
		Get
			Return _bayPosition
		End Get

		Set(ByVal value As BayPositions)
			' Inside a collection the new side is not stored here directly.
			' UpdatePurlinRun_PositionFromDistance moves the whole run, and PositionFromY/X
			' then set _bayPosition from where the purlin actually lands relative to the
			' left-hand apex.
			If value = _bayPosition Then
				' Don't do anything
			Else
				If _parent Is Nothing Then
					_bayPosition = value
				Else
					Me.UpdatePurlinRun_PositionFromDistance(value, _distanceFromType, _distanceFrom_mm)
				End If
			End If
		End Set
	End Property

	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.BayLocationsConverter))>
	Public Enum BayLocations
		ExternalBay
		InternalBay
	End Enum

	Private _distanceFromType As DistanceFromTypes
	Public Property DistanceFromType() As DistanceFromTypes
		Get
			Return _distanceFromType
		End Get

		Set(ByVal value As DistanceFromTypes)
			' Changing the reference moves the run while keeping the same number. For example,
			' 2000 mm from the apex and 2000 mm from the eaves are different places.
			If value = _distanceFromType Then
				' Don't do anything
			Else
				If _parent Is Nothing Then
					_distanceFromType = value
				Else
					Me.UpdatePurlinRun_PositionFromDistance(_bayPosition, value, _distanceFrom_mm)
				End If
			End If
		End Set
	End Property

	Private _distanceFrom_mm As Double
	Public Property DistanceFrom_mm() As Double
		Get
			Return _distanceFrom_mm
		End Get

		Set(ByVal value As Double)
			' The test is exact equality on a Double. If the run cannot be placed,
			' UpdatePurlinRun_PositionFromDistance puts it back; its Boolean result is not
			' kept here, so read DistanceFromValid afterwards.
			If value = _distanceFrom_mm Then
				' Don't do anything
			Else
				If _parent Is Nothing Then
					_distanceFrom_mm = value
				Else
					Me.UpdatePurlinRun_PositionFromDistance(_bayPosition, _distanceFromType, value)
				End If
			End If
		End Set
	End Property

	Private _distanceFromValid As Boolean
	''' <summary>
	''' Set on each run member to the result of its last positioning attempt.
	''' </summary>
	Public Property DistanceFromValid() As Boolean
		Get
			Return _distanceFromValid
		End Get
		Set(ByVal value As Boolean)
			_distanceFromValid = value
		End Set
	End Property

	''' <summary>
	''' A span divisor, not millimetres. With 180, a 6000 mm span may deflect 6000 / 180 = 33.3
	''' mm downward before the capacity routines flag DownwardDeflectionExceeded.
	''' </summary>
	Private _deflectionLimit_Downward As Integer
	Public Property DeflectionLimit_Downward() As Integer
		Get
			Return _deflectionLimit_Downward
		End Get
		Set(ByVal value As Integer)
			_deflectionLimit_Downward = value
		End Set
	End Property


	Private _deflectionLimit_Upward As Integer
	''' <summary>
	''' With the default of 150, a 6000 mm span allows 40 mm. The same limit applies to both
	''' upward checks, wind pressure and wind suction.
	''' </summary>
	Public Property DeflectionLimit_Upward() As Integer
		Get
			Return _deflectionLimit_Upward
		End Get
		Set(ByVal value As Integer)
			_deflectionLimit_Upward = value
		End Set
	End Property

	Private _restrictSectionSelection As Boolean
	''' <summary>
	''' When True, DefaultSection and SelectSection only consider sections whose depth equals
	''' RestrictToSectionDepth. In SelectSection, internal bays are restricted anyway, to the
	''' start purlin's depth.
	''' </summary>
	Public Property RestrictSectionSelection() As Boolean
		Get
			Return _restrictSectionSelection
		End Get

		Set(ByVal value As Boolean)
			_restrictSectionSelection = value
		End Set
	End Property

	Private _restrictToSectionDepth As Integer
	Public Property RestrictToSectionDepth() As Integer
		Get
			Return _restrictToSectionDepth
		End Get

		Set(ByVal value As Integer)
			_restrictToSectionDepth = value
		End Set
	End Property

	Private _unfactoredDeadLoad_kNm2 As Double
	''' <summary>
	''' Used as given, whereas service, superimposed and snow loads are multiplied by the slope
	''' cos in UpdateAppliedLoads and in the deflection loads.
	''' </summary>
	Public Property UnfactoredDeadLoad_kNm2() As Double
		Get
			Return _unfactoredDeadLoad_kNm2
		End Get

		Set(ByVal value As Double)

			_unfactoredDeadLoad_kNm2 = value
		End Set
	End Property

	Private _unfactoredServiceLoad_kNm2 As Double
	Public Property UnfactoredServiceLoad_kNm2() As Double

		Get
			Return _unfactoredServiceLoad_kNm2
		End Get

		Set(ByVal value As Double)
			_unfactoredServiceLoad_kNm2 = value
		End Set
	End Property

	Private _unfactoredSuperimposedLoad_kNm2 As Double
	Public Property UnfactoredSuperimposedLoad_kNm2() As Double

		Get
			Return _unfactoredSuperimposedLoad_kNm2
		End Get

		Set(ByVal value As Double)
			_unfactoredSuperimposedLoad_kNm2 = value
		End Set
	End Property

	Private _unfactoredWindPressureLoad_kNm2 As Double
	''' <summary>
	''' UpdateAppliedLoads overwrites this with the worst-case value from the project wind
	''' loads, so a value set here lasts only until the next load update.
	''' </summary>
	Public Property UnfactoredWindPressureLoad_kNm2() As Double
		Get
			Return _unfactoredWindPressureLoad_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredWindPressureLoad_kNm2 = value
		End Set
	End Property

	Private _unfactoredWindUpliftLoad_kNm2 As Double
	Public Property UnfactoredWindUpliftLoad_kNm2() As Double
		Get
			Return _unfactoredWindUpliftLoad_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredWindUpliftLoad_kNm2 = value
		End Set
	End Property

	Private _unfactoredSnowDriftAlongLoad_kNm2 As Double
	''' <summary>
	''' A value of 0 makes every capacity routine skip the drift check and set both drift ratios
	''' to 0.
	''' </summary>
	Public Property UnfactoredSnowDriftAlongLoad_kNm2() As Double
		Get
			Return _unfactoredSnowDriftAlongLoad_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredSnowDriftAlongLoad_kNm2 = value
		End Set
	End Property

	Private _snowDriftAlongLength_m As Double
	Public Property SnowDriftAlongLength_m() As Double
		Get
			Return _snowDriftAlongLength_m
		End Get
		Set(ByVal value As Double)
			_snowDriftAlongLength_m = value
		End Set
	End Property

	Private _selectedSectionName As String

	Public Property SelectedSectionName() As String
		Get
			Return _selectedSectionName
		End Get

		Set(ByVal value As String)

			' The section object is looked up by name in the shared catalogue and kept in
			' _selectedSection. Inside a collection, UpdateSection then re-checks the new
			' section against the loads from the last UpdateAppliedLoads, so those loads must
			' already exist.
			If value = _selectedSectionName Then
				' Don't do anything
			Else
				' New value
				_selectedSectionName = value
				_selectedSection = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections(value)

				If _parent Is Nothing Then
					' Don't do anything if the bay purlin has not been included in a collection
				Else
					Me.UpdateSection()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Same catalogue lookup without UpdateSection. SelectSection and DefaultSection use it to
	''' try candidates without a full re-check each time.
	''' </summary>
	Public Sub SetSectionName(Value As String)
		_selectedSectionName = Value
		_selectedSection = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections(Value)
	End Sub

	Private _selectedSection As MultibeamSection
	Public ReadOnly Property SelectedSection() As MultibeamSection
		Get
			Return _selectedSection
		End Get
	End Property

	''' <summary>
	''' Count chosen by the section's RecommendedNumberOfRestraints for span A; B holds the span
	''' B count. -2, the constructor default and the value B gets for a single span, has no
	''' label. -1 through 2 map to the texts in SelectedNumberOfRestraintsText.
	''' </summary>
	Private _selectedNumberOfRestraintsA As Integer
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SelectedNumberOfRestraintsConverter))>
	Public Property SelectedNumberOfRestraintsA() As Integer
		Get
			Return _selectedNumberOfRestraintsA
		End Get

		Set(ByVal value As Integer)
			_selectedNumberOfRestraintsA = value
		End Set
	End Property

	Private _selectedNumberOfRestraintsB As Integer
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SelectedNumberOfRestraintsConverter))>
	Public Property SelectedNumberOfRestraintsB() As Integer
		Get
			Return _selectedNumberOfRestraintsB
		End Get

		Set(ByVal value As Integer)
			_selectedNumberOfRestraintsB = value
		End Set
	End Property

	Public ReadOnly Property SelectedNumberOfRestraintsAText() As String
		Get
			Return SelectedNumberOfRestraintsText(_selectedNumberOfRestraintsA)
		End Get
	End Property

	Public ReadOnly Property SelectedNumberOfRestraintsBText() As String
		Get
			Return SelectedNumberOfRestraintsText(_selectedNumberOfRestraintsB)
		End Get
	End Property

	''' <summary>
	''' Any value outside -1 to 2, including -2, gives an empty string.
	''' </summary>
	Public Function SelectedNumberOfRestraintsText(ByVal selectedNumberOfRestraints As Integer) As String
		Select Case selectedNumberOfRestraints
			Case -1
				Return "Contact Solrorel"
			Case 0
				Return "No ties required"
			Case 1
				Return "Mid span"
			Case 2
				Return "Third points"
			Case Else
				Return ""
		End Select
	End Function

	''' <summary>
	''' Written by PositionFromX/Y in millimetres. Which physical end counts as the start
	''' depends on BackOfWebFacingApex and on the direction of the supports, so the start is not
	''' always the smaller coordinate.
	''' </summary>
	Private _startCoordinates_mm As Point3DR

	Public Property StartCoordinates_mm() As Point3DR
		Get
			Return _startCoordinates_mm
		End Get
		Set(ByVal value As Point3DR)
			_startCoordinates_mm = value
		End Set
	End Property


	Private _endCoordinates_mm As Point3DR

	Public Property EndCoordinates_mm() As Point3DR
		Get
			Return _endCoordinates_mm
		End Get
		Set(ByVal value As Point3DR)
			_endCoordinates_mm = value
		End Set
	End Property

	Private _backOfWebFacingApex As Boolean

	''' <summary>
	''' Read by PositionFromX/Y to decide which end becomes the start. That choice in turn sets
	''' the bearing seen by BackOfWebOnLeft and the direction of the cover polygons.
	''' </summary>
	Public Property BackOfWebFacingApex() As Boolean
		Get
			Return _backOfWebFacingApex
		End Get
		Set(ByVal value As Boolean)
			_backOfWebFacingApex = value
		End Set
	End Property

	Private _restraintType As String

	Public Property RestraintType() As String
		Get
			Return _restraintType
		End Get
		Set(ByVal value As String)
			_restraintType = value
		End Set
	End Property


	Private _criticalDeadLoadFactor As Double
	''' <summary>
	''' Dead load factor of the governing downward combination found by UpdateAppliedLoads,
	''' passed to every downward capacity call. It is not reset at each update, so it keeps its
	''' previous value when no downward combination is positive or the governing one has no dead
	''' load.
	''' </summary>
	Public Property CriticalDeadLoadFactor() As Double
		Get
			Return _criticalDeadLoadFactor
		End Get
		Set(ByVal value As Double)
			_criticalDeadLoadFactor = value
		End Set
	End Property

	Private _worstCaseAppliedLoadCombination_Unfactored_Downward_kNm2 As Double
	''' <summary>
	''' The unfactored and factored worst-case values always come from the same combination: the
	''' one with the largest factored total in that direction.
	''' </summary>
	Public Property WorstCaseAppliedLoadCombination_Unfactored_Downward_kNm2() As Double
		Get
			Return _worstCaseAppliedLoadCombination_Unfactored_Downward_kNm2
		End Get
		Set(ByVal value As Double)
			_worstCaseAppliedLoadCombination_Unfactored_Downward_kNm2 = value
		End Set
	End Property

	Private _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 As Double
	Public Property WorstCaseAppliedLoadCombination_Factored_Downward_kNm2() As Double
		Get
			Return _worstCaseAppliedLoadCombination_Factored_Downward_kNm2
		End Get
		Set(ByVal value As Double)
			_worstCaseAppliedLoadCombination_Factored_Downward_kNm2 = value
		End Set
	End Property

	Private _worstCaseAppliedLoadCombination_Unfactored_Upward_kNm2 As Double
	Public Property WorstCaseAppliedLoadCombination_Unfactored_Upward_kNm2() As Double
		Get
			Return _worstCaseAppliedLoadCombination_Unfactored_Upward_kNm2
		End Get
		Set(ByVal value As Double)
			_worstCaseAppliedLoadCombination_Unfactored_Upward_kNm2 = value
		End Set
	End Property

	Private _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 As Double
	Public Property WorstCaseAppliedLoadCombination_Factored_Upward_kNm2() As Double
		Get
			Return _worstCaseAppliedLoadCombination_Factored_Upward_kNm2
		End Get
		Set(ByVal value As Double)
			_worstCaseAppliedLoadCombination_Factored_Upward_kNm2 = value
		End Set
	End Property


	Private _ultimateCapacity_Downward_kNm2 As Double
	''' <summary>
	''' Written by the capacity routine for the section last checked, and compared there against
	''' the factored downward worst case.
	''' </summary>
	Public Property UltimateCapacity_Downward_kNm2() As Double
		Get
			Return _ultimateCapacity_Downward_kNm2
		End Get

		Set(ByVal value As Double)
			_ultimateCapacity_Downward_kNm2 = value
		End Set
	End Property

	Private _ultimateCapacity_UpwardA_kNm2 As Double
	''' <summary>
	''' A uses the span A restraint count and B the span B count. The single-span routines set B
	''' to 0.
	''' </summary>
	Public Property UltimateCapacity_UpwardA_kNm2() As Double
		Get
			Return _ultimateCapacity_UpwardA_kNm2
		End Get

		Set(ByVal value As Double)
			_ultimateCapacity_UpwardA_kNm2 = value
		End Set
	End Property

	Private _ultimateCapacity_UpwardB_kNm2 As Double
	Public Property UltimateCapacity_UpwardB_kNm2() As Double
		Get
			Return _ultimateCapacity_UpwardB_kNm2
		End Get

		Set(ByVal value As Double)
			_ultimateCapacity_UpwardB_kNm2 = value
		End Set
	End Property

	''' <summary>
	''' A double span is governed by the weaker of its two restraint arrangements; for example,
	''' A 1.8 and B 1.5 kN/m² give 1.5. A single span returns A alone, so the 0 in B is ignored.
	''' </summary>
	Public ReadOnly Property UltimateCapacity_Upward_kNm2() As Double
		Get
			If _spanType = SpanTypes.SingleSpan Then
				Return _ultimateCapacity_UpwardA_kNm2
			Else
				Return Math.Min(_ultimateCapacity_UpwardA_kNm2, _ultimateCapacity_UpwardB_kNm2)
			End If
		End Get
	End Property


	Private _spanX_AppliedCapacity_SnowDriftAlong_Ratio As Double
	''' <summary>
	''' Applied-to-capacity ratio for the drift case on span X. Span X and span Y are the two
	''' bays at the nearer end of the run, and the routines zero whichever ratio does not apply
	''' to this bay.
	''' </summary>
	Public Property SpanX_AppliedCapacity_SnowDriftAlong_Ratio() As Double
		Get
			Return _spanX_AppliedCapacity_SnowDriftAlong_Ratio
		End Get

		Set(ByVal value As Double)
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = value
		End Set
	End Property

	Private _spanY_AppliedCapacity_SnowDriftAlong_Ratio As Double
	Public Property SpanY_AppliedCapacity_SnowDriftAlong_Ratio() As Double
		Get
			Return _spanY_AppliedCapacity_SnowDriftAlong_Ratio
		End Get

		Set(ByVal value As Double)
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = value
		End Set
	End Property

	Private _deflection_Downward_mm As Double
	Public Property Deflection_Downward_mm() As Double
		Get
			Return _deflection_Downward_mm
		End Get

		Set(ByVal value As Double)
			_deflection_Downward_mm = value
		End Set
	End Property

	Private _deflection_UpwardWindPressure_mm As Double
	Public Property Deflection_UpwardWindPressure_mm() As Double
		Get
			Return _deflection_UpwardWindPressure_mm
		End Get
		Set(ByVal value As Double)
			_deflection_UpwardWindPressure_mm = value
		End Set
	End Property

	Private _deflection_UpwardWindSuction_mm As Double
	Public Property Deflection_UpwardWindSuction_mm() As Double
		Get
			Return _deflection_UpwardWindSuction_mm
		End Get
		Set(ByVal value As Double)
			_deflection_UpwardWindSuction_mm = value
		End Set
	End Property

	Private _sectionFailed As Boolean

	''' <summary>
	''' True after SelectSection finds no passing section, or after UpdateSection finds the
	''' current one failing.
	''' </summary>
	Public Property SectionFailed() As Boolean
		Get
			Return _sectionFailed
		End Get
		Set(ByVal value As Boolean)
			_sectionFailed = value
		End Set
	End Property

	''' <summary>
	''' Flags combine with Or. A section that fails downward capacity and downward deflection
	''' holds 1 Or 4 = 5; only Passed (0) lets SelectSection stop searching.
	''' </summary>
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SectionConditionsTypeConverter))>
	<Flags>
	Public Enum SectionConditions
		Passed = 0
		DownwardCapacityFailure = 1
		UpwardCapacityFailure = 2
		DownwardDeflectionExceeded = 4
		UpwardWindPressureDeflectionExceeded = 8
		UpwardWindSuctionDeflectionExceeded = 16
		NotPracticalSpan = 32

	End Enum

	Private _sectionCondition As SectionConditions
	''' <summary>
	''' Not saved. After a load it reads Passed, the constructor default, until a capacity
	''' routine runs, while the saved SectionFailed may say otherwise until then.
	''' </summary>
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.SectionConditionsTypeConverter))>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property SectionCondition() As SectionConditions
		Get
			Return _sectionCondition
		End Get
		Set(ByVal value As SectionConditions)
			_sectionCondition = value
		End Set
	End Property

	Private _rafterStay As Boolean
	<TypeConverter(GetType(Evriria.Solrorel.Design.Projects.RafterStayConverter))>
	Public Property RafterStay() As Boolean
		Get
			Return _rafterStay
		End Get
		Set(ByVal value As Boolean)
			_rafterStay = value
		End Set
	End Property


	Private _bayPurlinAppliedLoads As BayPurlinAppliedLoads
	''' <summary>
	''' The assigned collection is re-parented to this purlin so its entries can reach it.
	''' UpdateAppliedLoads replaces the collection with a fresh one on every run.
	''' </summary>
	Public Property BayPurlinAppliedLoads() As BayPurlinAppliedLoads
		Get
			Return _bayPurlinAppliedLoads
		End Get

		Set(ByVal value As BayPurlinAppliedLoads)
			value.Parent = Me
			_bayPurlinAppliedLoads = value
		End Set
	End Property

	''' <summary>
	''' Position within the owning bay's collection; it needs the parent to be set.
	''' </summary>
	Public ReadOnly Property Index() As Integer
		Get
			Return _parentBayPurlins.IndexOf(Me)
		End Get
	End Property

	''' <summary>
	''' Numbers purlin runs by their distinct start coordinate across the bays: Y for
	''' along-the-building bays, X otherwise. Coordinates are rounded to three decimals through
	''' a formatted string so that tiny differences do not split a run. For example, sorted
	''' start values of 1000, 2500 and 4000 give the purlin at 2500 the number 2. -1 means its
	''' own coordinate was not found.
	''' </summary>
	Public ReadOnly Property PurlinRunNumber() As Integer
		Get
			Dim coordinate As Double
			Dim coordinateList As New ArrayList

			For Each bay As Bay In _parentBays
				For Each bayPurlin As BayPurlin In bay.BayPurlins
					If _isAlongTheBuildingBays Then
						coordinate = CDbl(String.Format("{0:0.000}", bayPurlin.StartCoordinates_mm.Y))
					Else
						coordinate = CDbl(String.Format("{0:0.000}", bayPurlin.StartCoordinates_mm.X))
					End If

					If Not coordinateList.Contains(coordinate) Then coordinateList.Add(coordinate)
				Next
			Next

			' ArrayList.Sort orders the boxed Doubles ascending, so runs are numbered from the
			' smallest coordinate.
			coordinateList.Sort()

			If _isAlongTheBuildingBays Then
				coordinate = CDbl(String.Format("{0:0.000}", _startCoordinates_mm.Y))
			Else
				coordinate = CDbl(String.Format("{0:0.000}", _startCoordinates_mm.X))
			End If

			For i As Integer = 0 To coordinateList.Count - 1
				If DirectCast(coordinateList(i), Double) = coordinate Then Return i + 1
			Next

			Return -1
		End Get
	End Property


	Private _spanABay As Bay
	Public ReadOnly Property SpanABay() As Bay
		Get
			Return _spanABay
		End Get
	End Property

	Private _spanBBay As Bay
	Public ReadOnly Property SpanBBay() As Bay
		Get
			Return _spanBBay
		End Get
	End Property

	Private _bayIndex As Integer
	Public ReadOnly Property BayIndex() As Integer
		Get
			Return _bayIndex
		End Get
	End Property

	''' <summary>
	''' External means the run's first bay, or the bay whose purlin reaches the far end.
	''' lastBayIndexInThisSpan is one past the run (start plus number of bay spans), so a single
	''' span ends one below it, and a double span, covering two bays, starts two below it. For
	''' example, with start 0 and 5 bay spans, a single-span purlin in bay 4 or a double-span
	''' purlin in bay 3 is external.
	''' </summary>
	Public ReadOnly Property BayLocation() As BayLocations
		Get
			Dim lastBayIndexInThisSpan As Integer = _startBayIndex + _numberOfBaySpans

			If _bayIndex = _startBayIndex OrElse
				 (_spanType = SpanTypes.SingleSpan AndAlso _bayIndex = lastBayIndexInThisSpan - 1) OrElse
				 (_spanType = SpanTypes.DoubleSpan AndAlso _bayIndex = lastBayIndexInThisSpan - 2) Then
				Return BayLocations.ExternalBay
			Else
				Return BayLocations.InternalBay
			End If

		End Get
	End Property

	''' <summary>
	''' Distance between the end and start supports found at the purlin's start position, in X
	''' for along-the-building bays and in Y otherwise. It is negative when the end support lies
	''' at the smaller coordinate.
	''' </summary>
	Public ReadOnly Property TotalSpan_mm() As Double
		Get
			If _isAlongTheBuildingBays Then
				Return EndSupportingMemberAlong.StartCoordinates_mm.X - StartSupportingMemberAlong.StartCoordinates_mm.X
			Else
				Return EndSupportingMemberAcross.StartCoordinates_mm.Y - StartSupportingMemberAcross.StartCoordinates_mm.Y
			End If
		End Get
	End Property


	''' <summary>
	''' Length of purlin inside the span A bay: the bay size, less any part of the bay before
	''' the purlin's near end and after its far end, whichever way the purlin runs. For example,
	''' bay origin 0 and size 6000 with a purlin from 200 to 12000 give 6000 - 200 = 5800. The
	''' values are held as Single, so results carry Single precision.
	''' </summary>
	Public ReadOnly Property SpanA_mm() As Double
		Get
			Dim bayOrigin_mm As Single
			Dim baySize_mm As Single = _spanABay.BaySize_mm
			Dim endCoordinate_mm As Single
			Dim startCoordinate_mm As Single

			If _isAlongTheBuildingBays Then
				startCoordinate_mm = Math.Round(_startCoordinates_mm.X, 6)
				endCoordinate_mm = Math.Round(_endCoordinates_mm.X, 6)

				bayOrigin_mm = _spanABay.BayOrigin_mm.X
			Else
				startCoordinate_mm = Math.Round(_startCoordinates_mm.Y, 6)
				endCoordinate_mm = Math.Round(_endCoordinates_mm.Y, 6)

				bayOrigin_mm = _spanABay.BayOrigin_mm.Y
			End If

			Dim thisSpanDimension_mm As Double = baySize_mm

			' Start and end can be in either order because PositionFromX/Y swap them for web
			' orientation, hence the two mirrored branches.
			If startCoordinate_mm < endCoordinate_mm Then
				If startCoordinate_mm > bayOrigin_mm Then
					thisSpanDimension_mm -= (startCoordinate_mm - bayOrigin_mm)
				End If

				If endCoordinate_mm < bayOrigin_mm + baySize_mm Then
					thisSpanDimension_mm -= (bayOrigin_mm + baySize_mm - endCoordinate_mm)
				End If
			Else
				If endCoordinate_mm > bayOrigin_mm Then
					thisSpanDimension_mm -= (endCoordinate_mm - bayOrigin_mm)
				End If

				If startCoordinate_mm < bayOrigin_mm + baySize_mm Then
					thisSpanDimension_mm -= (bayOrigin_mm + baySize_mm - startCoordinate_mm)
				End If
			End If

			Return thisSpanDimension_mm

		End Get
	End Property

	''' <summary>
	''' For a double span, the same clipping is applied against the span B bay. For a single
	''' span, the sleeved systems and HeavyEndBayDoubleSpanLengths report span A again, so the
	''' maximum-span and equal-span tests see two equal spans. The two length-only systems
	''' report 0.
	''' </summary>
	Public ReadOnly Property SpanB_mm() As Double
		Get
			Select Case _spanType
				Case SpanTypes.DoubleSpan
					Dim bayOrigin_mm As Single
					Dim baySize_mm As Single = _spanBBay.BaySize_mm
					Dim endCoordinate_mm As Single
					Dim startCoordinate_mm As Single

					If _isAlongTheBuildingBays Then
						startCoordinate_mm = Math.Round(_startCoordinates_mm.X, 6)
						endCoordinate_mm = Math.Round(_endCoordinates_mm.X, 6)

						bayOrigin_mm = _spanBBay.BayOrigin_mm.X
					Else
						startCoordinate_mm = Math.Round(_startCoordinates_mm.Y, 6)
						endCoordinate_mm = Math.Round(_endCoordinates_mm.Y, 6)

						bayOrigin_mm = _spanBBay.BayOrigin_mm.Y
					End If

					Dim thisSpanDimension_mm As Double = baySize_mm

					If startCoordinate_mm < endCoordinate_mm Then
						If startCoordinate_mm > bayOrigin_mm Then
							thisSpanDimension_mm -= (startCoordinate_mm - bayOrigin_mm)
						End If

						If endCoordinate_mm < bayOrigin_mm + baySize_mm Then
							thisSpanDimension_mm -= (bayOrigin_mm + baySize_mm - endCoordinate_mm)
						End If
					Else
						If endCoordinate_mm > bayOrigin_mm Then
							thisSpanDimension_mm -= (endCoordinate_mm - bayOrigin_mm)
						End If

						If startCoordinate_mm < bayOrigin_mm + baySize_mm Then
							thisSpanDimension_mm -= (bayOrigin_mm + baySize_mm - startCoordinate_mm)
						End If
					End If

					Return thisSpanDimension_mm

				Case SpanTypes.SingleSpan
					Select Case _systemType
						Case SystemTypes.DoubleSpanSleeved,
								 SystemTypes.SingleSpanSleeved,
								 SystemTypes.HeavyEndBayDoubleSpanLengths
							Return SpanA_mm
						Case SystemTypes.HeavyEndBaySingleSpanLengths,
								 SystemTypes.SingleSpanLengths
							Return 0
					End Select

			End Select

		End Get
	End Property

	''' <summary>
	''' Spans count as equal within 501 mm: 6000 and 6500 differ by 500 and are equal, while
	''' 6000 and 6502 are not. The sleeved-system check uses this to choose the equal or the
	''' unequal deflection formula, and it also decides whether span B restraints are worked out
	''' as unequal.
	''' </summary>
	Public ReadOnly Property IsEqualSpan(ByVal spanA_mm As Double, ByVal spanB_mm As Double) As Boolean
		Get
			Return Math.Abs(spanA_mm - spanB_mm) <= 501 ' (mm)
		End Get
	End Property

	Public ReadOnly Property IsEqualSpan() As Boolean
		Get
			Return IsEqualSpan(SpanA_mm, SpanB_mm)
		End Get
	End Property

	''' <summary>
	''' The span that all the span-over-deflection ratios below are based on.
	''' </summary>
	Public ReadOnly Property MaximumSpan_mm() As Double
		Get
			Return Math.Max(SpanA_mm, SpanB_mm)
		End Get
	End Property

	''' <summary>
	''' Gap to the next purlin down the slope on the same side. Among same-side purlins in this
	''' bay, and double-span purlins of the previous bay (which also cross this bay), it takes
	''' the largest distance from the eaves that is still below this one. The floor of 0 stands
	''' for the eaves, so the lowest purlin's centres equal its own distance. For example, this
	''' purlin at 3000 with others at 1200 and 4500 gives 3000 - 1200 = 1800.
	''' </summary>
	Public ReadOnly Property CentresDownSlopeOnSlope_mm() As Double
		Get
			Dim thisDistanceFromEaves_mm As Double = Me.DistanceFromEavesOnSlope_mm
			Dim otherDistanceFromEaves_mm As Double
			Dim minimumDistanceFromEaves_mm As Double = 0

			For Each bayPurlin As BayPurlin In _parentBayPurlins
				With bayPurlin
					If .BayPosition = _bayPosition Then
						otherDistanceFromEaves_mm = .DistanceFromEavesOnSlope_mm
						' The strict comparisons leave out this purlin itself and any purlin
						' at exactly the same distance; purlins at 0 or below are never
						' chosen.
						If otherDistanceFromEaves_mm > minimumDistanceFromEaves_mm AndAlso otherDistanceFromEaves_mm < thisDistanceFromEaves_mm Then
							minimumDistanceFromEaves_mm = otherDistanceFromEaves_mm
						End If
					End If
				End With
			Next

			' Bay 0 has no previous bay, so only its own purlins count.
			If _spanABay.Index > 0 Then
				For Each bayPurlin As BayPurlin In _parentBays(_spanABay.Index - 1).BayPurlins
					With bayPurlin
						If .BayPosition = _bayPosition Then
							If .SpanType = SpanTypes.DoubleSpan Then
								otherDistanceFromEaves_mm = .DistanceFromEavesOnSlope_mm
								If otherDistanceFromEaves_mm > minimumDistanceFromEaves_mm AndAlso otherDistanceFromEaves_mm < thisDistanceFromEaves_mm Then
									minimumDistanceFromEaves_mm = otherDistanceFromEaves_mm
								End If
							End If
						End If
					End With
				Next
			End If

			Return thisDistanceFromEaves_mm - minimumDistanceFromEaves_mm
		End Get
	End Property

	''' <summary>
	''' Plan widths are slope widths times the slope cos; for example, 1800 mm at 10 degrees
	''' gives 1772.6 mm.
	''' </summary>
	Public ReadOnly Property CentresDownSlopeOnPlan_mm() As Double
		Get
			Return CentresDownSlopeOnSlope_mm * _baySlope_cos
		End Get
	End Property

	''' <summary>
	''' Mirror of the down-slope case measured from the apex: the gap to the next purlin towards
	''' the apex, or the full distance to the apex for the highest purlin.
	''' </summary>
	Public ReadOnly Property CentresUpSlopeOnSlope_mm() As Double
		Get
			Dim thisDistanceFromApex_mm As Double = Me.DistanceFromApexOnSlope_mm
			Dim otherDistanceFromApex_mm As Double
			Dim minimumDistanceFromApex_mm As Double = 0

			For Each bayPurlin As BayPurlin In _parentBayPurlins
				With bayPurlin
					If .BayPosition = _bayPosition Then
						otherDistanceFromApex_mm = .DistanceFromApexOnSlope_mm
						If otherDistanceFromApex_mm > minimumDistanceFromApex_mm AndAlso otherDistanceFromApex_mm < thisDistanceFromApex_mm Then
							minimumDistanceFromApex_mm = otherDistanceFromApex_mm
						End If
					End If
				End With
			Next

			If _spanABay.Index > 0 Then
				For Each bayPurlin As BayPurlin In _parentBays(_spanABay.Index - 1).BayPurlins
					With bayPurlin
						If .BayPosition = _bayPosition Then
							If .SpanType = SpanTypes.DoubleSpan Then
								otherDistanceFromApex_mm = .DistanceFromApexOnSlope_mm
								If otherDistanceFromApex_mm > minimumDistanceFromApex_mm AndAlso otherDistanceFromApex_mm < thisDistanceFromApex_mm Then
									minimumDistanceFromApex_mm = otherDistanceFromApex_mm
								End If
							End If
						End If
					End With
				Next
			End If

			Return thisDistanceFromApex_mm - minimumDistanceFromApex_mm
		End Get
	End Property

	Public ReadOnly Property CentresUpSlopeOnPlan_mm() As Double
		Get
			Return CentresUpSlopeOnSlope_mm * _baySlope_cos
		End Get
	End Property

	''' <summary>
	''' True unless a same-side purlin in this bay, or a double-span purlin of the previous bay,
	''' is strictly nearer the eaves. A tie still counts as closest, so two purlins at the same
	''' distance both return True.
	''' </summary>
	Public ReadOnly Property IsPurlinClosestToEaves() As Boolean
		Get
			Dim thisDistanceFromEaves_mm As Double = DistanceFromEavesOnSlope_mm

			For Each bayPurlin As BayPurlin In _parentBayPurlins
				With bayPurlin
					If .BayPosition = _bayPosition Then
						If .DistanceFromEavesOnSlope_mm < thisDistanceFromEaves_mm Then
							Return False
						End If
					End If
				End With
			Next

			If _spanABay.Index > 0 Then
				For Each bayPurlin As BayPurlin In _parentBays(_spanABay.Index - 1).BayPurlins
					With bayPurlin
						If .BayPosition = _bayPosition Then
							If .SpanType = SpanTypes.DoubleSpan Then
								If .DistanceFromEavesOnSlope_mm < thisDistanceFromEaves_mm Then
									Return False
								End If
							End If
						End If
					End With
				Next
			End If

			Return True
		End Get
	End Property

	Public ReadOnly Property IsPurlinClosestToApex() As Boolean
		Get
			Dim thisDistanceFromApex_mm As Double = DistanceFromApexOnSlope_mm

			For Each bayPurlin As BayPurlin In _parentBayPurlins
				With bayPurlin
					If .BayPosition = _bayPosition Then
						If .DistanceFromApexOnSlope_mm < thisDistanceFromApex_mm Then
							Return False
						End If
					End If
				End With
			Next

			If _spanABay.Index > 0 Then
				For Each bayPurlin As BayPurlin In _parentBays(_spanABay.Index - 1).BayPurlins
					With bayPurlin
						If .BayPosition = _bayPosition Then
							If .SpanType = SpanTypes.DoubleSpan Then
								If .DistanceFromApexOnSlope_mm < thisDistanceFromApex_mm Then
									Return False
								End If
							End If
						End If
					End With
				Next
			End If

			Return True
		End Get
	End Property

	Public ReadOnly Property IsPurlinInStartBay() As Boolean
		Get
			If _bayIndex = _startBayIndex Then Return True

			Return False
		End Get
	End Property

	''' <summary>
	''' Reads the frame's low-eaves flag for this purlin's side. CoverDownSlopeOnSlope_mm uses
	''' it to keep the lowest purlin at half centres instead of the whole strip to the eaves.
	''' </summary>
	Public ReadOnly Property LowEaves() As Boolean
		Get
			Dim isLowEaves As Boolean = False

			If _bayPosition = BayPositions.LeftHand Then
				If _parentFrame.LeftHandLowEaves Then
					isLowEaves = True
				End If
			Else
				If _parentFrame.RightHandLowEaves Then
					isLowEaves = True
				End If
			End If

			Return isLowEaves
		End Get
	End Property

	Public ReadOnly Property HighEaves() As Boolean
		Get
			Dim isHighEaves As Boolean = False

			If _bayPosition = BayPositions.LeftHand Then
				If _parentFrame.LeftHandHighEaves Then
					isHighEaves = True
				End If
			Else
				If _parentFrame.RightHandHighEaves Then
					isHighEaves = True
				End If
			End If

			Return isHighEaves
		End Get
	End Property

	''' <summary>
	''' Width of roof below this purlin that it carries. Normally this is half the gap to the
	''' next purlin down. The purlin nearest the eaves takes the whole gap to the eaves unless
	''' that side has low eaves. For example, centres of 1800 give 900, or 1800 for the eaves
	''' purlin.
	''' </summary>
	Public ReadOnly Property CoverDownSlopeOnSlope_mm() As Double
		Get
			Dim coverDownSlope_mm As Double = 0

			If LowEaves Then
				coverDownSlope_mm = CentresDownSlopeOnSlope_mm / 2
			Else
				If IsPurlinClosestToEaves Then
					coverDownSlope_mm = CentresDownSlopeOnSlope_mm
				Else
					coverDownSlope_mm = CentresDownSlopeOnSlope_mm / 2
				End If
			End If

			Return coverDownSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverDownSlopeOnPlan_mm() As Double
		Get
			Return CoverDownSlopeOnSlope_mm * _baySlope_cos
		End Get
	End Property

	''' <summary>
	''' Same rule upwards: half the gap to the next purlin up, or the whole gap to the apex for
	''' the highest purlin unless that side has high eaves.
	''' </summary>
	Public ReadOnly Property CoverUpSlopeOnSlope_mm() As Double
		Get
			Dim coverUpSlope_mm As Double = 0

			If HighEaves Then
				coverUpSlope_mm = CentresUpSlopeOnSlope_mm / 2
			Else
				If IsPurlinClosestToApex Then
					coverUpSlope_mm = CentresUpSlopeOnSlope_mm
				Else
					coverUpSlope_mm = CentresUpSlopeOnSlope_mm / 2
				End If
			End If

			Return coverUpSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverUpSlopeOnPlan_mm() As Double
		Get
			Return CoverUpSlopeOnSlope_mm * _baySlope_cos
		End Get
	End Property

	''' <summary>
	''' Total tributary width on slope, which SelectSection and UpdateSection pass as the purlin
	''' centres to every section check. For example, 900 down plus 1000 up gives 1900 mm.
	''' </summary>
	Public ReadOnly Property CoverWidthOnSlope_mm() As Double
		Get
			Return CoverDownSlopeOnSlope_mm + CoverUpSlopeOnSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthOnPlan_mm() As Double
		Get
			Return CoverDownSlopeOnPlan_mm + CoverUpSlopeOnPlan_mm
		End Get
	End Property

	''' <summary>
	''' Edges of the cover strip as distances from the eaves: the eaves distance minus the
	''' down-slope cover, or plus the up-slope cover. Distances from the apex grow down the
	''' slope, so the apex properties use the opposite signs.
	''' </summary>
	Public ReadOnly Property CoverWidthDownSlopeFromEavesOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnSlope) - CoverDownSlopeOnSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthUpSlopeFromEavesOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnSlope) + CoverUpSlopeOnSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthDownSlopeFromEavesOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnPlan) - CoverDownSlopeOnPlan_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthUpSlopeFromEavesOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnPlan) + CoverUpSlopeOnPlan_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthDownSlopeFromApexOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnSlope) + CoverDownSlopeOnSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthUpSlopeFromApexOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnSlope) - CoverUpSlopeOnSlope_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthDownSlopeFromApexOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnPlan) + CoverDownSlopeOnPlan_mm
		End Get
	End Property

	Public ReadOnly Property CoverWidthUpSlopeFromApexOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnPlan) - CoverUpSlopeOnPlan_mm
		End Get
	End Property

	Private _baySlope_degrees As Double

	Public ReadOnly Property BaySlope_degrees() As Double
		Get
			Return _baySlope_degrees
		End Get
	End Property

	''' <summary>
	''' Flat and mono-pitched roofs use the single roof pitch and hipped roofs the hipped pitch.
	''' Duo-pitched roofs pick the pitch by side: Face3 for the left hand, Face1 for the right.
	''' Any other roof type falls through, VB returns 0, and the slope cos becomes 1. Because
	''' this reads _bayPosition, the side must be correct when UpdateParentDependentProperties
	''' runs.
	''' </summary>
	Private Function GetBaySlope_degrees() As Double

		Select Case _parentFrame.RoofType

			Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves,
				BuildingDimensions.RoofTypes.FlatWithMansardEaves,
				BuildingDimensions.RoofTypes.FlatWithParapets,
				BuildingDimensions.RoofTypes.FlatWithSharpEaves,
				BuildingDimensions.RoofTypes.MonoPitched

				Return _parentBuildingDimensions.RoofPitch_degrees

			Case BuildingDimensions.RoofTypes.DuoPitched

				If _bayPosition = BayPositions.LeftHand Then
					Return _parentBuildingDimensions.Face3RoofPitch_degrees
				Else
					Return _parentBuildingDimensions.Face1RoofPitch_degrees
				End If

			Case BuildingDimensions.RoofTypes.Hipped

				Return _parentBuildingDimensions.HippedRoofPitch_degrees

		End Select

	End Function

	Private _baySlope_radians As Double


	''' <summary>
	''' Recomputed from degrees on every read instead of returning the cached radians.
	''' </summary>
	Public ReadOnly Property BaySlope_radians() As Double
		Get
			Return _baySlope_degrees * (Math.PI / 180)
		End Get
	End Property


	''' <summary>
	''' Returns 0 while no section is selected, so weights can be summed before design.
	''' </summary>
	Public ReadOnly Property SectionWeight_kgm() As Single
		Get
			If _selectedSection Is Nothing Then
				Return 0
			Else
				Return _selectedSection.SelfWeight_W_kgm
			End If
		End Get
	End Property

	Public ReadOnly Property FormattedSectionWeight_kgm() As String
		Get
			Return Format(SectionWeight_kgm, "0.000 kg/m")
		End Get
	End Property


	Public ReadOnly Property DimensionFromEavesOnSlope() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.EavesToApexOnSlope
		End Get
	End Property

	Public ReadOnly Property DistanceFromEavesOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnSlope)
		End Get
	End Property

	Public ReadOnly Property DimensionFromEavesOnPlan() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.EavesToApexOnPlan
		End Get
	End Property

	Public ReadOnly Property DistanceFromEavesOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.EavesToApexOnPlan)
		End Get
	End Property

	Public ReadOnly Property DistanceFromApexOnSlope() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.ApexToEavesOnSlope
		End Get
	End Property

	Public ReadOnly Property DistanceFromApexOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnSlope)
		End Get
	End Property

	Public ReadOnly Property DistanceFromApexOnPlan() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.ApexToEavesOnPlan
		End Get
	End Property

	Public ReadOnly Property DistanceFromApexOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.ApexToEavesOnPlan)
		End Get
	End Property

	Public ReadOnly Property DistanceFromSupportStartOnSlope() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.SupportStartOnSlope
		End Get
	End Property

	Public ReadOnly Property DistanceFromSupportStartOnSlope_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.SupportStartOnSlope)
		End Get
	End Property

	Public ReadOnly Property DistanceFromSupportStartOnPlan() As Boolean
		Get
			Return _distanceFromType = DistanceFromTypes.SupportStartOnPlan
		End Get
	End Property

	Public ReadOnly Property DistanceFromSupportStartOnPlan_mm() As Double
		Get
			Return Distance_mm(DistanceFromTypes.SupportStartOnPlan)
		End Get
	End Property

	''' <summary>
	''' Worst factored downward load over the downward capacity, raised to either drift ratio if
	''' that is larger. For example, 1.26 / 1.50 = 0.84, but a span X drift ratio of 0.90 makes
	''' the result 0.90. Above 1 means the downward check failed.
	''' </summary>
	Public ReadOnly Property AppliedCapacity_Downward_Ratio() As Double
		Get
			Dim ratio As Double = _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 / _ultimateCapacity_Downward_kNm2

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > ratio Then ratio = _spanX_AppliedCapacity_SnowDriftAlong_Ratio
			If _spanY_AppliedCapacity_SnowDriftAlong_Ratio > ratio Then ratio = _spanY_AppliedCapacity_SnowDriftAlong_Ratio

			Return ratio
		End Get
	End Property

	Public ReadOnly Property FormattedAppliedCapacity_Downward_Ratio() As String
		Get
			Return Format(AppliedCapacity_Downward_Ratio, "0.000 (Ratio)")
		End Get
	End Property

	''' <summary>
	''' For double spans this divides by the weaker of the A and B upward capacities, through
	''' UltimateCapacity_Upward_kNm2.
	''' </summary>
	Public ReadOnly Property AppliedCapacity_Upward_Ratio() As Double
		Get

			Return _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 / UltimateCapacity_Upward_kNm2
		End Get
	End Property

	Public ReadOnly Property FormattedAppliedCapacity_Upward_Ratio() As String
		Get
			Return Format(AppliedCapacity_Upward_Ratio, "0.000 (Ratio)")
		End Get
	End Property


	Public ReadOnly Property FormattedDeflection_Downward_mm() As String
		Get
			Return Format(_deflection_Downward_mm, "0.000 mm")
		End Get
	End Property

	''' <summary>
	''' Expressed as span over deflection: 6000 mm with 25 mm of deflection gives 240, shown as
	''' 240.0 (span/n), and larger is better. Zero deflection returns 0 instead of dividing.
	''' </summary>
	Public ReadOnly Property Deflection_Downward_Ratio() As Double
		Get
			If _deflection_Downward_mm = 0 Then Return 0

			Return MaximumSpan_mm / _deflection_Downward_mm
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_Downward_Ratio() As String
		Get
			Return Format(Deflection_Downward_Ratio, "0.0 (span/n)")
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_UpwardWindPressure_mm() As String
		Get
			Return Format(_deflection_UpwardWindPressure_mm, "0.000 mm")
		End Get
	End Property

	Public ReadOnly Property Deflection_UpwardWindPressure_Ratio() As Double
		Get
			If _deflection_UpwardWindPressure_mm = 0 Then Return 0

			Return MaximumSpan_mm / _deflection_UpwardWindPressure_mm
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_UpwardWindPressure_Ratio() As String
		Get
			Return Format(Deflection_UpwardWindPressure_Ratio, "0.0 (span/n)")
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_UpwardWindSuction_mm() As String
		Get
			Return Format(_deflection_UpwardWindSuction_mm, "0.000 mm")
		End Get
	End Property

	Public ReadOnly Property Deflection_UpwardWindSuction_Ratio() As Double
		Get
			If _deflection_UpwardWindSuction_mm = 0 Then Return 0

			Return MaximumSpan_mm / _deflection_UpwardWindSuction_mm
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_UpwardWindSuction_Ratio() As String
		Get
			Return Format(Deflection_UpwardWindSuction_Ratio, "0.0 (span/n)")
		End Get
	End Property

	''' <summary>
	''' The governing upward movement is the larger of the wind pressure and wind suction
	''' deflections.
	''' </summary>
	Public ReadOnly Property Deflection_Upward_mm() As Double
		Get
			Return Math.Max(_deflection_UpwardWindPressure_mm, _deflection_UpwardWindSuction_mm)
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_Upward_mm() As String
		Get
			Return Format(Deflection_Upward_mm, "0.000 mm")
		End Get
	End Property

	Public ReadOnly Property Deflection_Upward_Ratio() As Double
		Get
			Dim deflection1_mm As Double = Deflection_Upward_mm

			If deflection1_mm = 0 Then Return 0

			Return MaximumSpan_mm / deflection1_mm
		End Get
	End Property

	Public ReadOnly Property FormattedDeflection_Upward_Ratio() As String
		Get
			Return Format(Deflection_Upward_Ratio, "0.0 (span/n)")
		End Get
	End Property


	''' <summary>
	''' Supports found at the purlin's start coordinate. The Along pair serve along-the-building
	''' bays and are located by Y; the Across pair serve the other direction and are located by
	''' X.
	''' </summary>
	Public ReadOnly Property StartSupportingMemberAlong() As BaySupport
		Get
			Return StartSupportingMemberAtPointAlong(_startCoordinates_mm.Y)
		End Get
	End Property

	Public ReadOnly Property EndSupportingMemberAlong() As BaySupport
		Get
			Return EndSupportingMemberAtPointAlong(_startCoordinates_mm.Y)
		End Get
	End Property

	Public ReadOnly Property StartSupportingMemberAcross() As BaySupport
		Get
			Return StartSupportingMemberAtPointAcross(_startCoordinates_mm.X)
		End Get
	End Property

	Public ReadOnly Property EndSupportingMemberAcross() As BaySupport
		Get
			Return EndSupportingMemberAtPointAcross(_startCoordinates_mm.X)
		End Get
	End Property

	''' <summary>
	''' Negates the start support's slope across, giving the rotation to draw the purlin in
	''' elevation. It is 0 when no support is found at the start.
	''' </summary>
	Public ReadOnly Property AlongElevationRotation_degrees() As Single
		Get
			If StartSupportingMemberAlong Is Nothing Then Return 0

			Return (-StartSupportingMemberAlong.SlopeAcross_degrees)
		End Get
	End Property

	Public ReadOnly Property AcrossElevationRotation_degrees() As Single
		Get
			If StartSupportingMemberAcross Is Nothing Then Return 0

			Return (-StartSupportingMemberAcross.SlopeAlong_degrees)
		End Get
	End Property

	''' <summary>
	''' True only when the plan bearing from start to end, as AngleR returns it, is exactly 0 or
	''' -90 degrees. Because PositionFromX/Y swap the ends by BackOfWebFacingApex, the answer
	''' follows that setting.
	''' </summary>
	Public ReadOnly Property BackOfWebOnLeft() As Boolean
		Get
			Dim bearing_degrees As Double = Evriria.Drawing.Line2DF.AngleR(_startCoordinates_mm.ToPoint2DR, _endCoordinates_mm.ToPoint2DR)

			If bearing_degrees = -90 Or bearing_degrees = 0 Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Public ReadOnly Property BaySlope_cos() As Double
		Get
			Return _baySlope_cos
		End Get
	End Property

	Public ReadOnly Property BaySlope_sin() As Double
		Get
			Return _baySlope_sin
		End Get
	End Property

	Public ReadOnly Property BaySlope_tan() As Double
		Get
			Return _baySlope_tan
		End Get
	End Property

	''' <summary>
	''' "P" followed by the section number, for example "P2".
	''' </summary>
	Public ReadOnly Property MultibeamSectionKey() As String
		Get
			Return ("P" & MultibeamSectionNumber)
		End Get
	End Property

	''' <summary>
	''' Rank of this purlin's section among the distinct sections used by purlins of
	''' along-the-building bays in every frame, counted in the catalogue's weight order. For
	''' example, with used sections B and D in a catalogue A, B, C, D sorted by weight, a purlin
	''' with D counts B, then D, and gets 2. A section not among those collected gets only the
	''' number of lighter used sections, possibly 0.
	''' </summary>
	Public ReadOnly Property MultibeamSectionNumber() As Integer
		Get
			Dim sectionReference As String
			Dim sectionReferenceList As New List(Of String)

			For Each buildingDimensionsFrame As BuildingDimensionsFrame In _parentFrames
				With buildingDimensionsFrame
					For Each bay As Bay In .BuildingBays.AlongTheBuildingBays
						With bay
							For Each bayPurlin As BayPurlin In bay.BayPurlins
								With bayPurlin
									sectionReference = .SelectedSectionName
									If sectionReferenceList.Contains(sectionReference) = False Then sectionReferenceList.Add(sectionReference)
								End With
							Next
						End With
					Next
				End With
			Next

			Dim sectionNumber As Integer = 0

			For Each multibeamSection As MultibeamSection In Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
				sectionReference = multibeamSection.SectionReference
				If sectionReferenceList.Contains(sectionReference) Then sectionNumber += 1
				If sectionReference = _selectedSectionName Then Exit For
			Next

			Return sectionNumber
		End Get
	End Property

	''' <summary>
	''' Numbers 1 to 12 get fixed colours; 0 and anything above 12 all share Gold.
	''' </summary>
	Public ReadOnly Property SectionColor() As Color
		Get
			Dim sectionNumber As Integer = MultibeamSectionNumber

			Select Case sectionNumber
				Case 1
					Return Color.RoyalBlue
				Case 2
					Return Color.Orange
				Case 3
					Return Color.LightGreen
				Case 4
					Return Color.Teal
				Case 5
					Return Color.Yellow
				Case 6
					Return Color.Gray
				Case 7
					Return Color.Purple
				Case 8
					Return Color.Brown
				Case 9
					Return Color.DarkGreen
				Case 10
					Return Color.Pink
				Case 11
					Return Color.Navy
				Case 12
					Return Color.Chocolate
				Case Else
					Return Color.Gold
			End Select
		End Get
	End Property

	''' <summary>
	''' Tells whether this bay's purlin is sleeved to the purlin of the bay before it in the
	''' run. SingleSpanSleeved and both heavy end bay systems sleeve every purlin except the one
	''' in the start bay, and SingleSpanLengths never sleeves. lastBayIndexInThisSpan is the
	''' start index plus the number of bay spans, and the parity of that number decides the
	''' DoubleSpanSleeved cases.
	''' </summary>
	Public ReadOnly Property SleevedToPreviousBayPurlin() As Boolean
		Get
			Dim bayIndex As Integer = _bayIndex
			Dim numberOfBaySpans As Integer = _numberOfBaySpans
			Dim lastBayIndexInThisSpan As Integer = _startBayIndex + numberOfBaySpans
			Dim numberOfBaySpanIsEvenNumber As Boolean = (numberOfBaySpans Mod 2 = 0)

			Select Case _systemType
				Case SystemTypes.DoubleSpanSleeved
					' A run that starts with a single span is sleeved right after it, and at
					' lastBayIndexInThisSpan when the bay-span count is even. A run that
					' starts with a double span is sleeved only at lastBayIndexInThisSpan,
					' when the count is odd.
					If _startBaySpanType = SpanTypes.SingleSpan Then
						If bayIndex = _startBayIndex + 1 OrElse (bayIndex = lastBayIndexInThisSpan AndAlso numberOfBaySpanIsEvenNumber = True) Then Return True

						Return False
					Else
						If bayIndex = lastBayIndexInThisSpan AndAlso numberOfBaySpanIsEvenNumber = False Then Return True

						Return False
					End If

				Case SystemTypes.SingleSpanSleeved
					If bayIndex = _startBayIndex Then
						Return False
					Else
						Return True
					End If

				Case SystemTypes.HeavyEndBayDoubleSpanLengths
					If bayIndex = _startBayIndex Then
						Return False
					Else
						Return True
					End If

				Case SystemTypes.HeavyEndBaySingleSpanLengths
					If bayIndex = _startBayIndex Then
						Return False
					Else
						Return True
					End If

				Case SystemTypes.SingleSpanLengths
					Return False

			End Select

		End Get
	End Property

	''' <summary>
	''' Every system except SingleSpanLengths counts as sleeved. The result is passed to the
	''' capacity routines as considerSleeves.
	''' </summary>
	Public ReadOnly Property Sleeved() As Boolean
		Get
			If _systemType = SystemTypes.SingleSpanLengths Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' Rectangle of roof the purlin carries, as four plan points: start down-slope, start
	''' up-slope, end up-slope, end down-slope. A purlin lying along X is widened in Y; any
	''' other angle is widened in X. Left-hand eaves lie at smaller coordinates, so the
	''' down-slope offset subtracts there and adds on the right hand. For example, a left-hand
	''' purlin at Y 5000 with 900 down and 1000 up covers Y 4100 to 6000.
	''' </summary>
	Public ReadOnly Property CoverZoneToPolygon2DF(ByVal returnPolygonOnPlan As Boolean) As Polygon2DF
		Get
			Dim upSlope_mm As Single
			Dim downSlope_mm As Single

			If returnPolygonOnPlan Then
				downSlope_mm = CoverDownSlopeOnPlan_mm
				upSlope_mm = CoverUpSlopeOnPlan_mm
			Else
				downSlope_mm = CoverDownSlopeOnSlope_mm
				upSlope_mm = CoverUpSlopeOnSlope_mm
			End If

			Dim startCoordinate As PointF = _startCoordinates_mm.ToPointF
			Dim endCoordinate As PointF = _endCoordinates_mm.ToPointF
			Dim angle As Single = Line2DF.AngleF(startCoordinate, endCoordinate)

			' angle Mod 180 = 0 holds for 0, 180 and -180, which are all the bearings parallel
			' to X.
			If angle Mod 180 = 0 Then
				If _bayPosition = BayPositions.LeftHand Then
					Return New Polygon2DF({New PointF(startCoordinate.X, startCoordinate.Y - downSlope_mm),
																	New PointF(startCoordinate.X, startCoordinate.Y + upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y + upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y - downSlope_mm)})
				Else
					Return New Polygon2DF({New PointF(startCoordinate.X, startCoordinate.Y + downSlope_mm),
																	New PointF(startCoordinate.X, startCoordinate.Y - upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y - upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y + downSlope_mm)})
				End If
			Else
				If _bayPosition = BayPositions.LeftHand Then
					Return New Polygon2DF({New PointF(startCoordinate.X - downSlope_mm, startCoordinate.Y),
																	New PointF(startCoordinate.X + upSlope_mm, startCoordinate.Y),
																	New PointF(endCoordinate.X + upSlope_mm, endCoordinate.Y),
																	New PointF(endCoordinate.X - downSlope_mm, endCoordinate.Y)})
				Else
					Return New Polygon2DF({New PointF(startCoordinate.X + downSlope_mm, startCoordinate.Y),
																	New PointF(startCoordinate.X - upSlope_mm, startCoordinate.Y),
																	New PointF(endCoordinate.X - upSlope_mm, endCoordinate.Y),
																	New PointF(endCoordinate.X + downSlope_mm, endCoordinate.Y)})
				End If
			End If

		End Get
	End Property

	Public ReadOnly Property CoverZoneOnPlanToPolygon2DF() As Polygon2DF
		Get
			Return CoverZoneToPolygon2DF(True)
		End Get
	End Property

	Public ReadOnly Property CoverZoneOnSlopeToPolygon2DF() As Polygon2DF
		Get
			Return CoverZoneToPolygon2DF(False)
		End Get
	End Property

	''' <summary>
	''' Cover rectangle trimmed to span A. A left-hand purlin along X runs from its start to
	''' start plus SpanA_mm. A right-hand one runs from start minus span B (0 for a single span)
	''' to its end. Purlins at any other angle get the full-length rectangle, as in
	''' CoverZoneToPolygon2DF.
	''' </summary>
	Public ReadOnly Property SpanACoverZoneToPolygon2DF(ByVal returnPolygonOnPlan As Boolean) As Polygon2DF
		Get
			Dim upSlope_mm As Single
			Dim downSlope_mm As Single

			If returnPolygonOnPlan Then
				downSlope_mm = CoverDownSlopeOnPlan_mm
				upSlope_mm = CoverUpSlopeOnPlan_mm
			Else
				downSlope_mm = CoverDownSlopeOnSlope_mm
				upSlope_mm = CoverUpSlopeOnSlope_mm
			End If

			Dim startCoordinate As PointF = _startCoordinates_mm.ToPointF
			Dim endCoordinate As PointF = _endCoordinates_mm.ToPointF
			Dim bay1_mm As Single = SpanA_mm
			Dim bay2_mm As Single

			If SpanType = SpanTypes.SingleSpan Then
				bay2_mm = 0
			Else
				bay2_mm = SpanB_mm
			End If


			Dim angle As Single = Line2DF.AngleF(startCoordinate, endCoordinate)

			If angle Mod 180 = 0 Then
				If _bayPosition = BayPositions.LeftHand Then
					Return New Polygon2DF({New PointF(startCoordinate.X, startCoordinate.Y - downSlope_mm),
																	New PointF(startCoordinate.X, startCoordinate.Y + upSlope_mm),
																	New PointF(startCoordinate.X + bay1_mm, endCoordinate.Y + upSlope_mm),
																	New PointF(startCoordinate.X + bay1_mm, endCoordinate.Y - downSlope_mm)})
				Else
					Return New Polygon2DF({New PointF(startCoordinate.X - bay2_mm, startCoordinate.Y + downSlope_mm),
																	New PointF(startCoordinate.X - bay2_mm, startCoordinate.Y - upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y - upSlope_mm),
																	New PointF(endCoordinate.X, endCoordinate.Y + downSlope_mm)})
				End If
			Else
				If _bayPosition = BayPositions.LeftHand Then
					Return New Polygon2DF({New PointF(startCoordinate.X - downSlope_mm, startCoordinate.Y),
																	New PointF(startCoordinate.X + upSlope_mm, startCoordinate.Y),
																	New PointF(endCoordinate.X + upSlope_mm, endCoordinate.Y),
																	New PointF(endCoordinate.X - downSlope_mm, endCoordinate.Y)})
				Else
					Return New Polygon2DF({New PointF(startCoordinate.X + downSlope_mm, startCoordinate.Y),
																	New PointF(startCoordinate.X - upSlope_mm, startCoordinate.Y),
																	New PointF(endCoordinate.X - upSlope_mm, endCoordinate.Y),
																	New PointF(endCoordinate.X + downSlope_mm, endCoordinate.Y)})
				End If
			End If

		End Get
	End Property

	Public ReadOnly Property SpanACoverZoneOnPlanToPolygon2DF() As Polygon2DF
		Get
			Return SpanACoverZoneToPolygon2DF(True)
		End Get
	End Property

	Public ReadOnly Property spanACoverZoneOnSlopeToPolygon2DF() As Polygon2DF
		Get
			Return SpanACoverZoneToPolygon2DF(False)
		End Get
	End Property

	''' <summary>
	''' For a purlin along X this is the part after span A: left hand from start plus SpanA_mm
	''' to the end, right hand from start minus span B to the start. Purlins at any other angle
	''' get Nothing, so callers must check the result.
	''' </summary>
	Public ReadOnly Property SpanBCoverZoneToPolygon2DF(ByVal returnPolygonOnPlan As Boolean) As Polygon2DF
		Get
			Dim upSlope_mm As Single
			Dim downSlope_mm As Single

			If returnPolygonOnPlan Then
				downSlope_mm = CoverDownSlopeOnPlan_mm
				upSlope_mm = CoverUpSlopeOnPlan_mm
			Else
				downSlope_mm = CoverDownSlopeOnSlope_mm
				upSlope_mm = CoverUpSlopeOnSlope_mm
			End If

			Dim startCoordinate As PointF = _startCoordinates_mm.ToPointF
			Dim endCoordinate As PointF = _endCoordinates_mm.ToPointF
			Dim bay1_mm As Single = SpanA_mm
			Dim bay2_mm As Single

			If SpanType = SpanTypes.SingleSpan Then
				bay2_mm = 0
			Else
				bay2_mm = SpanB_mm
			End If


			Dim angle As Single = Line2DF.AngleF(startCoordinate, endCoordinate)

			If angle Mod 180 = 0 Then
				If _bayPosition = BayPositions.LeftHand Then
					Return New Polygon2DF({New PointF(startCoordinate.X + bay1_mm, startCoordinate.Y - downSlope_mm),
																					New PointF(startCoordinate.X + bay1_mm, startCoordinate.Y + upSlope_mm),
																					New PointF(endCoordinate.X, endCoordinate.Y + upSlope_mm),
																					New PointF(endCoordinate.X, endCoordinate.Y - downSlope_mm)})
				Else
					Return New Polygon2DF({New PointF(startCoordinate.X - bay2_mm, startCoordinate.Y + downSlope_mm),
																					New PointF(startCoordinate.X - bay2_mm, startCoordinate.Y - upSlope_mm),
																					New PointF(startCoordinate.X, endCoordinate.Y - upSlope_mm),
																					New PointF(startCoordinate.X, endCoordinate.Y + downSlope_mm)})
				End If
			Else
				Return Nothing
			End If

		End Get
	End Property

	Public ReadOnly Property SpanBCoverZoneOnPlanToPolygon2DF() As Polygon2DF
		Get
			Return SpanBCoverZoneToPolygon2DF(True)
		End Get
	End Property

	Public ReadOnly Property SpanBCoverZoneOnSlopeToPolygon2DF() As Polygon2DF
		Get
			Return SpanBCoverZoneToPolygon2DF(False)
		End Get
	End Property

	Public Sub New()
		' Must have default values because sometimes when saved, nothing is written to xml file
		_parent = Nothing
		' A single run of one bay span, using simple lengths, with deflection divisors 180 and
		' 150. Both restraint counts start at -2, which has no text, and the condition starts
		' as Passed.
		_systemType = SystemTypes.SingleSpanLengths
		_numberOfBaySpans = 1
		_spanType = BayPurlin.SpanTypes.DoubleSpan
		_startBaySpanType = BayPurlin.SpanTypes.SingleSpan
		_distanceFromType = DistanceFromTypes.ApexToEavesOnSlope
		_deflectionLimit_Downward = 180
		_deflectionLimit_Upward = 150
		_selectedSectionName = ""
		_selectedNumberOfRestraintsA = -2
		_selectedNumberOfRestraintsB = -2
		_backOfWebFacingApex = False
		_sectionCondition = SectionConditions.Passed
		_rafterStay = False
	End Sub

	Public Sub New(ByVal parent As Object)
		' Me.New runs first so the defaults exist before the Parent setter rebuilds the cached
		' geometry and slope.
		Me.New()
		Me.Parent = parent
	End Sub

	''' <summary>
	''' Moves every purlin of this run, matched by StartBayIndex and StartPurlinID, to the same
	''' side, reference and distance. Each member first returns to its InitialSpanType. If a
	''' double span cannot be placed it retries as a single span, and returns to double if that
	''' also fails. The first member that cannot be placed ends the loop, and the run is then
	''' put back at this purlin's original side, reference and distance. Returns True only when
	''' every member was placed.
	''' </summary>
	Public Function UpdatePurlinRun_PositionFromDistance(ByVal bayPosition As BayPositions, ByVal distanceFromType As DistanceFromTypes, ByVal distance_mm As Double) As Boolean
		Dim originalBayPosition As BayPositions = _bayPosition
		Dim originalDistanceFromType As DistanceFromTypes = _distanceFromType
		Dim originalDistanceFrom_mm As Double = _distanceFrom_mm

		' Only this purlin's stored reference changes here; each member is positioned with the
		' new reference passed as a parameter.
		_distanceFromType = distanceFromType

		Dim positionFailed As Boolean = False

		For Each bay As Bay In _parentBays
			For Each bayPurlin As BayPurlin In bay.BayPurlins
				With bayPurlin
					If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
						If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

						.DistanceFromValid = .PositionFromDistance(bayPosition, distanceFromType, distance_mm)

						If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
							.SpanType = SpanTypes.SingleSpan
							.DistanceFromValid = .PositionFromDistance(bayPosition, distanceFromType, distance_mm)
							If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
						End If

						If .DistanceFromValid = False Then positionFailed = True

						' Only the first matching purlin in each bay is moved.
						Exit For
					End If
				End With
			Next

			If positionFailed Then Exit For
		Next

		If positionFailed Then
			_distanceFromType = originalDistanceFromType
			' Put the purlin run back where it was
			For Each bay As Bay In _parentBays
				For Each bayPurlin As BayPurlin In bay.BayPurlins
					With bayPurlin
						If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
							' Members whose side, reference and distance already match this
							' purlin's original values are left where they are.
							If .BayPosition <> originalBayPosition OrElse .DistanceFromType <> originalDistanceFromType OrElse .DistanceFrom_mm <> originalDistanceFrom_mm Then
								If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

								.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)

								If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
									.SpanType = SpanTypes.SingleSpan
									.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)
									If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
								End If
							End If

							Exit For
						End If
					End With
				Next
			Next
		End If

		Return Not positionFailed
	End Function

	''' <summary>
	''' Same run update and rollback as UpdatePurlinRun_PositionFromDistance, but each member is
	''' placed at a plan X coordinate. The rollback still restores the original side, reference
	''' and distance. Nothing is returned, so read DistanceFromValid afterwards.
	''' </summary>
	Public Sub UpdatePurlinRun_PositionFromX(ByVal x_mm As Double)
		Dim originalBayPosition As BayPositions = _bayPosition
		Dim originalDistanceFromType As DistanceFromTypes = _distanceFromType
		Dim originalDistanceFrom_mm As Double = _distanceFrom_mm

		Dim positionFailed As Boolean = False

		For Each bay As Bay In _parentBays
			For Each bayPurlin As BayPurlin In bay.BayPurlins
				With bayPurlin
					If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
						If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

						.DistanceFromValid = .PositionFromX(x_mm)

						If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
							.SpanType = SpanTypes.SingleSpan
							.DistanceFromValid = .PositionFromX(x_mm)
							If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
						End If

						If .DistanceFromValid = False Then positionFailed = True

						Exit For
					End If
				End With
			Next

			If positionFailed Then Exit For
		Next

		If positionFailed Then
			' Put the purlin run back where it was
			For Each bay As Bay In _parentBays
				For Each bayPurlin As BayPurlin In bay.BayPurlins
					With bayPurlin
						If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
							If .BayPosition <> originalBayPosition OrElse .DistanceFromType <> originalDistanceFromType OrElse .DistanceFrom_mm <> originalDistanceFrom_mm Then
								If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

								.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)

								If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
									.SpanType = SpanTypes.SingleSpan
									.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)
									If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
								End If
							End If

							Exit For
						End If
					End With
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' The along-the-building counterpart: each run member is placed at plan Y, with the same
	''' single-span retry and the same rollback to the original distance.
	''' </summary>
	Public Sub UpdatePurlinRun_PositionFromY(ByVal y_mm As Double)
		Dim originalBayPosition As BayPositions = _bayPosition
		Dim originalDistanceFromType As DistanceFromTypes = _distanceFromType
		Dim originalDistanceFrom_mm As Double = _distanceFrom_mm

		Dim positionFailed As Boolean = False

		For Each bay As Bay In _parentBays
			For Each bayPurlin As BayPurlin In bay.BayPurlins
				With bayPurlin
					If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
						If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

						.DistanceFromValid = .PositionFromY(y_mm)

						If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
							.SpanType = SpanTypes.SingleSpan
							.DistanceFromValid = .PositionFromY(y_mm)
							If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
						End If

						If .DistanceFromValid = False Then positionFailed = True

						Exit For
					End If
				End With
			Next

			If positionFailed Then Exit For
		Next

		If positionFailed Then
			' Put the purlin run back where it was
			For Each bay As Bay In _parentBays
				For Each bayPurlin As BayPurlin In bay.BayPurlins
					With bayPurlin
						If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
							If .BayPosition <> originalBayPosition OrElse .DistanceFromType <> originalDistanceFromType OrElse .DistanceFrom_mm <> originalDistanceFrom_mm Then
								If .SpanType <> .InitialSpanType Then .SpanType = .InitialSpanType

								.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)

								If .DistanceFromValid = False AndAlso .SpanType = SpanTypes.DoubleSpan Then
									.SpanType = SpanTypes.SingleSpan
									.DistanceFromValid = .PositionFromDistance(originalBayPosition, originalDistanceFromType, originalDistanceFrom_mm)
									If .DistanceFromValid = False Then .SpanType = SpanTypes.DoubleSpan
								End If
							End If

							Exit For
						End If
					End With
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' Writes the value through SetSystemType to the first purlin of this run in each bay. No
	''' repositioning and no section re-check follow.
	''' </summary>
	Public Sub UpdatePurlinRun_SystemType(ByVal systemType As SystemTypes)
		For Each bay As Bay In _parentBays
			For Each bayPurlin As BayPurlin In bay.BayPurlins
				With bayPurlin
					If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
						.SetSystemType(systemType)
						Exit For
					End If
				End With
			Next
		Next
	End Sub

	Public Sub UpdatePurlinRun_NumberOfBaySpans(ByVal numberOfBaySpans As Integer)
		For Each bay As Bay In _parentBays
			For Each bayPurlin As BayPurlin In bay.BayPurlins
				With bayPurlin
					If .StartBayIndex = _startBayIndex AndAlso .StartPurlinID = _startPurlinID Then
						.SetNumberOfBaySpans(numberOfBaySpans)
						Exit For
					End If
				End With
			Next
		Next
	End Sub

	''' <summary>
	''' Places this purlin at plan Y between the supports found at that Y, for
	''' along-the-building bays. If either support is missing it returns False and leaves the
	''' coordinates unchanged. Otherwise it sets both ends, picks the side against the left-hand
	''' apex Y, and rewrites _distanceFrom_mm from the new Y so the stored distance matches
	''' where the purlin actually is.
	''' </summary>
	Public Function PositionFromY(ByVal y_mm As Double) As Boolean
		Dim startSupportingMember As BaySupport = StartSupportingMemberAtPointAlong(y_mm)
		Dim endSupportingMember As BaySupport = EndSupportingMemberAtPointAlong(y_mm)

		If startSupportingMember Is Nothing OrElse endSupportingMember Is Nothing Then Return False

		Dim distanceOnPlan_mm As Double
		Dim purlinEndCoordinates_mm As Point3DR
		Dim purlinStartCoordinates_mm As Point3DR
		' Seating offset of the purlin, measured square to the rafter: the sheeting dimension
		' plus half the rafter depth. For example, 150 + 400 / 2 = 350 mm.
		Dim purlinSheetingDimension_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
		Dim startSupportCoordinates_mm As New Line3DR(startSupportingMember.StartCoordinates_mm, startSupportingMember.EndCoordinates_mm)
		Dim endSupportCoordinates_mm As New Line3DR(endSupportingMember.StartCoordinates_mm, endSupportingMember.EndCoordinates_mm)

		PositionFromYOnPlan(y_mm, startSupportCoordinates_mm, endSupportCoordinates_mm, purlinSheetingDimension_mm, purlinStartCoordinates_mm, purlinEndCoordinates_mm)

		' Start and end are swapped according to BackOfWebFacingApex and whether the start
		' support runs towards smaller Y. This fixes the purlin's direction, and so the way
		' its web faces.
		If _backOfWebFacingApex Then
			If startSupportCoordinates_mm.StartPoint.Y > startSupportCoordinates_mm.EndPoint.Y Then
				_startCoordinates_mm = purlinStartCoordinates_mm
				_endCoordinates_mm = purlinEndCoordinates_mm
			Else
				_startCoordinates_mm = purlinEndCoordinates_mm
				_endCoordinates_mm = purlinStartCoordinates_mm
			End If
		Else
			If startSupportCoordinates_mm.StartPoint.Y > startSupportCoordinates_mm.EndPoint.Y Then
				_startCoordinates_mm = purlinEndCoordinates_mm
				_endCoordinates_mm = purlinStartCoordinates_mm
			Else
				_startCoordinates_mm = purlinStartCoordinates_mm
				_endCoordinates_mm = purlinEndCoordinates_mm
			End If
		End If

		' A start below the left-hand apex Y is on the left-hand side. Only the apex, eaves and
		' support start on-slope references rewrite the distance; for any other reference
		' distanceOnPlan_mm stays 0, so the stored distance becomes 0.
		If _startCoordinates_mm.Y < _leftHandApexY_mm Then
			_bayPosition = BayPositions.LeftHand
		Else
			_bayPosition = BayPositions.RightHand
		End If

		Select Case _distanceFromType
			Case DistanceFromTypes.ApexToEavesOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _leftHandApexY_mm - _startCoordinates_mm.Y
				Else
					distanceOnPlan_mm = _startCoordinates_mm.Y - _rightHandApexY_mm
				End If

			Case DistanceFromTypes.EavesToApexOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _startCoordinates_mm.Y - _leftHandEavesY_mm
				Else
					distanceOnPlan_mm = _rightHandEavesY_mm - _startCoordinates_mm.Y
				End If

			Case DistanceFromTypes.SupportStartOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _startCoordinates_mm.Y - _spanABay.AlongLeftHandRafter.StartCoordinates_mm.Y
				Else
					distanceOnPlan_mm = _spanABay.AlongRightHandRafter.StartCoordinates_mm.Y - _startCoordinates_mm.Y
				End If
		End Select

		' Converts the plan distance back to slope through the start support's YZ slope; for
		' example, 1969.6 mm on plan at 10 degrees gives 2000 mm.
		_distanceFrom_mm = distanceOnPlan_mm / Math.Cos(startSupportCoordinates_mm.AbsYZSlope_radiansR())

		Return True
	End Function

	''' <summary>
	''' Computes the 3D ends of a purlin crossing two supports at plan Y. At each support, the
	''' plan distance from the support's start point plus the seating offset's plan part becomes
	''' a slope length through the cos of the start support's slope. Z then rises by sin times
	''' that length, plus the offset's height. A support skewed on plan shifts the end in X by
	''' plan distance / tan(plan slope), with the sign set by which support has the larger
	''' summed X.
	''' </summary>
	Public Sub PositionFromYOnPlan(ByVal yOnPlan_mm As Double, ByVal startSupportCoordinates_mm As Line3DR, ByVal endSupportCoordinates_mm As Line3DR, ByVal purlinSheetingDimension_mm As Double, ByRef purlinStartCoordinates_mm As Point3DR, ByRef purlinEndCoordinates_mm As Point3DR)
		Dim supportSlope_radians As Double = startSupportCoordinates_mm.AbsYZSlope_radiansR()
		Dim supportSlope_sin As Double = Math.Sin(supportSlope_radians)
		Dim sheetingOffsetLength_mm As Double = SheetingDimensionOffsetLength_mm(supportSlope_radians, purlinSheetingDimension_mm)
		Dim sheetingOffsetHeight_mm As Double = SheetingDimensionOffsetHeight_mm(supportSlope_radians, purlinSheetingDimension_mm)
		Dim lengthOnPlan_mm As Double
		Dim lengthOnSlope_mm As Double
		Dim offset_mm As Double

		' Start of purlin
		lengthOnPlan_mm = Math.Abs(startSupportCoordinates_mm.StartPoint.Y - yOnPlan_mm) + sheetingOffsetLength_mm
		' For example, a support starting at Y 0 with the purlin at Y 5000, a slope of 10
		' degrees and a 60.8 mm offset length gives 5060.8 mm on plan, 5138.9 mm on slope and
		' a 892.4 mm rise before the offset height is added.
		lengthOnSlope_mm = lengthOnPlan_mm / Math.Cos(supportSlope_radians)

		Dim planSlope_radians As Double = startSupportCoordinates_mm.AbsXYSlope_radiansR()

		' A support square on plan keeps the purlin end at the support's X, which also avoids
		' dividing by tan 0.
		If planSlope_radians = 0 Then
			purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X
		Else
			offset_mm = lengthOnPlan_mm / Math.Tan(planSlope_radians)

			If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
				purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X - offset_mm
			Else
				purlinStartCoordinates_mm.X = startSupportCoordinates_mm.StartPoint.X + offset_mm
			End If
		End If

		purlinStartCoordinates_mm.Y = yOnPlan_mm
		' The rise uses the start support's slope for both ends, so both supports are taken to
		' share one pitch.
		purlinStartCoordinates_mm.Z = startSupportCoordinates_mm.StartPoint.Z + supportSlope_sin * lengthOnSlope_mm + sheetingOffsetHeight_mm

		' End of purlin
		lengthOnPlan_mm = Math.Abs(endSupportCoordinates_mm.StartPoint.Y - yOnPlan_mm) + sheetingOffsetLength_mm
		lengthOnSlope_mm = lengthOnPlan_mm / Math.Cos(supportSlope_radians)

		planSlope_radians = endSupportCoordinates_mm.AbsXYSlope_radiansR()

		If planSlope_radians = 0 Then
			purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X
		Else
			offset_mm = lengthOnPlan_mm / Math.Tan(planSlope_radians)

			If startSupportCoordinates_mm.StartPoint.X + startSupportCoordinates_mm.EndPoint.X > endSupportCoordinates_mm.StartPoint.X + endSupportCoordinates_mm.EndPoint.X Then
				purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X + offset_mm
			Else
				purlinEndCoordinates_mm.X = endSupportCoordinates_mm.StartPoint.X - offset_mm
			End If
		End If

		purlinEndCoordinates_mm.Y = yOnPlan_mm
		purlinEndCoordinates_mm.Z = endSupportCoordinates_mm.StartPoint.Z + supportSlope_sin * lengthOnSlope_mm + sheetingOffsetHeight_mm
	End Sub

	''' <summary>
	''' Across-the-building counterpart of PositionFromY. Supports are found at plan X, the
	''' purlin keeps a constant X, the side is chosen against the left-hand apex X, and the
	''' distance uses the start support's XZ slope. For the same BackOfWebFacingApex value, the
	''' start/end swap is the reverse of PositionFromY's.
	''' </summary>
	Public Function PositionFromX(ByVal x_mm As Double) As Boolean
		Dim startSupportingMember As BaySupport = StartSupportingMemberAtPointAcross(x_mm)
		Dim endSupportingMember As BaySupport = EndSupportingMemberAtPointAcross(x_mm)

		If startSupportingMember Is Nothing OrElse endSupportingMember Is Nothing Then Return False

		Dim distanceOnPlan_mm As Double
		Dim purlinEndCoordinates_mm As Point3DR
		Dim purlinStartCoordinates_mm As Point3DR
		Dim purlinSheetingDimension_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
		Dim startSupportCoordinates_mm As New Line3DR(startSupportingMember.StartCoordinates_mm, startSupportingMember.EndCoordinates_mm)
		Dim endSupportCoordinates_mm As New Line3DR(endSupportingMember.StartCoordinates_mm, endSupportingMember.EndCoordinates_mm)

		PositionFromXOnPlan(x_mm, startSupportCoordinates_mm, endSupportCoordinates_mm, purlinSheetingDimension_mm, purlinStartCoordinates_mm, purlinEndCoordinates_mm)

		If _backOfWebFacingApex Then
			If startSupportCoordinates_mm.StartPoint.X > startSupportCoordinates_mm.EndPoint.X Then
				_startCoordinates_mm = purlinEndCoordinates_mm
				_endCoordinates_mm = purlinStartCoordinates_mm
			Else
				_startCoordinates_mm = purlinStartCoordinates_mm
				_endCoordinates_mm = purlinEndCoordinates_mm
			End If
		Else
			If startSupportCoordinates_mm.StartPoint.X > startSupportCoordinates_mm.EndPoint.X Then
				_startCoordinates_mm = purlinStartCoordinates_mm
				_endCoordinates_mm = purlinEndCoordinates_mm
			Else
				_startCoordinates_mm = purlinEndCoordinates_mm
				_endCoordinates_mm = purlinStartCoordinates_mm
			End If
		End If

		If _startCoordinates_mm.X < _leftHandApexX_mm Then
			_bayPosition = BayPositions.LeftHand
		Else
			_bayPosition = BayPositions.RightHand
		End If

		Select Case _distanceFromType
			Case DistanceFromTypes.ApexToEavesOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _leftHandApexX_mm - _startCoordinates_mm.X
				Else
					distanceOnPlan_mm = _startCoordinates_mm.X - _rightHandApexX_mm
				End If

			Case DistanceFromTypes.EavesToApexOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _startCoordinates_mm.X - _leftHandEavesX_mm
				Else
					distanceOnPlan_mm = _rightHandEavesX_mm - _startCoordinates_mm.X
				End If
		End Select

		_distanceFrom_mm = distanceOnPlan_mm / Math.Cos(startSupportCoordinates_mm.AbsXZSlope_radiansR())

		Return True
	End Function

	''' <summary>
	''' Same construction as PositionFromYOnPlan with X and Y exchanged: both ends keep the
	''' given X, Y shifts along a support that is skewed on plan, and the slope is taken in the
	''' XZ plane.
	''' </summary>
	Public Sub PositionFromXOnPlan(ByVal xOnPlan_mm As Double, ByVal startSupportCoordinates_mm As Line3DR, ByVal endSupportCoordinates_mm As Line3DR, ByVal purlinSheetingDimension_mm As Double, ByRef purlinStartCoordinates_mm As Point3DR, ByRef purlinEndCoordinates_mm As Point3DR)
		Dim supportSlope_radians As Double = startSupportCoordinates_mm.AbsXZSlope_radiansR()
		Dim supportSlope_sin As Double = Math.Sin(supportSlope_radians)
		Dim sheetingOffsetLength_mm As Double = SheetingDimensionOffsetLength_mm(supportSlope_radians, purlinSheetingDimension_mm)
		Dim sheetingOffsetHeight_mm As Double = SheetingDimensionOffsetHeight_mm(supportSlope_radians, purlinSheetingDimension_mm)
		Dim lengthOnPlan_mm As Double
		Dim lengthOnSlope_mm As Double
		Dim offset_mm As Double

		' Start of purlin
		lengthOnPlan_mm = Math.Abs(startSupportCoordinates_mm.StartPoint.X - xOnPlan_mm) + sheetingOffsetLength_mm
		lengthOnSlope_mm = lengthOnPlan_mm / Math.Cos(supportSlope_radians)

		Dim planSlope_radians As Double = startSupportCoordinates_mm.AbsYXSlope_radiansR()

		purlinStartCoordinates_mm.X = xOnPlan_mm

		If planSlope_radians = 0 Then
			purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y
		Else
			offset_mm = lengthOnPlan_mm / Math.Tan(planSlope_radians)

			If startSupportCoordinates_mm.StartPoint.Y + startSupportCoordinates_mm.EndPoint.Y > endSupportCoordinates_mm.StartPoint.Y + endSupportCoordinates_mm.EndPoint.Y Then
				purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y - offset_mm
			Else
				purlinStartCoordinates_mm.Y = startSupportCoordinates_mm.StartPoint.Y + offset_mm
			End If
		End If

		purlinStartCoordinates_mm.Z = startSupportCoordinates_mm.StartPoint.Z + supportSlope_sin * lengthOnSlope_mm + sheetingOffsetHeight_mm

		' End of purlin
		lengthOnPlan_mm = Math.Abs(endSupportCoordinates_mm.StartPoint.X - xOnPlan_mm) + sheetingOffsetLength_mm
		lengthOnSlope_mm = lengthOnPlan_mm / Math.Cos(supportSlope_radians)

		planSlope_radians = endSupportCoordinates_mm.AbsYXSlope_radiansR()

		purlinEndCoordinates_mm.X = xOnPlan_mm

		If planSlope_radians = 0 Then
			purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y
		Else
			offset_mm = lengthOnPlan_mm / Math.Tan(planSlope_radians)

			If startSupportCoordinates_mm.StartPoint.Y + startSupportCoordinates_mm.EndPoint.Y > endSupportCoordinates_mm.StartPoint.Y + endSupportCoordinates_mm.EndPoint.Y Then
				purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y + offset_mm
			Else
				purlinEndCoordinates_mm.Y = endSupportCoordinates_mm.StartPoint.Y - offset_mm
			End If
		End If

		purlinEndCoordinates_mm.Z = endSupportCoordinates_mm.StartPoint.Z + supportSlope_sin * lengthOnSlope_mm + sheetingOffsetHeight_mm
	End Sub

	''' <summary>
	''' Turns a distance on slope into a plan coordinate and places the purlin there. The plan
	''' distance is the distance times the bay slope cos; for example, 2000 mm at 10 degrees
	''' gives 1969.6 mm. On the left hand the apex is at the larger coordinate, so apex
	''' distances subtract from it and eaves distances add to the eaves; the right hand is the
	''' mirror. The given distance is always treated as on slope.
	''' </summary>
	Public Function PositionFromDistance(ByVal bayPosition As BayPositions, ByVal distanceFromType As DistanceFromTypes, ByVal distance_mm As Double) As Boolean
		Dim distanceOnPlan_mm As Double = _baySlope_cos * distance_mm

		If _isAlongTheBuildingBays Then
			Dim y_mm As Double

			Select Case distanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope
					If bayPosition = BayPositions.LeftHand Then
						y_mm = _leftHandApexY_mm - distanceOnPlan_mm
					Else
						y_mm = distanceOnPlan_mm + _rightHandApexY_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope
					If bayPosition = BayPositions.LeftHand Then
						y_mm = distanceOnPlan_mm + _leftHandEavesY_mm
					Else
						y_mm = _rightHandEavesY_mm - distanceOnPlan_mm
					End If

				' Measured from the start of span A's rafter on that side: upwards on the left
				' hand, downwards on the right hand.
				Case DistanceFromTypes.SupportStartOnSlope
					If bayPosition = BayPositions.LeftHand Then
						y_mm = distanceOnPlan_mm + _spanABay.AlongLeftHandRafter.StartCoordinates_mm.Y
					Else
						y_mm = _spanABay.AlongRightHandRafter.StartCoordinates_mm.Y - distanceOnPlan_mm
					End If
			End Select

			Return PositionFromY(y_mm)
		Else
			Dim x_mm As Double

			Select Case distanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope
					If bayPosition = BayPositions.LeftHand Then
						x_mm = _leftHandApexX_mm - distanceOnPlan_mm
					Else
						x_mm = distanceOnPlan_mm + _rightHandApexX_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope
					If bayPosition = BayPositions.LeftHand Then
						x_mm = distanceOnPlan_mm + _leftHandEavesX_mm
					Else
						x_mm = _rightHandEavesX_mm - distanceOnPlan_mm
					End If
			End Select

			Return PositionFromX(x_mm)
		End If
	End Function

	''' <summary>
	''' The start support always comes from the span A bay.
	''' </summary>
	Public Function StartSupportingMemberAtPointAlong(ByVal y_mm As Double) As BaySupport
		Return _spanABay.PurlinBaySupportAtPointAlong(y_mm)
	End Function

	''' <summary>
	''' The end support lies two bays after span A for a double span, or one bay for a single
	''' span. Past the last bay it uses the last bay's ExcludedPurlinBaySupportAtPointAlong, and
	''' if the end bay has no support at that Y it uses the preceding bay's. For example, with
	''' bays 0 to 4 and a double span from bay 3, index 5 is past the end, so bay 4 supplies the
	''' support.
	''' </summary>
	Public Function EndSupportingMemberAtPointAlong(ByVal y_mm As Double) As BaySupport
		Dim endBayIndex As Integer
		Dim lastBayIndex As Integer = _parentBays.Count - 1
		Dim endSupportingMember As BaySupport
		Dim spanABayIndex As Integer = _spanABay.Index

		Select Case _spanType
			Case SpanTypes.DoubleSpan
				endBayIndex = spanABayIndex + 2
			Case SpanTypes.SingleSpan
				endBayIndex = spanABayIndex + 1
		End Select

		If endBayIndex > lastBayIndex Then
			endSupportingMember = _parentBays(lastBayIndex).ExcludedPurlinBaySupportAtPointAlong(y_mm)
		Else
			endSupportingMember = _parentBays(endBayIndex).PurlinBaySupportAtPointAlong(y_mm)

			If endSupportingMember Is Nothing Then
				endSupportingMember = _parentBays(endBayIndex - 1).ExcludedPurlinBaySupportAtPointAlong(y_mm)
			End If
		End If

		Return endSupportingMember
	End Function

	Public Function StartSupportingMemberAtPointAcross(ByVal x_mm As Double) As BaySupport
		Return _spanABay.PurlinBaySupportAtPointAcross(x_mm)
	End Function

	''' <summary>
	''' The X-located counterpart, with the same two-bay or one-bay reach and the same fallbacks
	''' to the Excluded support.
	''' </summary>
	Public Function EndSupportingMemberAtPointAcross(ByVal x_mm As Double) As BaySupport
		Dim endBayIndex As Integer
		Dim lastBayIndex As Integer = _parentBays.Count - 1
		Dim endSupportingMember As BaySupport
		Dim spanABayIndex As Integer = _spanABay.Index

		Select Case _spanType
			Case SpanTypes.DoubleSpan
				endBayIndex = spanABayIndex + 2
			Case SpanTypes.SingleSpan
				endBayIndex = spanABayIndex + 1
		End Select

		If endBayIndex > lastBayIndex Then
			endSupportingMember = _parentBays(lastBayIndex).ExcludedPurlinBaySupportAtPointAcross(x_mm)
		Else
			endSupportingMember = _parentBays(endBayIndex).PurlinBaySupportAtPointAcross(x_mm)

			If endSupportingMember Is Nothing Then
				endSupportingMember = _parentBays(endBayIndex - 1).ExcludedPurlinBaySupportAtPointAcross(x_mm)
			End If
		End If

		Return endSupportingMember
	End Function

	''' <summary>
	''' Splits the seating offset, measured square to a support of the given slope, into its
	''' plan part (sin) and its vertical part (cos). For example, 350 mm at 10 degrees gives
	''' 60.8 mm along the plan and 344.7 mm up.
	''' </summary>
	Public Function SheetingDimensionOffsetLength_mm(ByVal supportSlope_radians As Double, ByVal sheetingDimension_mm As Double) As Double
		Return Math.Sin(supportSlope_radians) * sheetingDimension_mm
	End Function

	Public Function SheetingDimensionOffsetHeight_mm(ByVal supportSlope_radians As Double, ByVal sheetingDimension_mm As Double) As Double
		Return Math.Cos(supportSlope_radians) * sheetingDimension_mm
	End Function

	''' <summary>
	''' Re-expresses the stored position in any reference. The stored reference and distance
	''' give a plan coordinate, which is then measured from the requested apex, eaves or support
	''' start; an on-slope result is divided by the bay slope cos. For example, on the left hand
	''' with apex Y 15000, eaves Y 0, 10 degrees and 2000 mm from the apex on slope, Y is
	''' 13030.4, so the distance from the eaves is 13030.4 on plan or 13231.4 on slope.
	''' </summary>
	Public Function Distance_mm(ByVal returnDistanceFromType As DistanceFromTypes) As Double
		Dim distanceOnPlan_mm As Double = _baySlope_cos * _distanceFrom_mm

		If _isAlongTheBuildingBays Then
			Dim y_mm As Double
			Dim returnDistanceOnPlan_mm As Double

			Select Case _distanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope
					If _bayPosition = BayPositions.LeftHand Then
						y_mm = _leftHandApexY_mm - distanceOnPlan_mm
					Else
						y_mm = distanceOnPlan_mm + _rightHandApexY_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope
					If _bayPosition = BayPositions.LeftHand Then
						y_mm = distanceOnPlan_mm + _leftHandEavesY_mm
					Else
						y_mm = _rightHandEavesY_mm - distanceOnPlan_mm
					End If

				Case DistanceFromTypes.SupportStartOnSlope
					If _bayPosition = BayPositions.LeftHand Then
						y_mm = distanceOnPlan_mm + _spanABay.AlongLeftHandRafter.StartCoordinates_mm.Y
					Else
						y_mm = _spanABay.AlongRightHandRafter.StartCoordinates_mm.Y - distanceOnPlan_mm
					End If
			End Select

			' The plan and slope variants of each reference share one plan distance; only the
			' final division differs.
			Select Case returnDistanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope, DistanceFromTypes.ApexToEavesOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						returnDistanceOnPlan_mm = _leftHandApexY_mm - y_mm
					Else
						returnDistanceOnPlan_mm = y_mm - _rightHandApexY_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope, DistanceFromTypes.EavesToApexOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						returnDistanceOnPlan_mm = y_mm - _leftHandEavesY_mm
					Else
						returnDistanceOnPlan_mm = _rightHandEavesY_mm - y_mm
					End If

				Case DistanceFromTypes.SupportStartOnSlope, DistanceFromTypes.SupportStartOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						returnDistanceOnPlan_mm = y_mm - _spanABay.AlongLeftHandRafter.StartCoordinates_mm.Y
					Else
						returnDistanceOnPlan_mm = _spanABay.AlongRightHandRafter.StartCoordinates_mm.Y - y_mm
					End If
			End Select

			Select Case returnDistanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope, DistanceFromTypes.EavesToApexOnSlope, DistanceFromTypes.SupportStartOnSlope
					Return returnDistanceOnPlan_mm / _baySlope_cos
				Case DistanceFromTypes.ApexToEavesOnPlan, DistanceFromTypes.EavesToApexOnPlan, DistanceFromTypes.SupportStartOnPlan
					Return returnDistanceOnPlan_mm
			End Select
		Else
			Dim x_mm As Double
			Dim returnDistanceOnPlan_mm As Double

			Select Case DistanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope, DistanceFromTypes.ApexToEavesOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						x_mm = _leftHandApexX_mm - distanceOnPlan_mm
					Else
						x_mm = distanceOnPlan_mm + _rightHandApexX_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope, DistanceFromTypes.EavesToApexOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						x_mm = distanceOnPlan_mm + _leftHandEavesX_mm
					Else
						x_mm = _rightHandEavesX_mm - distanceOnPlan_mm
					End If
			End Select

			Select Case returnDistanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope, DistanceFromTypes.ApexToEavesOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						returnDistanceOnPlan_mm = _leftHandApexX_mm - x_mm
					Else
						returnDistanceOnPlan_mm = x_mm - _rightHandApexX_mm
					End If

				Case DistanceFromTypes.EavesToApexOnSlope, DistanceFromTypes.EavesToApexOnPlan
					If _bayPosition = BayPositions.LeftHand Then
						returnDistanceOnPlan_mm = x_mm - _leftHandEavesX_mm
					Else
						returnDistanceOnPlan_mm = _rightHandEavesX_mm - x_mm
					End If
			End Select

			Select Case returnDistanceFromType
				Case DistanceFromTypes.ApexToEavesOnSlope, DistanceFromTypes.EavesToApexOnSlope, DistanceFromTypes.SupportStartOnSlope
					Return returnDistanceOnPlan_mm / _baySlope_cos
				Case DistanceFromTypes.ApexToEavesOnPlan, DistanceFromTypes.EavesToApexOnPlan, DistanceFromTypes.SupportStartOnPlan
					Return returnDistanceOnPlan_mm
			End Select
		End If
	End Function

	''' <summary>
	''' Distance this purlin would have if it were placed at plan Y, without moving it. It
	''' returns -1 when a support is missing, 0 for references other than the apex or eaves on
	''' slope, and otherwise the plan distance divided by the cos of the start support's YZ
	''' slope. It uses the current _bayPosition, not the side Y would fall on.
	''' </summary>
	Public Function DistanceFromY(ByVal y_mm As Double, ByVal distanceFromType As DistanceFromTypes) As Double
		Dim startSupportingMember As BaySupport = StartSupportingMemberAtPointAlong(y_mm)
		Dim endSupportingMember As BaySupport = EndSupportingMemberAtPointAlong(y_mm)

		If startSupportingMember Is Nothing OrElse endSupportingMember Is Nothing Then Return -1

		Dim distanceOnPlan_mm As Double
		Dim startSupportCoordinates_mm As New Line3DR(startSupportingMember.StartCoordinates_mm, startSupportingMember.EndCoordinates_mm)

		Select Case distanceFromType
			Case DistanceFromTypes.ApexToEavesOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = _leftHandApexY_mm - y_mm
				Else
					distanceOnPlan_mm = y_mm - _rightHandApexY_mm
				End If

			Case DistanceFromTypes.EavesToApexOnSlope
				If _bayPosition = BayPositions.LeftHand Then
					distanceOnPlan_mm = y_mm - _leftHandEavesY_mm
				Else
					distanceOnPlan_mm = _rightHandEavesY_mm - y_mm
				End If
		End Select

		Return distanceOnPlan_mm / Math.Cos(startSupportCoordinates_mm.AbsYZSlope_radiansR())
	End Function

	''' <summary>
	''' Builds this purlin's loads and finds its worst combinations. It first fills a fresh
	''' BayPurlinAppliedLoads with one entry per project load factor. It then totals each
	''' selected combination from those entries and keeps the largest factored downward and
	''' upward totals. It must run before any capacity routine, since those compare against
	''' these worst cases.
	''' </summary>
	Public Sub UpdateAppliedLoads()
		Dim bayPurlinAppliedLoad As BayPurlinAppliedLoad
		Dim factoredTotal_kNm2 As Double
		Dim unfactoredTotal_kNm2 As Double
		Dim applyWindPressuresToPurlins As Boolean
		Dim coverZone As Polygon2DF
		Dim deadLoadFactor As Double
		Dim factoredLoad_kNm2 As Double
		Dim loadFactorValue As Double
		Dim windLoads As OverallAppliedWindLoads

		Dim thisProject As Project = Project.SharedInstance
		windLoads = thisProject.OverallAppliedWindLoads
		Dim snowCases As SnowLoadCases = thisProject.SnowLoadCases
		' The plan cover zone is the area the snow cases test against.
		coverZone = CoverZoneOnPlanToPolygon2DF

		' Must run before UnfactoredPressureLoads and UnfactoredUpliftLoads are read below,
		' because it fills them for this purlin and frame.
		windLoads.CalculateUnfactoredAppliedWindLoads(_parentFrame.Index, Me, _isAlongTheBuildingBays)

		_bayPurlinAppliedLoads = New BayPurlinAppliedLoads(Me)

		Dim unfactoredWindLoads As UnfactoredAppliedWindLoads
		Dim unfactoredLoad_kNm2 As Double

		For Each factor As LoadFactor In Project.SharedInstance.LoadFactors
			bayPurlinAppliedLoad = New BayPurlinAppliedLoad
			loadFactorValue = factor.Value

			Select Case factor.AssociatedLoad
				Case LoadFactor.AssociatedLoads.Dead
					unfactoredLoad_kNm2 = _unfactoredDeadLoad_kNm2

				Case LoadFactor.AssociatedLoads.Service
					' Service, superimposed and snow loads are multiplied by the slope cos;
					' for example, 0.6 kN/m² at 10 degrees becomes 0.591. The dead load is
					' used as given.
					unfactoredLoad_kNm2 = _unfactoredServiceLoad_kNm2 * _baySlope_cos

				Case LoadFactor.AssociatedLoads.Superimposed
					unfactoredLoad_kNm2 = _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos

				Case LoadFactor.AssociatedLoads.WindPressure
					' Wind entries keep each face's load, factored with the same factor, and
					' use the worst case in the combination totals. The worst cases also
					' overwrite the wind fields that the deflection checks use.
					unfactoredWindLoads = windLoads.UnfactoredPressureLoads

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face1_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face1_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face1_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face2_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face2_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face2_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face3_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face3_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face3_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face4_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face4_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face4_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_WorstCase_kNm2
					_unfactoredWindPressureLoad_kNm2 = unfactoredLoad_kNm2

				Case LoadFactor.AssociatedLoads.WindUplift
					unfactoredWindLoads = windLoads.UnfactoredUpliftLoads

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face1_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face1_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face1_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face2_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face2_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face2_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face3_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face3_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face3_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_Face4_kNm2
					bayPurlinAppliedLoad.UnfactoredLoad_Face4_kNm2 = unfactoredLoad_kNm2
					bayPurlinAppliedLoad.FactoredLoad_Face4_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

					unfactoredLoad_kNm2 = unfactoredWindLoads.UnfactoredLoad_WorstCase_kNm2
					_unfactoredWindUpliftLoad_kNm2 = unfactoredLoad_kNm2

				Case LoadFactor.AssociatedLoads.SnowDrift
					unfactoredLoad_kNm2 = snowCases.WorstCase_UnfactoredSnowLoad_kNm2(Me, coverZone, _bayPosition) * _baySlope_cos
			End Select

			' The reference is the key by which combination factors find this entry below.
			bayPurlinAppliedLoad.LoadFactorReference = factor.Reference
			bayPurlinAppliedLoad.loadFactorValue = loadFactorValue
			bayPurlinAppliedLoad.AssociatedLoad = factor.AssociatedLoad
			bayPurlinAppliedLoad.UnfactoredLoad_WorstCase_kNm2 = unfactoredLoad_kNm2
			bayPurlinAppliedLoad.FactoredLoad_WorstCase_kNm2 = unfactoredLoad_kNm2 * loadFactorValue

			_bayPurlinAppliedLoads.Add(bayPurlinAppliedLoad)
		Next

		applyWindPressuresToPurlins = windLoads.ApplyWindPressuresToPurlins

		' Totals start at 0, so a combination only becomes the worst case with a positive
		' total. If none does, all four values stay 0.
		_worstCaseAppliedLoadCombination_Unfactored_Downward_kNm2 = 0
		_worstCaseAppliedLoadCombination_Unfactored_Upward_kNm2 = 0
		_worstCaseAppliedLoadCombination_Factored_Downward_kNm2 = 0
		_worstCaseAppliedLoadCombination_Factored_Upward_kNm2 = 0

		For Each combination As LoadCombination In Project.SharedInstance.LoadCombinations
			If combination.Selected Then
				' -1 marks a combination without a dead load entry, which then leaves
				' CriticalDeadLoadFactor unchanged.
				deadLoadFactor = -1
				unfactoredTotal_kNm2 = 0
				factoredTotal_kNm2 = 0

				For Each combinationFactor As LoadCombinationFactor In combination.LoadCombinationFactors
					' Wind pressure entries are left out of every combination unless the
					' project applies wind pressures to purlins.
					If applyWindPressuresToPurlins OrElse combinationFactor.AssociatedLoad <> LoadFactor.AssociatedLoads.WindPressure Then
						bayPurlinAppliedLoad = _bayPurlinAppliedLoads(combinationFactor.LoadFactorReference)

						If bayPurlinAppliedLoad.AssociatedLoad = LoadFactor.AssociatedLoads.Dead Then deadLoadFactor = bayPurlinAppliedLoad.loadFactorValue

						unfactoredLoad_kNm2 = bayPurlinAppliedLoad.UnfactoredLoad_WorstCase_kNm2
						factoredLoad_kNm2 = bayPurlinAppliedLoad.FactoredLoad_WorstCase_kNm2

						' Zero factored loads are skipped; they would change neither sum.
						If factoredLoad_kNm2 <> 0 Then
							Select Case combinationFactor.[Operator]
								Case LoadCombinationFactor.Operators.Addition
									unfactoredTotal_kNm2 += unfactoredLoad_kNm2
									factoredTotal_kNm2 += factoredLoad_kNm2
								Case LoadCombinationFactor.Operators.Subtraction
									unfactoredTotal_kNm2 -= unfactoredLoad_kNm2
									factoredTotal_kNm2 -= factoredLoad_kNm2
							End Select
						End If
					End If
				Next

				' For example, factored dead 0.42 plus snow 0.84 gives 1.26, which beats a
				' previous 1.10 and becomes the downward worst case with its dead factor as
				' critical. Every combination not marked Downward counts as upward, for
				' example uplift 1.20 minus dead 0.30 giving 0.90.
				If combination.AssociatedCapacity = LoadCombination.AssociatedCapacities.Downward Then
					If factoredTotal_kNm2 > _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 Then
						_worstCaseAppliedLoadCombination_Unfactored_Downward_kNm2 = unfactoredTotal_kNm2
						_worstCaseAppliedLoadCombination_Factored_Downward_kNm2 = factoredTotal_kNm2
						If deadLoadFactor <> -1 Then _criticalDeadLoadFactor = deadLoadFactor
					End If
				Else
					If factoredTotal_kNm2 > _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 Then
						_worstCaseAppliedLoadCombination_Unfactored_Upward_kNm2 = unfactoredTotal_kNm2
						_worstCaseAppliedLoadCombination_Factored_Upward_kNm2 = factoredTotal_kNm2
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Selects the lightest catalogue section, or the lightest one of the restricted depth,
	''' without checking capacity; SetSectionName avoids UpdateSection. If no section has that
	''' depth, the selection is unchanged.
	''' </summary>
	Public Sub DefaultSection()
		For Each multibeamSection As MultibeamSection In Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
			If Not _restrictSectionSelection OrElse _restrictToSectionDepth = multibeamSection.SectionDepth_mm Then
				SetSectionName(multibeamSection.SectionReference)
				Exit Sub
			End If
		Next
	End Sub

	''' <summary>
	''' The purlins of the bay at bayIndex among this purlin's bays; none for a bay the building
	''' hasn't got.
	''' </summary>
	Private Function BayPurlinsAt(ByVal bayIndex As Integer) As BayPurlins
		If bayIndex >= _parentBays.Count Then Return New BayPurlins()
		Return _parentBays(bayIndex).BayPurlins
	End Function

	''' <summary>
	''' Designs this purlin. It recomputes the loads, then tries catalogue sections lightest
	''' first and keeps the first one whose capacity routine leaves the condition Passed. If
	''' none passes, SectionFailed stays True and the last, heaviest eligible candidate remains
	''' selected.
	''' </summary>
	Public Sub SelectSection()
		Dim nextBayIndex As Integer = _startBayIndex

		UpdateAppliedLoads()

		Dim thisSpanA_mm As Double = SpanA_mm
		Dim thisSpanA_m As Double = thisSpanA_mm / 1000
		Dim thisSpanB_mm As Double = SpanB_mm
		Dim thisSpanB_m As Double = thisSpanB_mm / 1000
		' Spans, centres and the equal-span test are fixed for every candidate. The centres
		' are the cover width on slope; for example, 1900 mm is 1.9 m.
		Dim maxSpan_mm As Double = Math.Max(thisSpanA_mm, thisSpanB_mm)
		Dim maxSpan_m As Double = maxSpan_mm / 1000
		Dim equalSpan As Boolean = IsEqualSpan(thisSpanA_mm, thisSpanB_mm)
		Dim centres_mm As Double = CoverWidthOnSlope_mm
		Dim centres_m As Double = centres_mm / 1000
		Dim considerSleeves As Boolean = Sleeved
		Dim allowP3xxSections As Boolean = False

		' Sections 300 mm deep or more are tried only when the maximum span exceeds the
		' catalogue's minimum span for them.
		If Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections.MinimumSpanForP3xxSections_mm < maxSpan_mm Then
			allowP3xxSections = True
		End If

		Dim restrictSelection As Boolean = _restrictSectionSelection
		Dim restrictToDepth As Integer = _restrictToSectionDepth
		Dim startSection As MultibeamSection = Nothing
		Dim isInternalBay As Boolean = (BayLocation = BayLocations.InternalBay)
		Dim nextBayPurlin As BayPurlin = Nothing
		Dim windUpliftModificationFactorApplicable As Boolean
		Dim sectionSuitable As Boolean

		' Internal bays must match the depth of the run's start purlin, so the start purlin
		' must be designed first. If it has no section, the configured depth restriction
		' applies instead.
		If isInternalBay Then
			restrictSelection = True
			startSection = StartPurlin.SelectedSection
			If startSection IsNot Nothing Then restrictToDepth = startSection.SectionDepth_mm
		Else
			' External bays look for this run's purlin in the bay at nextBayIndex, then in the
			' one after it. Only the heavy end bay systems use the purlin found, designing it
			' as internal before checking this one.
			nextBayIndex += 1
			Dim bayPurlins As BayPurlins = BayPurlinsAt(nextBayIndex)

			For Each bayPurlin As BayPurlin In bayPurlins
				If bayPurlin.StartBayIndex = _startBayIndex AndAlso bayPurlin.StartPurlinID = _startPurlinID Then
					nextBayPurlin = bayPurlin
					Exit For
				End If
			Next

			If nextBayPurlin Is Nothing Then
				nextBayIndex += 1
				bayPurlins = BayPurlinsAt(nextBayIndex)

				For Each bayPurlin As BayPurlin In bayPurlins
					If bayPurlin.StartBayIndex = _startBayIndex AndAlso bayPurlin.StartPurlinID = _startPurlinID Then
						nextBayPurlin = bayPurlin
						Exit For
					End If
				Next
			End If
		End If

		' Starts as failed and is cleared only when a candidate passes.
		_sectionFailed = True

		For Each multibeamSection As MultibeamSection In Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
			If allowP3xxSections OrElse multibeamSection.SectionDepth_mm < 300 Then
				If Not restrictSelection OrElse restrictToDepth = multibeamSection.SectionDepth_mm Then
					' The candidate is set before the checks. When this purlin starts the run,
					' the next purlin's SelectSection, reading StartPurlin, then restricts
					' itself to this candidate's depth.
					SetSectionName(multibeamSection.SectionReference)

					' Restraint needs are worked out for each candidate, and span B gets -2
					' for single spans. When the wind uplift modification factor applies, a
					' warning starting with ERROR for either span rejects the candidate
					' without running the capacity checks.
					windUpliftModificationFactorApplicable = multibeamSection.WindUpliftModificationFactorApplicable(maxSpan_m, _baySlope_degrees)
					_restraintType = multibeamSection.RestraintType(centres_m)
					_selectedNumberOfRestraintsA = multibeamSection.RecommendedNumberOfRestraints(thisSpanA_m, _baySlope_degrees, False)

					If _spanType = SpanTypes.DoubleSpan Then
						_selectedNumberOfRestraintsB = multibeamSection.RecommendedNumberOfRestraints(thisSpanB_m, _baySlope_degrees, Not equalSpan)
					Else
						_selectedNumberOfRestraintsB = -2
					End If

					sectionSuitable = True

					If windUpliftModificationFactorApplicable Then
						If multibeamSection.WarningMessage2(_selectedNumberOfRestraintsA, thisSpanA_m, _baySlope_degrees, False).StartsWith("ERROR") OrElse
							(_spanType = SpanTypes.DoubleSpan AndAlso multibeamSection.WarningMessage2(_selectedNumberOfRestraintsB, thisSpanB_m, _baySlope_degrees, True).StartsWith("ERROR")) Then
							sectionSuitable = False
						End If
					End If

					If sectionSuitable Then
						Select Case _systemType
							Case SystemTypes.DoubleSpanSleeved, SystemTypes.SingleSpanSleeved
								UpdateSectionCapacityAndDeflection_DoubleSpan(multibeamSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)

							Case SystemTypes.SingleSpanLengths
								UpdateSectionCapacityAndDeflection_SingleSpan(multibeamSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)

							Case SystemTypes.HeavyEndBayDoubleSpanLengths
								If isInternalBay Then
									UpdateSectionCapacityAndDeflection_DoubleSpanContinuousInternal(startSection, multibeamSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)
								Else
									' The next purlin is redesigned for each candidate, and
									' its section becomes the internal section in the external
									' check.
									nextBayPurlin.SelectSection()
									UpdateSectionCapacityAndDeflection_DoubleSpanContinuousExternal(multibeamSection, nextBayPurlin.SelectedSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)
								End If

							Case SystemTypes.HeavyEndBaySingleSpanLengths
								If isInternalBay Then
									UpdateSectionCapacityAndDeflection_SingleSpanContinuousInternal(startSection, multibeamSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)
								Else
									nextBayPurlin.SelectSection()
									UpdateSectionCapacityAndDeflection_SingleSpanContinuousExternal(multibeamSection, nextBayPurlin.SelectedSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)
								End If
						End Select

						If _sectionCondition = SectionConditions.Passed Then
							_sectionFailed = False
							Exit Sub
						End If
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Re-checks the section already selected, without searching. Restraints, capacities and
	''' deflections are recomputed for it with the current loads, and SectionFailed reflects the
	''' result. Unlike SelectSection it does not call UpdateAppliedLoads, and it needs a section
	''' to be selected.
	''' </summary>
	Public Sub UpdateSection()
		Dim nextBayIndex As Integer = _startBayIndex

		Dim thisSpanA_mm As Double = SpanA_mm
		Dim thisSpanA_m As Double = thisSpanA_mm / 1000
		Dim thisSpanB_mm As Double = SpanB_mm
		Dim thisSpanB_m As Double = thisSpanB_mm / 1000
		Dim maxSpan_mm As Double = Math.Max(thisSpanA_mm, thisSpanB_mm)
		Dim maxSpan_m As Double = maxSpan_mm / 1000
		Dim equalSpan As Boolean = IsEqualSpan(thisSpanA_mm, thisSpanB_mm)
		Dim centres_mm As Double = CoverWidthOnSlope_mm
		Dim centres_m As Double = centres_mm / 1000
		Dim considerSleeves As Boolean = Sleeved
		Dim startSection As MultibeamSection = Nothing
		Dim isInternalBay As Boolean = (BayLocation = BayLocations.InternalBay)
		Dim nextBayPurlin As BayPurlin = Nothing
		Dim windUpliftModificationFactorApplicable As Boolean

		If isInternalBay Then
			startSection = StartPurlin.SelectedSection
		Else
			nextBayIndex += 1
			Dim bayPurlins As BayPurlins = BayPurlinsAt(nextBayIndex)

			For Each bayPurlin As BayPurlin In bayPurlins
				If bayPurlin.StartBayIndex = _startBayIndex AndAlso bayPurlin.StartPurlinID = _startPurlinID Then
					nextBayPurlin = bayPurlin
					Exit For
				End If
			Next

			If nextBayPurlin Is Nothing Then
				nextBayIndex += 1
				bayPurlins = BayPurlinsAt(nextBayIndex)

				For Each bayPurlin As BayPurlin In bayPurlins
					If bayPurlin.StartBayIndex = _startBayIndex AndAlso bayPurlin.StartPurlinID = _startPurlinID Then
						nextBayPurlin = bayPurlin
						Exit For
					End If
				Next
			End If
		End If

		Dim multibeamSection As MultibeamSection = _selectedSection

		windUpliftModificationFactorApplicable = multibeamSection.WindUpliftModificationFactorApplicable(maxSpan_m, _baySlope_degrees)
		_restraintType = multibeamSection.RestraintType(centres_m)
		_selectedNumberOfRestraintsA = multibeamSection.RecommendedNumberOfRestraints(thisSpanA_m, _baySlope_degrees, False)

		If _spanType = SpanTypes.DoubleSpan Then
			_selectedNumberOfRestraintsB = multibeamSection.RecommendedNumberOfRestraints(thisSpanB_m, _baySlope_degrees, Not equalSpan)
		Else
			_selectedNumberOfRestraintsB = -2
		End If

		Select Case _systemType
			Case SystemTypes.DoubleSpanSleeved, SystemTypes.SingleSpanSleeved
				UpdateSectionCapacityAndDeflection_DoubleSpan(multibeamSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)

			Case SystemTypes.SingleSpanLengths
				UpdateSectionCapacityAndDeflection_SingleSpan(multibeamSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)

			Case SystemTypes.HeavyEndBayDoubleSpanLengths
				If isInternalBay Then
					UpdateSectionCapacityAndDeflection_DoubleSpanContinuousInternal(startSection, multibeamSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)
				Else
					nextBayPurlin.SelectSection()
					UpdateSectionCapacityAndDeflection_DoubleSpanContinuousExternal(multibeamSection, nextBayPurlin.SelectedSection, maxSpan_mm, maxSpan_m, thisSpanA_mm, thisSpanA_m, thisSpanB_mm, thisSpanB_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves, equalSpan)
				End If

			Case SystemTypes.HeavyEndBaySingleSpanLengths
				If isInternalBay Then
					UpdateSectionCapacityAndDeflection_SingleSpanContinuousInternal(startSection, multibeamSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)
				Else
					nextBayPurlin.SelectSection()
					UpdateSectionCapacityAndDeflection_SingleSpanContinuousExternal(multibeamSection, nextBayPurlin.SelectedSection, maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, considerSleeves)
				End If
		End Select

		If _sectionCondition = SectionConditions.Passed Then
			_sectionFailed = False
		Else
			_sectionFailed = True
		End If
	End Sub

	''' <summary>
	''' Checks the external bay of a heavy end bay double-span run, using the internal section
	''' for continuity. Starting from Passed, it ORs in flags for downward capacity, snow drift,
	''' upward capacity under both restraint counts, three deflections and practical span.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_DoubleSpanContinuousExternal(ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection, ByVal maxSpan_mm As Double, ByVal maxSpan_m As Double, ByVal spanA_mm As Double, ByVal spanA_m As Double, ByVal spanB_mm As Double, ByVal spanB_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean, ByVal equalSpan As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = externalMultibeamSection.DoubleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(maxSpan_mm, maxSpan_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double
		Dim load1_kNm2 As Double
		Dim load2_kNm2 As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			' Here lastBayIndex is the run's final bay (start plus count minus 1). Drift spans
			' X and Y are the two bays at whichever run end this bay is near; a bay near
			' neither end leaves both at 0.
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1, lastBayIndex - 2
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			externalMultibeamSection.CalculateAppliedCapacity_SnowDriftAlong_Continuous(False, _ultimateCapacity_Downward_kNm2, externalMultibeamSection, internalMultibeamSection, _unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, maxSpan_m, maxSpan_mm, spanX_mm / 1000, spanY_mm / 1000, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			' Ratios are kept only where this purlin sits on a drift bay. A double span in the
			' start bay, or starting at the last-but-one bay, keeps both; one bay further in
			' it keeps only Y; elsewhere it keeps neither. A single span in an end bay keeps
			' X, and in the next bay in keeps Y. For example, with start 0 and 6 bay spans, a
			' single span in bay 4 keeps Y.
			Select Case _spanType
				Case SpanTypes.DoubleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex - 1
							' Don't do anything
						Case _startBayIndex + 1, lastBayIndex - 2
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select

				Case SpanTypes.SingleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case _startBayIndex + 1, lastBayIndex - 1
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = externalMultibeamSection.DoubleSpanContinuousExternal_UltimateCapacity_Upward_kNm2(maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)

		If _spanType = SpanTypes.DoubleSpan Then
			_ultimateCapacity_UpwardB_kNm2 = externalMultibeamSection.DoubleSpanContinuousExternal_UltimateCapacity_Upward_kNm2(maxSpan_mm, maxSpan_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsB, considerSleeves)
		Else
			_ultimateCapacity_UpwardB_kNm2 = 0
		End If

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		' Downward deflection uses unfactored dead load plus slope-adjusted service and
		' superimposed loads; for example, 0.15 + 0.10 × 0.985 + 0.60 × 0.985 = 0.84 kN/m².
		load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
		_deflection_Downward_mm = externalMultibeamSection.ContinuousExternal_DownwardDeflection_mm(load_kNm2, maxSpan_m, centres_m, externalMultibeamSection, internalMultibeamSection)

		If _unfactoredWindPressureLoad_kNm2 = 0 Then
			_deflection_UpwardWindPressure_mm = 0
		Else
			' Wind pressure deflection takes the larger of two loads: full gravity with
			' superimposed load and wind at 0.8, or gravity without superimposed load plus
			' full wind. For example, 0.15 + 0.099 + 0.473 + 0.40 = 1.12 against 0.15 + 0.099
			' + 0.50 = 0.75 gives 1.12.
			load1_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos * 0.8 + _unfactoredWindPressureLoad_kNm2 * 0.8
			load2_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
			load_kNm2 = Math.Max(load1_kNm2, load2_kNm2)
			_deflection_UpwardWindPressure_mm = externalMultibeamSection.ContinuousExternal_DownwardDeflection_mm(load_kNm2, maxSpan_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _unfactoredWindUpliftLoad_kNm2 = 0 Then
			_deflection_UpwardWindSuction_mm = 0
		Else
			' Suction deflection uses the uplift less the dead load; for example, 0.9 - 0.15 =
			' 0.75 kN/m².
			load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
			_deflection_UpwardWindSuction_mm = externalMultibeamSection.ContinuousExternal_UpwardDeflection_mm(load_kNm2, maxSpan_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		' Limits are the span over the divisor: 6000 / 180 = 33.3 mm downward, and 6000 / 150
		' = 40 mm for each upward case.
		If _deflection_Downward_mm > maxSpan_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > maxSpan_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > maxSpan_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		' Flags spans outside the section's recommended range, even when every strength and
		' stiffness check passes.
		If maxSpan_m < externalMultibeamSection.MinimumRecommendedSpan_m OrElse maxSpan_m > externalMultibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	''' <summary>
	''' Internal-bay counterpart. Capacities and deflections come from the internal section's
	''' continuous-internal methods, and the drift calculation receives the start purlin's
	''' downward capacity instead of this purlin's.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_DoubleSpanContinuousInternal(ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection, ByVal span_mm As Double, ByVal span_m As Double, ByVal spanA_mm As Double, ByVal spanA_m As Double, ByVal spanB_mm As Double, ByVal spanB_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean, ByVal equalSpan As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = internalMultibeamSection.DoubleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double
		Dim load1_kNm2 As Double
		Dim load2_kNm2 As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1, lastBayIndex - 2
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			externalMultibeamSection.CalculateAppliedCapacity_SnowDriftAlong_Continuous(False, StartPurlin.UltimateCapacity_Downward_kNm2, externalMultibeamSection, internalMultibeamSection, _unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, span_m, span_mm, spanX_mm / 1000, spanY_mm / 1000, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			Select Case _spanType
				Case SpanTypes.DoubleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex - 1
							' Don't do anything
						Case _startBayIndex + 1, lastBayIndex - 2
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select

				Case SpanTypes.SingleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case _startBayIndex + 1, lastBayIndex - 1
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = internalMultibeamSection.DoubleSpanContinuousInternal_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)
		_ultimateCapacity_UpwardB_kNm2 = internalMultibeamSection.DoubleSpanContinuousInternal_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsB, considerSleeves)

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
		_deflection_Downward_mm = internalMultibeamSection.ContinuousInternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)

		If _unfactoredWindPressureLoad_kNm2 = 0 Then
			_deflection_UpwardWindPressure_mm = 0
		Else
			load1_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos * 0.8 + _unfactoredWindPressureLoad_kNm2 * 0.8
			load2_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
			load_kNm2 = Math.Max(load1_kNm2, load2_kNm2)
			_deflection_UpwardWindPressure_mm = internalMultibeamSection.ContinuousInternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _unfactoredWindUpliftLoad_kNm2 = 0 Then
			_deflection_UpwardWindSuction_mm = 0
		Else
			load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
			_deflection_UpwardWindSuction_mm = internalMultibeamSection.ContinuousInternal_UpwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _deflection_Downward_mm > span_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		If span_m < internalMultibeamSection.MinimumRecommendedSpan_m OrElse span_m > internalMultibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	''' <summary>
	''' Single-span heavy end bay counterpart. The continuity flag is True in the drift call,
	''' only the span A restraint count matters, and upward capacity B is 0.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_SingleSpanContinuousExternal(ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection, ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = externalMultibeamSection.SingleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double
		Dim load1_kNm2 As Double
		Dim load2_kNm2 As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			' Drift spans cover only the two bays at each end; single spans have no third bay
			' from the end, unlike the double-span routines.
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			externalMultibeamSection.CalculateAppliedCapacity_SnowDriftAlong_Continuous(True, _ultimateCapacity_Downward_kNm2, externalMultibeamSection, internalMultibeamSection, _unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, span_m, span_mm, spanX_mm / 1000, spanY_mm / 1000, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			Select Case _bayIndex
				Case _startBayIndex, lastBayIndex
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case _startBayIndex + 1, lastBayIndex - 1
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case Else
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = externalMultibeamSection.SingleSpanContinuousExternal_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)
		_ultimateCapacity_UpwardB_kNm2 = 0

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
		_deflection_Downward_mm = externalMultibeamSection.ContinuousExternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)

		If _unfactoredWindPressureLoad_kNm2 = 0 Then
			_deflection_UpwardWindPressure_mm = 0
		Else
			load1_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos * 0.8 + _unfactoredWindPressureLoad_kNm2 * 0.8
			load2_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
			load_kNm2 = Math.Max(load1_kNm2, load2_kNm2)
			_deflection_UpwardWindPressure_mm = externalMultibeamSection.ContinuousExternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _unfactoredWindUpliftLoad_kNm2 = 0 Then
			_deflection_UpwardWindSuction_mm = 0
		Else
			load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
			_deflection_UpwardWindSuction_mm = externalMultibeamSection.ContinuousExternal_UpwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _deflection_Downward_mm > span_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		If span_m < externalMultibeamSection.MinimumRecommendedSpan_m OrElse span_m > externalMultibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	''' <summary>
	''' Internal-bay counterpart of the single-span heavy end bay check. It uses the start
	''' purlin's downward capacity for drift and the internal section's continuous-internal
	''' deflections.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_SingleSpanContinuousInternal(ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection, ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = internalMultibeamSection.SingleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double
		Dim load1_kNm2 As Double
		Dim load2_kNm2 As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			externalMultibeamSection.CalculateAppliedCapacity_SnowDriftAlong_Continuous(True, StartPurlin.UltimateCapacity_Downward_kNm2, externalMultibeamSection, internalMultibeamSection, _unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, span_m, span_mm, spanX_mm / 1000, spanY_mm / 1000, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			Select Case _bayIndex
				Case _startBayIndex, lastBayIndex
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case _startBayIndex + 1, lastBayIndex - 1
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case Else
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = internalMultibeamSection.SingleSpanContinuousInternal_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)
		_ultimateCapacity_UpwardB_kNm2 = 0

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
		_deflection_Downward_mm = internalMultibeamSection.ContinuousInternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)

		If _unfactoredWindPressureLoad_kNm2 = 0 Then
			_deflection_UpwardWindPressure_mm = 0
		Else
			load1_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos * 0.8 + _unfactoredWindPressureLoad_kNm2 * 0.8
			load2_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
			load_kNm2 = Math.Max(load1_kNm2, load2_kNm2)
			_deflection_UpwardWindPressure_mm = internalMultibeamSection.ContinuousInternal_DownwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _unfactoredWindUpliftLoad_kNm2 = 0 Then
			_deflection_UpwardWindSuction_mm = 0
		Else
			load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
			_deflection_UpwardWindSuction_mm = internalMultibeamSection.ContinuousInternal_UpwardDeflection_mm(load_kNm2, span_m, centres_m, externalMultibeamSection, internalMultibeamSection)
		End If

		If _deflection_Downward_mm > span_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		If span_m < internalMultibeamSection.MinimumRecommendedSpan_m OrElse span_m > internalMultibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	''' <summary>
	''' Check used by both sleeved systems, with capacity from one section's double-span
	''' methods; upward capacity B is worked out only for double spans. Deflection uses the
	''' equal-span formula when IsEqualSpan holds. Otherwise it evaluates the unequal formula
	''' with A and then B as the first span and keeps the larger. Unlike the continuous
	''' routines, the wind pressure case adds full wind to full gravity.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_DoubleSpan(ByVal multibeamSection As MultibeamSection, ByVal span_mm As Double, ByVal span_m As Double, ByVal spanA_mm As Double, ByVal spanA_m As Double, ByVal spanB_mm As Double, ByVal spanB_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean, ByVal equalSpan As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = multibeamSection.DoubleSpan_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double
		Dim deflection1_mm As Double
		Dim deflection2_mm As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1, lastBayIndex - 2
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			' The drift length is passed in both metres and millimetres, and so are both drift
			' spans.
			multibeamSection.CalculateAppliedCapacity_SnowDriftAlong_DoubleSpan(_unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, _snowDriftAlongLength_m * 1000, span_m, span_mm, spanX_mm / 1000, spanX_mm, spanY_mm / 1000, spanY_mm, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			Select Case _spanType
				Case SpanTypes.DoubleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex - 1
							' Don't do anything
						Case _startBayIndex + 1, lastBayIndex - 2
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select

				Case SpanTypes.SingleSpan
					Select Case _bayIndex
						Case _startBayIndex, lastBayIndex
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case _startBayIndex + 1, lastBayIndex - 1
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
						Case Else
							_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
							_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
					End Select
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = multibeamSection.DoubleSpan_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)

		If _spanType = SpanTypes.DoubleSpan Then
			_ultimateCapacity_UpwardB_kNm2 = multibeamSection.DoubleSpan_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsB, considerSleeves)
		Else
			_ultimateCapacity_UpwardB_kNm2 = 0
		End If

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		If equalSpan Then
			load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
			_deflection_Downward_mm = multibeamSection.DoubleSpanEqual_Deflection_mm(load_kNm2, span_m, centres_m, True)

			If _unfactoredWindPressureLoad_kNm2 = 0 Then
				_deflection_UpwardWindPressure_mm = 0
			Else
				load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
				_deflection_UpwardWindPressure_mm = multibeamSection.DoubleSpanEqual_Deflection_mm(load_kNm2, span_m, centres_m, True)
			End If

			If _unfactoredWindUpliftLoad_kNm2 = 0 Then
				_deflection_UpwardWindSuction_mm = 0
			Else
				load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
				_deflection_UpwardWindSuction_mm = multibeamSection.DoubleSpanEqual_Deflection_mm(load_kNm2, span_m, centres_m, False)
			End If
		Else
			load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
			' Swapping which span leads finds the worst of the two unequal spans; for example,
			' 6000 and 7000 are checked both as 6000/7000 and as 7000/6000.
			deflection1_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanA_mm, spanA_m, spanB_mm, spanB_m, centres_mm, centres_m, True)
			deflection2_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanB_mm, spanB_m, spanA_mm, spanA_m, centres_mm, centres_m, True)
			_deflection_Downward_mm = Math.Max(deflection1_mm, deflection2_mm)

			If _unfactoredWindPressureLoad_kNm2 = 0 Then
				_deflection_UpwardWindPressure_mm = 0
			Else
				load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
				deflection1_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanA_mm, spanA_m, spanB_mm, spanB_m, centres_mm, centres_m, True)
				deflection2_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanB_mm, spanB_m, spanA_mm, spanA_m, centres_mm, centres_m, True)
				_deflection_UpwardWindPressure_mm = Math.Max(deflection1_mm, deflection2_mm)
			End If

			If _unfactoredWindUpliftLoad_kNm2 = 0 Then
				_deflection_UpwardWindSuction_mm = 0
			Else
				load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
				deflection1_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanA_mm, spanA_m, spanB_mm, spanB_m, centres_mm, centres_m, False)
				deflection2_mm = multibeamSection.DoubleSpanUnequal_Deflection_mm(load_kNm2, spanB_mm, spanB_m, spanA_mm, spanA_m, centres_mm, centres_m, False)
				_deflection_UpwardWindSuction_mm = Math.Max(deflection1_mm, deflection2_mm)
			End If
		End If

		If _deflection_Downward_mm > span_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		If span_m < multibeamSection.MinimumRecommendedSpan_m OrElse span_m > multibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	''' <summary>
	''' Check for SingleSpanLengths, using the simply supported formulas and span A restraints
	''' only. The wind pressure deflection load is full gravity plus full wind.
	''' </summary>
	Private Sub UpdateSectionCapacityAndDeflection_SingleSpan(ByVal multibeamSection As MultibeamSection, ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal considerSleeves As Boolean)
		_sectionCondition = SectionConditions.Passed

		_ultimateCapacity_Downward_kNm2 = multibeamSection.SingleSpan_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, _criticalDeadLoadFactor)

		If _worstCaseAppliedLoadCombination_Factored_Downward_kNm2 > _ultimateCapacity_Downward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
		End If

		Dim load_kNm2 As Double
		Dim lastBayIndex As Integer
		Dim spanX_mm As Double
		Dim spanY_mm As Double

		If _unfactoredSnowDriftAlongLoad_kNm2 = 0 Then
			_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
			_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
		Else
			lastBayIndex = _startBayIndex + _numberOfBaySpans - 1

			Select Case _bayIndex
				Case _startBayIndex, _startBayIndex + 1
					spanX_mm = _parentBays(_startBayIndex).BaySize_mm
					spanY_mm = _parentBays(_startBayIndex + 1).BaySize_mm
				Case lastBayIndex, lastBayIndex - 1
					spanX_mm = _parentBays(lastBayIndex).BaySize_mm
					spanY_mm = _parentBays(lastBayIndex - 1).BaySize_mm
			End Select

			multibeamSection.CalculateAppliedCapacity_SnowDriftAlong_SingleSpan(_unfactoredSnowDriftAlongLoad_kNm2, _snowDriftAlongLength_m, span_mm, spanX_mm / 1000, spanY_mm / 1000, centres_m, _baySlope_cos, _unfactoredDeadLoad_kNm2, _unfactoredServiceLoad_kNm2, 1.4, 1.4, 1.05, _spanX_AppliedCapacity_SnowDriftAlong_Ratio, _spanY_AppliedCapacity_SnowDriftAlong_Ratio)

			Select Case _bayIndex
				Case _startBayIndex, lastBayIndex
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case _startBayIndex + 1, lastBayIndex - 1
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
				Case Else
					_spanX_AppliedCapacity_SnowDriftAlong_Ratio = 0
					_spanY_AppliedCapacity_SnowDriftAlong_Ratio = 0
			End Select

			If _spanX_AppliedCapacity_SnowDriftAlong_Ratio > 1 OrElse _spanY_AppliedCapacity_SnowDriftAlong_Ratio > 1 Then
				_sectionCondition = _sectionCondition Or SectionConditions.DownwardCapacityFailure
			End If
		End If

		_ultimateCapacity_UpwardA_kNm2 = multibeamSection.SingleSpan_UltimateCapacity_Upward_kNm2(span_mm, span_m, centres_mm, centres_m, windUpliftModificationFactorApplicable, _selectedNumberOfRestraintsA, considerSleeves)
		_ultimateCapacity_UpwardB_kNm2 = 0

		If _worstCaseAppliedLoadCombination_Factored_Upward_kNm2 > UltimateCapacity_Upward_kNm2 Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardCapacityFailure
		End If

		load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos
		_deflection_Downward_mm = multibeamSection.SingleSpan_Deflection_mm(load_kNm2, span_m, centres_m, True)

		If _unfactoredWindPressureLoad_kNm2 = 0 Then
			_deflection_UpwardWindPressure_mm = 0
		Else
			load_kNm2 = _unfactoredDeadLoad_kNm2 + _unfactoredServiceLoad_kNm2 * _baySlope_cos + _unfactoredSuperimposedLoad_kNm2 * _baySlope_cos + _unfactoredWindPressureLoad_kNm2
			_deflection_UpwardWindPressure_mm = multibeamSection.SingleSpan_Deflection_mm(load_kNm2, span_m, centres_m, True)
		End If

		If _unfactoredWindUpliftLoad_kNm2 = 0 Then
			_deflection_UpwardWindSuction_mm = 0
		Else
			load_kNm2 = _unfactoredWindUpliftLoad_kNm2 - _unfactoredDeadLoad_kNm2
			_deflection_UpwardWindSuction_mm = multibeamSection.SingleSpan_Deflection_mm(load_kNm2, span_m, centres_m, False)
		End If

		If _deflection_Downward_mm > span_mm / _deflectionLimit_Downward Then
			_sectionCondition = _sectionCondition Or SectionConditions.DownwardDeflectionExceeded
		End If

		If _deflection_UpwardWindPressure_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindPressureDeflectionExceeded
		End If

		If _deflection_UpwardWindSuction_mm > span_mm / _deflectionLimit_Upward Then
			_sectionCondition = _sectionCondition Or SectionConditions.UpwardWindSuctionDeflectionExceeded
		End If

		If span_m < multibeamSection.MinimumRecommendedSpan_m OrElse span_m > multibeamSection.MaximumRecommendedSpan_m Then
			_sectionCondition = _sectionCondition Or SectionConditions.NotPracticalSpan
		End If
	End Sub

	Public Sub UpdateRestraints()
	End Sub

	''' <summary>
	''' Places the purlin again at its current start Y, for example after the supports move,
	''' refreshing its coordinates, side and stored distance.
	''' </summary>
	Public Function UpdatePositionAlong() As Boolean
		Return PositionFromY(_startCoordinates_mm.Y)
	End Function

	Public Function UpdatePositionAcross() As Boolean
		Return PositionFromX(_startCoordinates_mm.X)
	End Function

	''' <summary>
	''' A double span takes the next bay, clamped to the last bay, so a double span starting in
	''' the last bay uses that bay twice. A single span uses span A's own bay.
	''' </summary>
	Private Function GetSpanBBay() As Bay
		Select Case _spanType
			Case SpanTypes.DoubleSpan
				Dim lastBayIndex As Integer = _parentBays.Count - 1
				Dim spanABayIndex As Integer = _spanABay.Index
				Dim spanBBayIndex As Integer = spanABayIndex + 1

				If spanBBayIndex > lastBayIndex Then spanBBayIndex = lastBayIndex

				Return _parentBays(spanBBayIndex)

			Case SpanTypes.SingleSpan
				Return _spanABay
		End Select
	End Function

End Class

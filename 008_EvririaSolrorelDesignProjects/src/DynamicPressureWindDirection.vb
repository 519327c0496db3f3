Imports System.Xml.Serialization

Public Class DynamicPressureWindDirection
	''' <summary>
	''' Parameterless constructor, which XmlSerializer needs to rebuild instances; it always binds
	''' the shared engine instance so that the size-effect lookup can run without a parent.
	''' </summary>
	Sub New()
		_breApps = BreApps.SharedInstance
	End Sub

	''' <summary>
	''' Chains to the parameterless constructor so the engine is bound before the parent is stored.
	''' The override-switching properties need this parent to be a DynamicPressureWindDirections.
	''' </summary>
	Sub New(ByVal parent As Object)
		Me.New()
		_parent = parent
	End Sub

	''' <summary>
	''' One reference to the process-wide shared engine. Every instance sets inputs on this same
	''' engine object, so calls from different wind directions overwrite each other's input A.
	''' </summary>
	Private _breApps As BreApps
	''' <summary>
	''' Kept out of XML so the object graph does not loop back to its owner. After deserialization
	''' the parent must be assigned again before DynamicPressure_q or SizeEffectFactor_Ca is read or
	''' written.
	''' </summary>
	<XmlIgnore()> _
	Public Property Parent() As Object
		Get
			Return _parent
		End Get
		Set(ByVal value As Object)
			_parent = value
		End Set
	End Property
	Private _parent As Object = Nothing
	''' <summary>
	''' Index of the wind direction. It picks the engine's per-sector result and fixes
	''' WindAngle_degrees.
	''' </summary>
	Public Property WindSector() As Integer
		Get
			Return _windSector
		End Get
		Set(ByVal value As Integer)
			_windSector = value
		End Set
	End Property
	Private _windSector As Integer

	Public ReadOnly Property WindAngle_degrees() As Double
		Get
			' Each sector is 30 degrees, wrapped into one turn: sector 3 gives 90, and sector 12
			' gives 0. VB Mod keeps the dividend's sign, so sector -1 gives -30.
			Return (_windSector * 30) Mod 360
		End Get
	End Property

	Public Property CrestHeight_Z() As Single
		Get
			Return _crestHeight_Z
		End Get
		Set(ByVal value As Single)
			_crestHeight_Z = value
		End Set
	End Property
	Private _crestHeight_Z As Single = 0

	Public Property SiteLocation_X() As Single
		Get
			Return _siteLocation_X
		End Get
		Set(ByVal value As Single)
			_siteLocation_X = value
		End Set
	End Property
	Private _siteLocation_X As Single = 0

	Public Property UpwindLength_LU() As Single
		Get
			Return _upwindLength_LU
		End Get
		Set(ByVal value As Single)
			_upwindLength_LU = value
		End Set
	End Property
	Private _upwindLength_LU As Single = 0

	Public Property DownwindLength_LD() As Single
		Get
			Return _downwindLength_LD
		End Get
		Set(ByVal value As Single)
			_downwindLength_LD = value
		End Set
	End Property
	Private _downwindLength_LD As Single = 0

	Public Property BaseAltitude() As Single
		Get
			Return _baseAltitude
		End Get
		Set(ByVal value As Single)
			_baseAltitude = value
		End Set
	End Property
	Private _baseAltitude As Single = 0

	Public Property ObstructionHeight_Ho() As Single
		Get
			Return _obstructionHeight_Ho
		End Get
		Set(ByVal value As Single)
			_obstructionHeight_Ho = value
		End Set
	End Property
	Private _obstructionHeight_Ho As Single = 0

	Public Property ObstructionSpacing_Xo() As Single
		Get
			Return _obstructionSpacing_Xo
		End Get
		Set(ByVal value As Single)
			_obstructionSpacing_Xo = value
		End Set
	End Property
	Private _obstructionSpacing_Xo As Single = 0

	Public Property FetchesToSea() As Single
		Get
			Return _fetchesToSea
		End Get
		Set(ByVal value As Single)
			_fetchesToSea = value
		End Set
	End Property
	Private _fetchesToSea As Single = 0

	Public Property FetchesInTown() As Single
		Get
			Return _fetchesInTown
		End Get
		Set(ByVal value As Single)
			_fetchesInTown = value
		End Set
	End Property
	Private _fetchesInTown As Single = 0

	Public Property TopographicIncrement_Sh() As Double
		Get
			Return _topographicIncrement_Sh
		End Get
		Set(ByVal value As Double)
			_topographicIncrement_Sh = value
		End Set
	End Property
	Private _topographicIncrement_Sh As Double = 0

	Public Property FetchFactor_Sc() As Double
		Get
			Return _fetchFactor_Sc
		End Get
		Set(ByVal value As Double)
			_fetchFactor_Sc = value
		End Set
	End Property
	Private _fetchFactor_Sc As Double = 0

	Public Property FetchAdjustmentFactor_Tc() As Double
		Get
			Return _fetchAdjustmentFactor_Tc
		End Get
		Set(ByVal value As Double)
			_fetchAdjustmentFactor_Tc = value
		End Set
	End Property
	Private _fetchAdjustmentFactor_Tc As Double = 0

	Public Property TurbulenceFactor_St() As Double
		Get
			Return _turbulenceFactor_St
		End Get
		Set(ByVal value As Double)
			_turbulenceFactor_St = value
		End Set
	End Property
	Private _turbulenceFactor_St As Double = 0

	Public Property TurbulenceAdjustmentFactor_Tt() As Double
		Get
			Return _turbulenceAdjustmentFactor_Tt
		End Get
		Set(ByVal value As Double)
			_turbulenceAdjustmentFactor_Tt = value
		End Set
	End Property
	Private _turbulenceAdjustmentFactor_Tt As Double = 0

	Public Property EffectiveWindSpeed_Ve() As Double
		Get
			Return _effectiveWindSpeed_Ve
		End Get
		Set(ByVal value As Double)
			_effectiveWindSpeed_Ve = value
		End Set
	End Property
	Private _effectiveWindSpeed_Ve As Double = 0

	Public Property DirectionFactor_Sd() As Double
		Get
			Return _directionFactor_Sd
		End Get
		Set(ByVal value As Double)
			_directionFactor_Sd = value
		End Set
	End Property
	Private _directionFactor_Sd As Double = 0

	Public Property DistanceToSea_km() As Double
		Get
			Return _distanceToSea_km
		End Get
		Set(ByVal value As Double)
			_distanceToSea_km = value
		End Set
	End Property
	Private _distanceToSea_km As Double = 0

	Public Property DistanceToTown_km() As Double
		Get
			Return _distanceToTown_km
		End Get
		Set(ByVal value As Double)
			_distanceToTown_km = value
		End Set
	End Property
	Private _distanceToTown_km As Double = 0

	Public Property AltitudeFactor_Sa() As Double
		Get
			Return _altitudeFactor_Sa
		End Get
		Set(ByVal value As Double)
			_altitudeFactor_Sa = value
		End Set
	End Property
	Private _altitudeFactor_Sa As Double = 0

	Public Property ObstructionHeight_Ho_m() As Double
		Get
			Return _obstructionHeight_Ho_m
		End Get
		Set(ByVal value As Double)
			_obstructionHeight_Ho_m = value
		End Set
	End Property
	Private _obstructionHeight_Ho_m As Double = 0

	Public Property ObstructionSpacing_Xo_m() As Double
		Get
			Return _obstructionSpacing_Xo_m
		End Get
		Set(ByVal value As Double)
			_obstructionSpacing_Xo_m = value
		End Set
	End Property
	Private _obstructionSpacing_Xo_m As Double = 0

	Public Property DisplacementHeight_Hd() As Double
		Get
			Return _displacementHeight_Hd
		End Get
		Set(ByVal value As Double)
			_displacementHeight_Hd = value
		End Set
	End Property
	Private _displacementHeight_Hd As Double = 0

	Public Property EffectiveHeight_He() As Double
		Get
			Return _effectiveHeight_He
		End Get
		Set(ByVal value As Double)
			_effectiveHeight_He = value
		End Set
	End Property
	Private _effectiveHeight_He As Double = 0

	Public Property GustPeakFactor_gt() As Double
		Get
			Return _gustPeakFactor_gt
		End Get
		Set(ByVal value As Double)
			_gustPeakFactor_gt = value
		End Set
	End Property
	Private _gustPeakFactor_gt As Double = 0

	Public Property SiteWindSpeed_Vs() As Double
		Get
			Return _siteWindSpeed_Vs
		End Get
		Set(ByVal value As Double)
			_siteWindSpeed_Vs = value
		End Set
	End Property
	Private _siteWindSpeed_Vs As Double = 0

	Public Property TerrainAndBuildingFactor_Sb() As Double
		Get
			Return _terrainAndBuildingFactor_Sb
		End Get
		Set(ByVal value As Double)
			_terrainAndBuildingFactor_Sb = value
		End Set
	End Property
	Private _terrainAndBuildingFactor_Sb As Double = 0


	''' <summary>
	''' Serialized value written by the calculation. It is kept even while the override value is in
	''' force.
	''' </summary>
	Public Property DynamicPressure_q_calculated() As Double
		Get
			Return _dynamicPressure_q_calculated
		End Get
		Set(ByVal value As Double)
			_dynamicPressure_q_calculated = value
		End Set
	End Property
	Private _dynamicPressure_q_calculated As Double = 0

	''' <summary>
	''' Serialized manual value. It is kept alongside the calculated one, so turning the parent's
	''' override flag off restores the computed figure without recalculating.
	''' </summary>
	Public Property DynamicPressure_q_overriden() As Double
		Get
			Return _dynamicPressure_q_overriden
		End Get
		Set(ByVal value As Double)
			_dynamicPressure_q_overriden = value
		End Set
	End Property
	Private _dynamicPressure_q_overriden As Double = 0

	''' <summary>
	''' Not serialized because it only routes to one of the two stored fields above.
	''' </summary>
	<XmlIgnore()>
	Public Property DynamicPressure_q() As Double
		Get
			' CType throws InvalidCastException if the parent is some other type. A Nothing parent
			' passes the cast but then fails with NullReferenceException on the flag read.
			Dim tmp As DynamicPressureWindDirections = CType(_parent, DynamicPressureWindDirections)

			' The parent's single flag decides for every direction it owns whether overridden or
			' calculated figures are read.
			If tmp.OverrideCalculatedResults = True Then
				Return _dynamicPressure_q_overriden
			End If

			Return _dynamicPressure_q_calculated
		End Get
		Set(ByVal value As Double)
			' Writes follow the same flag. A calculation that assigns through this property while
			' overriding is on lands in the override field and leaves the calculated value stale.
			Dim tmp As DynamicPressureWindDirections = CType(_parent, DynamicPressureWindDirections)

			If tmp.OverrideCalculatedResults = True Then
				_dynamicPressure_q_overriden = value
			Else
				_dynamicPressure_q_calculated = value
			End If
		End Set
	End Property

	''' <summary>
	''' Serialized calculated size-effect factor. This stored value is separate from the
	''' engine-backed overload below, which is recomputed on each read.
	''' </summary>
	Public Property SizeEffectFactor_Ca_calculated() As Double
		Get
			Return _sizeEffectFactor_Ca_calculated
		End Get
		Set(ByVal value As Double)
			_sizeEffectFactor_Ca_calculated = value
		End Set
	End Property
	Private _sizeEffectFactor_Ca_calculated As Double = 0

	Public Property SizeEffectFactor_Ca_overriden() As Double
		Get
			Return _sizeEffectFactor_Ca_overriden
		End Get
		Set(ByVal value As Double)
			_sizeEffectFactor_Ca_overriden = value
		End Set
	End Property
	Private _sizeEffectFactor_Ca_overriden As Double = 0

	''' <summary>
	''' Same routing rule as DynamicPressure_q, with the same need for a typed parent.
	''' </summary>
	<XmlIgnore()>
	Public Property SizeEffectFactor_Ca() As Double
		Get
			Dim tmp As DynamicPressureWindDirections = CType(_parent, DynamicPressureWindDirections)

			If tmp.OverrideCalculatedResults = True Then
				Return _sizeEffectFactor_Ca_overriden
			End If

			Return _sizeEffectFactor_Ca_calculated
		End Get
		Set(ByVal value As Double)
			' Unlike the getter's plain read, this branch changes which stored factor a later read
			' returns, depending on the flag at write time.
			Dim tmp As DynamicPressureWindDirections = CType(_parent, DynamicPressureWindDirections)
			If tmp.OverrideCalculatedResults = True Then
				_sizeEffectFactor_Ca_overriden = value
			Else
				_sizeEffectFactor_Ca_calculated = value
			End If
		End Set
	End Property

	''' <summary>
	''' Overload by parameter that asks the engine for the factor at a given diagonal dimension. It
	''' ignores the stored calculated and overridden values and the override flag, so it needs no
	''' parent.
	''' </summary>
	Public ReadOnly Property SizeEffectFactor_Ca(ByVal diagonalDimension_a_m As Single) As Double
		Get
			Dim sizeEffectFactor As Single
			' Held as Object, so derestrict, A, Calculate, BSHybCa and HybridCa are late-bound.
			' They resolve only at run time, and a missing member fails then rather than at
			' compile time.
			Dim _bridBreVeControl As Object = _breApps.BreVeControl

			' Returns 0 whenever the engine is the older kind and derestrict(13240897) is False,
			' because sizeEffectFactor then keeps its default. OrElse skips the derestrict call
			' for the newer engine.
			If _breApps.IsNewBreVe() OrElse CBool(_bridBreVeControl.derestrict(13240897)) Then
				' A zero or negative diagonal is replaced by 1 before it reaches the engine. For
				' example, -2.5 or 0 both calculate as A = 1, while 3.2 is passed through
				' unchanged.
				If diagonalDimension_a_m <= 0 Then
					_bridBreVeControl.A = 1
				Else
					_bridBreVeControl.A = diagonalDimension_a_m
				End If

				' Must run after A is set, because the per-sector factor is read from the engine's
				' state after this call. The input stays set on the shared engine afterwards.
				_bridBreVeControl.Calculate()

				' Newer and older engines publish the result under different member names. Both
				' are indexed by the same wind sector.
				If _breApps.IsNewBreVe() Then
					' The result is narrowed to Single here and widened back to Double on return,
					' so precision beyond Single is lost.
					sizeEffectFactor = CSng(_bridBreVeControl.BSHybCa(_windSector))
				Else
					sizeEffectFactor = CSng(_bridBreVeControl.HybridCa(_windSector))
				End If
			End If

			' Clears only this local reference. The shared engine that _breApps holds is
			' untouched.
			_bridBreVeControl = Nothing
			Return sizeEffectFactor
		End Get
	End Property

End Class

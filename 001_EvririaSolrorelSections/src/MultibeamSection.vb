Option Explicit On
Imports System.Xml
Imports Evriria.Configuration.Configuration

''' <summary>
''' Holds one purlin section's stored properties and the values derived from them, and runs
''' every capacity, deflection, restraint and warning calculation against that data. Import must
''' run before any calculation because only Import fills the read-only derived fields; a section
''' built only through the property setters keeps those at 0. Capacity methods return kN/m² of
''' roof area: they compute a total line capacity in kN, remove factored self weight for
''' downward load or add it for uplift, then divide by span × centres.
''' </summary>
Public Class MultibeamSection
	''' <summary>
	''' Owning object. UpliftCapacityRatio and WindUpliftModificationFactorApplicable cast it to
	''' MultibeamSections and read that object's Parent as Sections to reach the wind uplift
	''' factor table. It must be set to such an owner before either method runs, or those calls
	''' throw.
	''' </summary>
	Private _parent As Object = Nothing
	Private _sectionReference As String
	Private _sleeveReference As String
	''' <summary>
	''' Import also derives _totalWeight_kgm from this value as value × 0.00981. The property
	''' setter does not, so only imported values reach the load sums.
	''' </summary>
	Private _selfWeight_W_kgm As Single
	Private _sectionDepth_mm As Integer
	Private _flangeWidth_mm As Single
	Private _middleWebHeight_mm As Single
	''' <summary>
	''' Import derives _coreGaugeThickness_mm as this value minus 0.04, e.g. 1.6 becomes 1.56.
	''' The capacity formulas divide by the core value and never by this one.
	''' </summary>
	Private _overallGaugeThickness_mm As Single
	Private _lipWidth_mm As Single
	Private _lipHeight_mm As Single
	Private _webArcRadiusOuter_mm As Single
	Private _webArcRadiusInner_mm As Single
	Private _flangeArcRadiusOuter_mm As Single
	Private _flangeArcRadiusInner_mm As Single
	Private _webIndent_mm As Single
	Private _outerWebHeight_mm As Single
	''' <summary>
	''' Import multiplies this by _yieldStress_Y_Nmm2 to give _my. The snow drift methods
	''' recompute the same product directly from these two fields.
	''' </summary>
	Private _sectionModulus_Zxx_cm3 As Single
	Private _yieldStress_Y_Nmm2 As Integer
	''' <summary>
	''' The download and uplift factors multiply the Wc and Wcs results in the double-span
	''' checks. The continuous double-span checks use each adjustment factor only as its average
	''' with 1, e.g. 1.2 becomes 1.1.
	''' </summary>
	Private _download_AdjustmentFactor As Single
	Private _download_SleeveFactor As Single
	''' <summary>
	''' Read only in the non-table branch of SingleSpan_UltimateCapacity_Upward_kNm2, where it
	''' scales the reduced bending capacity.
	''' </summary>
	Private _singleSpanUplift_AdjustmentFactor As Single
	Private _uplift_AdjustmentFactor As Single
	Private _uplift_SleeveFactor As Single
	''' <summary>
	''' The deflection methods read this value directly. Import also scales it ×100 into
	''' _youngsModulus_E_kNmm2, which is used in the buckling term of UpliftCapacityRatio.
	''' </summary>
	Private _youngsModulus_E_kNcm2 As Single
	Private _sectionInertia_Ixx_cm4 As Single
	Private _sectionInertia_Iyy_cm4 As Single
	''' <summary>
	''' UpliftCapacityRatio reads this as the modulus for both its section capacity and its
	''' buckling comparison, in place of SectionModulus_Zxx_cm3.
	''' </summary>
	Private _horizontalCladdingSectionModulus_Zxx_cm3 As Single
	Private _area_A_cm2 As Single
	Private _minimumRecommendedSpan_m As Single
	Private _maximumRecommendedSpan_m As Single

	''' <summary>
	''' Fields from here on are derived in Import from the stored inputs and exposed read-only.
	''' Changing an input property afterwards does not update them.
	''' </summary>
	Private _totalWeight_kgm As Single
	Private _coreGaugeThickness_mm As Single
	''' <summary>
	''' Section modulus in cm³ times yield stress in N/mm². Each capacity method divides it by
	''' 1000 to work in kNm, e.g. 50 × 390 = 19500 gives 19.5.
	''' </summary>
	Private _my As Double
	Private _youngsModulus_E_kNmm2 As Single
	''' <summary>
	''' Square root of Iyy in mm⁴ over area in mm², computed once after all elements are read.
	''' UpliftCapacityRatio divides the effective length by it to get slenderness.
	''' </summary>
	Private _radiusOfGyration_Ryy_mm As Single
	Private _sectionInertia_Iyy_mm4 As Single
	Private _area_A_mm2 As Single

	''' <summary>
	''' XmlIgnore keeps XmlSerializer from writing the owner object along with the section.
	''' Export writes its own explicit element list and never includes it.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	Public Property Parent() As Object
		Get
			Parent = _parent
		End Get
		Set(ByVal Value As Object)
			_parent = Value
		End Set
	End Property

	Public Property SectionReference() As String
		Get
			SectionReference = _sectionReference
		End Get
		Set(ByVal Value As String)
			_sectionReference = Value
		End Set
	End Property

	Public Property SleeveReference() As String
		Get
			SleeveReference = _sleeveReference
		End Get
		Set(ByVal Value As String)
			_sleeveReference = Value
		End Set
	End Property

	Public Property SelfWeight_W_kgm() As Single
		Get
			SelfWeight_W_kgm = _selfWeight_W_kgm
		End Get
		Set(ByVal Value As Single)
			_selfWeight_W_kgm = Value
		End Set
	End Property

	Public Property SectionDepth_mm() As Integer
		Get
			SectionDepth_mm = _sectionDepth_mm
		End Get
		Set(ByVal Value As Integer)
			_sectionDepth_mm = Value
		End Set
	End Property

	Public Property FlangeWidth_mm() As Single
		Get
			FlangeWidth_mm = _flangeWidth_mm
		End Get
		Set(ByVal Value As Single)
			_flangeWidth_mm = Value
		End Set
	End Property

	Public Property MiddleWebHeight_mm() As Single
		Get
			MiddleWebHeight_mm = _middleWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			_middleWebHeight_mm = Value
		End Set
	End Property

	Public Property OverallGaugeThickness_mm() As Single
		Get
			OverallGaugeThickness_mm = _overallGaugeThickness_mm
		End Get
		Set(ByVal Value As Single)
			_overallGaugeThickness_mm = Value
		End Set
	End Property

	Public Property LipWidth_mm() As Single
		Get
			LipWidth_mm = _lipWidth_mm
		End Get
		Set(ByVal Value As Single)
			_lipWidth_mm = Value
		End Set
	End Property

	Public Property LipHeight_mm() As Single
		Get
			LipHeight_mm = _lipHeight_mm
		End Get
		Set(ByVal Value As Single)
			_lipHeight_mm = Value
		End Set
	End Property

	Public Property WebArcRadiusOuter_mm() As Single
		Get
			WebArcRadiusOuter_mm = _webArcRadiusOuter_mm
		End Get
		Set(ByVal Value As Single)
			_webArcRadiusOuter_mm = Value
		End Set
	End Property

	Public Property WebArcRadiusInner_mm() As Single
		Get
			WebArcRadiusInner_mm = _webArcRadiusInner_mm
		End Get
		Set(ByVal Value As Single)
			_webArcRadiusInner_mm = Value
		End Set
	End Property

	Public Property FlangeArcRadiusOuter_mm() As Single
		Get
			FlangeArcRadiusOuter_mm = _flangeArcRadiusOuter_mm
		End Get
		Set(ByVal Value As Single)
			_flangeArcRadiusOuter_mm = Value
		End Set
	End Property

	Public Property FlangeArcRadiusInner_mm() As Single
		Get
			FlangeArcRadiusInner_mm = _flangeArcRadiusInner_mm
		End Get
		Set(ByVal Value As Single)
			_flangeArcRadiusInner_mm = Value
		End Set
	End Property

	Public Property WebIndent_mm() As Single
		Get
			WebIndent_mm = _webIndent_mm
		End Get
		Set(ByVal Value As Single)
			_webIndent_mm = Value
		End Set
	End Property

	Public Property OuterWebHeight_mm() As Single
		Get
			OuterWebHeight_mm = _outerWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			_outerWebHeight_mm = Value
		End Set
	End Property

	Public Property SectionModulus_Zxx_cm3() As Single
		Get
			SectionModulus_Zxx_cm3 = _sectionModulus_Zxx_cm3
		End Get
		Set(ByVal Value As Single)
			_sectionModulus_Zxx_cm3 = Value
		End Set
	End Property

	Public Property YieldStress_Y_Nmm2() As Integer
		Get
			YieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		End Get
		Set(ByVal Value As Integer)
			_yieldStress_Y_Nmm2 = Value
		End Set
	End Property

	Public Property Download_AdjustmentFactor() As Single
		Get
			Download_AdjustmentFactor = _download_AdjustmentFactor
		End Get
		Set(ByVal Value As Single)
			_download_AdjustmentFactor = Value
		End Set
	End Property

	Public Property Download_SleeveFactor() As Single
		Get
			Download_SleeveFactor = _download_SleeveFactor
		End Get
		Set(ByVal Value As Single)
			_download_SleeveFactor = Value
		End Set
	End Property

	Public Property SingleSpanUplift_AdjustmentFactor() As Single
		Get
			SingleSpanUplift_AdjustmentFactor = _singleSpanUplift_AdjustmentFactor
		End Get
		Set(ByVal Value As Single)
			_singleSpanUplift_AdjustmentFactor = Value
		End Set
	End Property

	Public Property Uplift_AdjustmentFactor() As Single
		Get
			Uplift_AdjustmentFactor = _uplift_AdjustmentFactor
		End Get
		Set(ByVal Value As Single)
			_uplift_AdjustmentFactor = Value
		End Set
	End Property

	Public Property Uplift_SleeveFactor() As Single
		Get
			Uplift_SleeveFactor = _uplift_SleeveFactor
		End Get
		Set(ByVal Value As Single)
			_uplift_SleeveFactor = Value
		End Set
	End Property

	Public Property YoungsModulus_E_kNcm2() As Single
		Get
			YoungsModulus_E_kNcm2 = _youngsModulus_E_kNcm2
		End Get
		Set(ByVal Value As Single)
			_youngsModulus_E_kNcm2 = Value
		End Set
	End Property

	Public Property SectionInertia_Ixx_cm4() As Single
		Get
			SectionInertia_Ixx_cm4 = _sectionInertia_Ixx_cm4
		End Get
		Set(ByVal Value As Single)
			_sectionInertia_Ixx_cm4 = Value
		End Set
	End Property

	Public Property SectionInertia_Iyy_cm4() As Single
		Get
			SectionInertia_Iyy_cm4 = _sectionInertia_Iyy_cm4
		End Get
		Set(ByVal Value As Single)
			_sectionInertia_Iyy_cm4 = Value
		End Set
	End Property

	Public Property HorizontalCladdingSectionModulus_Zxx_cm3() As Single
		Get
			HorizontalCladdingSectionModulus_Zxx_cm3 = _horizontalCladdingSectionModulus_Zxx_cm3
		End Get
		Set(ByVal Value As Single)
			_horizontalCladdingSectionModulus_Zxx_cm3 = Value
		End Set
	End Property

	Public Property Area_A_cm2() As Single
		Get
			Area_A_cm2 = _area_A_cm2
		End Get
		Set(ByVal Value As Single)
			_area_A_cm2 = Value
		End Set
	End Property

	Public Property MinimumRecommendedSpan_m() As Single
		Get
			MinimumRecommendedSpan_m = _minimumRecommendedSpan_m
		End Get
		Set(ByVal Value As Single)
			_minimumRecommendedSpan_m = Value
		End Set
	End Property

	Public Property MaximumRecommendedSpan_m() As Single
		Get
			MaximumRecommendedSpan_m = _maximumRecommendedSpan_m
		End Get
		Set(ByVal Value As Single)
			_maximumRecommendedSpan_m = Value
		End Set
	End Property

	''' <summary>
	''' Self weight × 0.00981 from Import. Every method multiplies it by span in metres and adds
	''' or subtracts it alongside kN loads, and the continuous methods read it from other
	''' sections through this property.
	''' </summary>
	Public ReadOnly Property TotalWeight_kgm() As Single
		Get
			TotalWeight_kgm = _totalWeight_kgm
		End Get
	End Property

	Public ReadOnly Property CoreGaugeThickness_mm() As Single
		Get
			CoreGaugeThickness_mm = _coreGaugeThickness_mm
		End Get
	End Property

	Public ReadOnly Property My() As Double
		Get
			My = _my
		End Get
	End Property

	Public ReadOnly Property YoungsModulus_E_kNmm2() As Single
		Get
			YoungsModulus_E_kNmm2 = _youngsModulus_E_kNmm2
		End Get
	End Property

	Public ReadOnly Property RadiusOfGyration_Ryy_mm() As Single
		Get
			RadiusOfGyration_Ryy_mm = _radiusOfGyration_Ryy_mm
		End Get
	End Property

	Public ReadOnly Property SectionInertia_Iyy_mm4() As Single
		Get
			SectionInertia_Iyy_mm4 = _sectionInertia_Iyy_mm4
		End Get
	End Property

	Public ReadOnly Property Area_A_mm2() As Single
		Get
			Area_A_mm2 = _area_A_mm2
		End Get
	End Property

	''' <summary>
	''' Reads the child elements of one section in any order, matching them by element name.
	''' Unknown names are skipped, and absent ones leave their field at its previous value, 0 on
	''' a new instance. CSingle and CInt parse with the current culture and throw on non-numeric
	''' text, stopping the import part way. Each derived field is set in the same Case as its
	''' source, so element order cannot leave a pair out of step.
	''' </summary>
	Friend Sub Import(ByVal sourceNodes As XmlNodeList)

		Dim sourceNode As XmlNode

		For Each sourceNode In sourceNodes
			With sourceNode
				Select Case .Name
					Case "SectionReference" : _sectionReference = .InnerText
					Case "SleeveReference" : _sleeveReference = .InnerText
					Case "SelfWeight_W_kgm" : _selfWeight_W_kgm = CSingle(.InnerText) : _totalWeight_kgm = _selfWeight_W_kgm * 0.00981
					Case "SectionDepth_mm" : _sectionDepth_mm = CInt(.InnerText)
					Case "FlangeWidth_mm" : _flangeWidth_mm = CSingle(.InnerText)
					Case "MiddleWebHeight_mm" : _middleWebHeight_mm = CSingle(.InnerText)
					' The core thickness, 0.04 below the overall gauge, is what every
					' gauge-dependent formula uses. For example, flange 70 over core 1.56
					' gives the 44.87 ratio in the moment reduction.
					Case "OverallGaugeThickness_mm" : _overallGaugeThickness_mm = CSingle(.InnerText) : _coreGaugeThickness_mm = _overallGaugeThickness_mm - 0.04
					Case "LipWidth_mm" : _lipWidth_mm = CSingle(.InnerText)
					Case "LipHeight_mm" : _lipHeight_mm = CSingle(.InnerText)
					Case "WebArcRadiusOuter_mm" : _webArcRadiusOuter_mm = CSingle(.InnerText)
					Case "WebArcRadiusInner_mm" : _webArcRadiusInner_mm = CSingle(.InnerText)
					Case "FlangeArcRadiusOuter_mm" : _flangeArcRadiusOuter_mm = CSingle(.InnerText)
					Case "FlangeArcRadiusInner_mm" : _flangeArcRadiusInner_mm = CSingle(.InnerText)
					Case "WebIndent_mm" : _webIndent_mm = CSingle(.InnerText)
					Case "OuterWebHeight_mm" : _outerWebHeight_mm = CSingle(.InnerText)
					Case "SectionModulus_Zxx_cm3" : _sectionModulus_Zxx_cm3 = CSingle(.InnerText)
					Case "YieldStress_Y_Nmm2" : _yieldStress_Y_Nmm2 = CInt(.InnerText)
					Case "Download_AdjustmentFactor" : _download_AdjustmentFactor = CSingle(.InnerText)
					Case "Download_SleeveFactor" : _download_SleeveFactor = CSingle(.InnerText)
					Case "SingleSpanUplift_AdjustmentFactor" : _singleSpanUplift_AdjustmentFactor = CSingle(.InnerText)
					Case "Uplift_AdjustmentFactor" : _uplift_AdjustmentFactor = CSingle(.InnerText)
					Case "Uplift_SleeveFactor" : _uplift_SleeveFactor = CSingle(.InnerText)
					' Scaled ×100 here for UpliftCapacityRatio only; the deflection methods
					' keep using the unscaled value.
					Case "YoungsModulus_E_kNcm2" : _youngsModulus_E_kNcm2 = CSingle(.InnerText) : _youngsModulus_E_kNmm2 = _youngsModulus_E_kNcm2 * 100
					Case "SectionInertia_Ixx_cm4" : _sectionInertia_Ixx_cm4 = CSingle(.InnerText)
					' 1 cm⁴ is 10⁴ mm⁴, which puts Iyy in the same millimetre units as the mm²
					' area used for the radius of gyration.
					Case "SectionInertia_Iyy_cm4" : _sectionInertia_Iyy_cm4 = CSingle(.InnerText) : _sectionInertia_Iyy_mm4 = _sectionInertia_Iyy_cm4 * 10000
					Case "HorizontalCladdingSectionModulus_Zxx_cm3" : _horizontalCladdingSectionModulus_Zxx_cm3 = CSingle(.InnerText)
					' 1 cm² is 100 mm², e.g. 5.2 becomes 520.
					Case "Area_A_cm2" : _area_A_cm2 = CSingle(.InnerText) : _area_A_mm2 = _area_A_cm2 * 100
					Case "MinimumRecommendedSpan_m" : _minimumRecommendedSpan_m = CSingle(.InnerText)
					Case "MaximumRecommendedSpan_m" : _maximumRecommendedSpan_m = CSingle(.InnerText)
				End Select
			End With
		Next

		' Computed after the loop because it needs two elements that may arrive in either
		' order. If either element is absent the product is 0, and the bending capacities
		' built from it lose their moment term.
		_my = _sectionModulus_Zxx_cm3 * _yieldStress_Y_Nmm2
		' Math.Sqrt returns a Double, which is narrowed into the Single field. With no area
		' element the division is by zero, which in floating point gives Infinity or NaN
		' rather than an exception.
		_radiusOfGyration_Ryy_mm = Math.Sqrt(_sectionInertia_Iyy_mm4 / _area_A_mm2)

	End Sub

	''' <summary>
	''' Writes one Section element whose child names match the Case labels in Import exactly, so
	''' a written section reads back with the same inputs. Derived fields are not written
	''' because Import rebuilds them. ToString formats with the current culture, as CSingle
	''' parses, so files round-trip under one culture setting.
	''' </summary>
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

		With xmlTextWriter
			.WriteStartElement("Section", Nothing)
			.WriteElementString("SectionReference", _sectionReference)
			.WriteElementString("SleeveReference", _sleeveReference)
			.WriteElementString("SelfWeight_W_kgm", _selfWeight_W_kgm.ToString)
			.WriteElementString("SectionDepth_mm", _sectionDepth_mm.ToString)
			.WriteElementString("FlangeWidth_mm", _flangeWidth_mm.ToString)
			.WriteElementString("MiddleWebHeight_mm", _middleWebHeight_mm.ToString)
			.WriteElementString("OverallGaugeThickness_mm", _overallGaugeThickness_mm.ToString)
			.WriteElementString("LipWidth_mm", _lipWidth_mm.ToString)
			.WriteElementString("LipHeight_mm", _lipHeight_mm.ToString)
			.WriteElementString("WebArcRadiusOuter_mm", _webArcRadiusOuter_mm.ToString)
			.WriteElementString("WebArcRadiusInner_mm", _webArcRadiusInner_mm.ToString)
			.WriteElementString("FlangeArcRadiusOuter_mm", _flangeArcRadiusOuter_mm.ToString)
			.WriteElementString("FlangeArcRadiusInner_mm", _flangeArcRadiusInner_mm.ToString)
			.WriteElementString("WebIndent_mm", _webIndent_mm.ToString)
			.WriteElementString("OuterWebHeight_mm", _outerWebHeight_mm.ToString)
			.WriteElementString("SectionModulus_Zxx_cm3", _sectionModulus_Zxx_cm3.ToString)
			.WriteElementString("YieldStress_Y_Nmm2", _yieldStress_Y_Nmm2.ToString)
			.WriteElementString("Download_AdjustmentFactor", _download_AdjustmentFactor.ToString)
			.WriteElementString("Download_SleeveFactor", _download_SleeveFactor.ToString)
			.WriteElementString("SingleSpanUplift_AdjustmentFactor", _singleSpanUplift_AdjustmentFactor.ToString)
			.WriteElementString("Uplift_AdjustmentFactor", _uplift_AdjustmentFactor.ToString)
			.WriteElementString("Uplift_SleeveFactor", _uplift_SleeveFactor.ToString)
			.WriteElementString("YoungsModulus_E_kNcm2", _youngsModulus_E_kNcm2.ToString)
			.WriteElementString("SectionInertia_Ixx_cm4", _sectionInertia_Ixx_cm4.ToString)
			.WriteElementString("SectionInertia_Iyy_cm4", _sectionInertia_Iyy_cm4.ToString)
			.WriteElementString("HorizontalCladdingSectionModulus_Zxx_cm3", _horizontalCladdingSectionModulus_Zxx_cm3.ToString)
			.WriteElementString("Area_A_cm2", _area_A_cm2.ToString)
			.WriteElementString("MinimumRecommendedSpan_m", _minimumRecommendedSpan_m.ToString)
			.WriteElementString("MaximumRecommendedSpan_m", _maximumRecommendedSpan_m.ToString)
			.WriteEndElement()
		End With

	End Sub

	''' <summary>
	''' Simply supported bending check. The span carries a total load of 8·M/L, where M is the
	''' moment reduced by flange slenderness; the factored self weight is subtracted and the
	''' result spread over span × centres. Example: _my 19500, flange 70 and core 1.56 give
	''' my_kNm = 19.5 × (1.4 − 0.4487) ≈ 18.55. A 6 m span gives 24.73 kN, minus 1.4 × 0.0981 ×
	''' 6 ≈ 0.82, over 6 × 1.5 = 9 m², for about 2.66 kN/m².
	''' </summary>
	Public Function SingleSpan_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, singleSpan_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		' The same reduced-moment expression appears in every capacity method and in the snow
		' drift methods, and results stay consistent only while all copies agree. A
		' flange-to-core ratio of 40 or more brings the multiplier to 1.0 or below.
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))

		' Uniform distribution load w (kN/m)
		singleSpan_UltimateCapacity_kNm2 = ((my_kNm * 8) / span_m)
		wd_kN = _totalWeight_kgm * span_m
		' Downward load acts with gravity, so factored self weight uses up part of the
		' capacity. A large criticalDeadLoadFactor on a long, heavy span can make the result
		' negative.
		singleSpan_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		' Dividing the total line load by span × centres gives the pressure on the roof area
		' the purlin serves.
		singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m

		Return singleSpan_UltimateCapacity_kNm2

	End Function

	''' <summary>
	''' Two routes. When the caller reports that the factor table applies and the depth is under
	''' 300, the downward capacity with a fixed dead factor of 1.4 is scaled by
	''' UpliftCapacityRatio, which never exceeds 1. Otherwise the bending capacity is cut to 0.8
	''' and by SingleSpanUplift_AdjustmentFactor. Self weight is then added rather than
	''' subtracted because it acts against uplift.
	''' </summary>
	Public Function SingleSpan_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, singleSpan_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = SingleSpan_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			' This branch goes through UpliftCapacityRatio, which reads the factor table via
			' _parent, so it needs the owner chain set; the other branch does not.
			SingleSpan_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))

			' Uniform distribution load w (kN/m)
			singleSpan_UltimateCapacity_kNm2 = ((my_kNm * 8) / span_m)
			' Example: with 24.73 kN of bending capacity and an adjustment factor of 1, the
			' uplift check starts from 19.78 kN before self weight is added.
			singleSpan_UltimateCapacity_kNm2 *= 0.8
			singleSpan_UltimateCapacity_kNm2 *= _singleSpanUplift_AdjustmentFactor
			wu_kN = _totalWeight_kgm * span_m
			' Self weight is added unfactored, e.g. 0.0981 × 6 adds about 0.59 kN.
			singleSpan_UltimateCapacity_kNm2 += wu_kN

			singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m
			SingleSpan_UltimateCapacity_Upward_kNm2 = singleSpan_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' End span of a continuous run. Wc gives the least total load at which the span moment
	''' reaches my_kNm while the interior support carries its own moment; here it is used
	''' unadjusted (factor 1). Factored self weight is then removed and the result spread over
	''' span × centres, as in the single-span check.
	''' </summary>
	Public Function SingleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN As Double
		Dim singleSpan_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		' Wc receives the raw _my, from which it builds the support moment, and the reduced
		' my_kNm as the span moment.
		wc_kN = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * 1

		' Uniform distribution load w (kN/m)
		singleSpan_UltimateCapacity_kNm2 = wc_kN
		wd_kN = _totalWeight_kgm * span_m
		singleSpan_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m

		Return singleSpan_UltimateCapacity_kNm2

	End Function

	''' <summary>
	''' Same two routes as the single-span uplift check. The non-table route scales Wc by 0.8
	''' with no adjustment factor and adds self weight unfactored.
	''' </summary>
	Public Function SingleSpanContinuousExternal_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN As Double
		Dim singleSpan_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = SingleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			SingleSpanContinuousExternal_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
			wc_kN = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * 0.8

			' Uniform distribution load w (kN/m)
			singleSpan_UltimateCapacity_kNm2 = wc_kN
			wu_kN = _totalWeight_kgm * span_m
			singleSpan_UltimateCapacity_kNm2 += 1 * wu_kN

			singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m

			SingleSpanContinuousExternal_UltimateCapacity_Upward_kNm2 = singleSpan_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' Interior span of a continuous run. Wc_Internal applies the support moment at both ends,
	''' giving 8·(support + span moment)/L, and factored self weight is then removed.
	''' </summary>
	Public Function SingleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN As Double
		Dim singleSpan_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		wc_kN = Wc_Internal(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * 1

		' Uniform distribution load w (kN/m)
		singleSpan_UltimateCapacity_kNm2 = wc_kN
		wd_kN = _totalWeight_kgm * span_m
		singleSpan_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m

		Return singleSpan_UltimateCapacity_kNm2

	End Function

	''' <summary>
	''' Outside the table route, interior-span uplift takes the lesser of Wc_Internal and
	''' Wcs_Upward, both scaled by 0.8, then adds self weight.
	''' </summary>
	Public Function SingleSpanContinuousInternal_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, wcs_kN As Double
		Dim singleSpan_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = SingleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			SingleSpanContinuousInternal_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
			wc_kN = Wc_Internal(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * 0.8
			wcs_kN = Wcs_Upward(span_mm, span_m, _coreGaugeThickness_mm, _my) * 0.8

			' Uniform distribution load w (kN/m)
			If wc_kN < wcs_kN Then
				singleSpan_UltimateCapacity_kNm2 = wc_kN
			Else
				singleSpan_UltimateCapacity_kNm2 = wcs_kN
			End If
			wu_kN = _totalWeight_kgm * span_m
			singleSpan_UltimateCapacity_kNm2 += 1 * wu_kN

			singleSpan_UltimateCapacity_kNm2 /= span_m * centres_m
			SingleSpanContinuousInternal_UltimateCapacity_Upward_kNm2 = singleSpan_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' Double-span downward check. The lesser of two limits governs: the bending limit Wc ×
	''' Download_AdjustmentFactor and the sleeve limit Wcs_Downward × Download_SleeveFactor.
	''' Factored self weight is then removed and the total spread over span × centres.
	''' </summary>
	Public Function DoubleSpan_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, wcs_kN As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		wc_kN = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * _download_AdjustmentFactor
		wcs_kN = Wcs_Downward(span_m, _coreGaugeThickness_mm, _my) * _download_SleeveFactor

		' Uniform distribution load w (kN/m)
		If wc_kN < wcs_kN Then
			doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
		Else
			doubleSpanEqual_UltimateCapacity_kNm2 = wcs_kN
		End If
		wd_kN = _totalWeight_kgm * span_m
		doubleSpanEqual_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m

		Return doubleSpanEqual_UltimateCapacity_kNm2

	End Function

	''' <summary>
	''' Uplift counterpart. Outside the table route, the bending limit is scaled by 0.8 and
	''' Uplift_AdjustmentFactor, and the sleeve limit Wcs_Upward by Uplift_SleeveFactor. The
	''' lesser governs and self weight is added back.
	''' </summary>
	Public Function DoubleSpan_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, wcs_kN As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = DoubleSpan_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			DoubleSpan_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
			wc_kN = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm) * 0.8 * _uplift_AdjustmentFactor
			wcs_kN = Wcs_Upward(span_mm, span_m, _coreGaugeThickness_mm, _my) * _uplift_SleeveFactor

			' Uniform distribution load w (kN/m)
			If wc_kN < wcs_kN Then
				doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
			Else
				doubleSpanEqual_UltimateCapacity_kNm2 = wcs_kN
			End If
			wu_kN = _totalWeight_kgm * span_m
			doubleSpanEqual_UltimateCapacity_kNm2 += wu_kN

			doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m
			DoubleSpan_UltimateCapacity_Upward_kNm2 = doubleSpanEqual_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' End span in a double-span layout with no sleeve limit. Wc is scaled by the average of
	''' Download_AdjustmentFactor and 1, e.g. 1.2 gives 1.1, before self weight is removed.
	''' </summary>
	Public Function DoubleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, w_mb_kNm As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		w_mb_kNm = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm)
		wc_kN = w_mb_kNm * ((_download_AdjustmentFactor + 1) / 2)

		' Uniform distribution load w (kN/m)
		doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
		wd_kN = _totalWeight_kgm * span_m
		doubleSpanEqual_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m

		Return doubleSpanEqual_UltimateCapacity_kNm2

	End Function

	''' <summary>
	''' Uplift counterpart of the averaged end-span check. It scales Wc by 0.8 and by the
	''' average of Uplift_AdjustmentFactor and 1, then adds self weight.
	''' </summary>
	Public Function DoubleSpanContinuousExternal_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, w_mb_kNm As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = DoubleSpanContinuousExternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			DoubleSpanContinuousExternal_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
			w_mb_kNm = Wc(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm)
			wc_kN = w_mb_kNm * 0.8 * ((_uplift_AdjustmentFactor + 1) / 2)
			wu_kN = _totalWeight_kgm * span_m

			' Uniform distribution load w (kN/m)
			doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
			doubleSpanEqual_UltimateCapacity_kNm2 += 1 * wu_kN
			doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m

			DoubleSpanContinuousExternal_UltimateCapacity_Upward_kNm2 = doubleSpanEqual_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' Interior-span version of the averaged check, using Wc_Internal in place of Wc.
	''' </summary>
	Public Function DoubleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal criticalDeadLoadFactor As Double) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, w_mb_kNm As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wd_kN As Double

		yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
		my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		w_mb_kNm = Wc_Internal(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm)
		wc_kN = w_mb_kNm * ((_download_AdjustmentFactor + 1) / 2)

		' Uniform distribution load w (kN/m)
		doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
		wd_kN = _totalWeight_kgm * span_m
		doubleSpanEqual_UltimateCapacity_kNm2 -= criticalDeadLoadFactor * wd_kN

		doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m

		Return doubleSpanEqual_UltimateCapacity_kNm2

	End Function

	Public Function DoubleSpanContinuousInternal_UltimateCapacity_Upward_kNm2(ByVal span_mm As Double, ByVal span_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal windUpliftModificationFactorApplicable As Boolean, ByVal selectedNumberOfRestraints As Integer, ByVal considerSleeves As Boolean) As Double

		Dim yieldStress_Y_Nmm2, my_kNm, wc_kN, w_mb_kNm As Double
		Dim doubleSpanEqual_UltimateCapacity_kNm2, wu_kN As Double

		If windUpliftModificationFactorApplicable AndAlso _sectionDepth_mm < 300 Then
			Dim singleSpanDownwardCapacity_kNm2 As Double

			singleSpanDownwardCapacity_kNm2 = DoubleSpanContinuousInternal_UltimateCapacity_Downward_kNm2(span_mm, span_m, centres_mm, centres_m, 1.4)
			DoubleSpanContinuousInternal_UltimateCapacity_Upward_kNm2 = singleSpanDownwardCapacity_kNm2 * UpliftCapacityRatio(selectedNumberOfRestraints, span_m, considerSleeves)
		Else
			yieldStress_Y_Nmm2 = _yieldStress_Y_Nmm2
			my_kNm = _my / 1000 * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
			w_mb_kNm = Wc_Internal(span_mm, span_m, _coreGaugeThickness_mm, _my, my_kNm)
			wc_kN = w_mb_kNm * 0.8 * ((_uplift_AdjustmentFactor + 1) / 2)
			wu_kN = _totalWeight_kgm * span_m

			' Uniform distribution load w (kN/m)
			doubleSpanEqual_UltimateCapacity_kNm2 = wc_kN
			doubleSpanEqual_UltimateCapacity_kNm2 += 1 * wu_kN
			doubleSpanEqual_UltimateCapacity_kNm2 /= span_m * centres_m

			DoubleSpanContinuousInternal_UltimateCapacity_Upward_kNm2 = doubleSpanEqual_UltimateCapacity_kNm2
		End If

	End Function

	''' <summary>
	''' Least total load in kN on a span with moment s at one support and span moment m2 at
	''' distance x: l = 2·(m2·L + s·(L − x))/(x·(L − x)). Setting its derivative in x to zero
	''' gives s·x² − 2(s + m2)·L·x + (s + m2)·L² = 0, whose roots are ma and mb. Example: s ≈
	''' 13.38, m2 ≈ 18.55 and L 6 give ma ≈ 25.2, outside the span, so mb ≈ 3.40 is used. That
	''' gives l ≈ 33.0 kN, against 24.7 kN for a simple span.
	''' </summary>
	Private Function Wc(ByVal span_mm As Double, ByVal span_m As Double, ByVal gauge_mm As Double, ByVal my As Double, ByVal m2 As Double) As Double

		Dim m_ki As Double
		Dim r As Double
		Dim ma As Double
		Dim mb As Double
		Dim s As Double

		' Support moment: the raw moment reduced by depth × flange over span × gauge. For
		' example, depth 200, flange 70, span 6000 and gauge 1.56 give 1.06 − 0.374 = 0.686,
		' so 19.5 becomes about 13.38.
		s = my / 1000 * (1.06 - 0.25 * _sectionDepth_mm * _flangeWidth_mm / (span_mm * gauge_mm))
		r = CSng(Math.Sqrt((s + m2) ^ 2 - s * (s + m2)))

		ma = (((s + m2 + r) * span_m) / s)
		mb = (((s + m2 - r) * span_m) / s)
		' Takes ma when it falls strictly inside the span, otherwise mb.
		If (ma > 0 And ma < span_m) Then
			m_ki = ma
		Else
			m_ki = mb
		End If

		Dim l As Double = 2 * (m2 * span_m + s * (span_m - m_ki)) / (m_ki * (span_m - m_ki))
		Return l

	End Function

	''' <summary>
	''' Interior span with the support moment at both ends: w·L²/8 equals span moment plus
	''' support moment, so the total load is 8·(s + m2)/L. With the example values from Wc, 8 ×
	''' 31.93 / 6 ≈ 42.6 kN.
	''' </summary>
	Private Function Wc_Internal(ByVal span_mm As Double, ByVal span_m As Double, ByVal gauge_mm As Double, ByVal my As Double, ByVal m2 As Double) As Double

		Dim s As Double = my / 1000 * (1.06 - 0.25 * _sectionDepth_mm * _flangeWidth_mm / (span_mm * gauge_mm))

		Return 8 * ((s + m2) / span_m)

	End Function

	''' <summary>
	''' Same least-load form as Wc, with k (built from depth and gauge) as the support moment
	''' and the unreduced my/1000 as the span moment; only the smaller root is taken. Example:
	''' depth 200 and gauge 1.56 give k = 18 + 14.04 − 20 = 12.04, and with my 19500 and a 6 m
	''' span the result is about 33.5 kN. k must be non-zero because ma divides by it.
	''' </summary>
	Private Function Wcs_Downward(ByVal span_m As Double, ByVal gauge_mm As Double, ByVal my As Double) As Double

		Dim k As Double
		Dim ma As Double
		Dim r As Double
		Dim x As Double

		k = 0.09 * _sectionDepth_mm + 9 * gauge_mm - 20
		x = my / 1000
		r = CSng(Math.Sqrt((k + x) ^ 2 - k * (k + x)))
		ma = (((k + x - r) * span_m) / k)

		Wcs_Downward = 2 * (x * span_m + k * (span_m - ma)) / (ma * (span_m - ma))

	End Function

	''' <summary>
	''' Uplift variant: the span moment is first cut by 0.86 − 0.2·flange·depth/(span_mm·gauge),
	''' then the same least-load solution follows. For the example section at 6 m the multiplier
	''' is 0.86 − 0.299 ≈ 0.561.
	''' </summary>
	Private Function Wcs_Upward(ByVal span_mm As Double, ByVal span_m As Double, ByVal gauge_mm As Double, ByVal my As Double) As Double

		Dim k As Double
		Dim ma As Double
		Dim r As Double
		Dim x As Double

		k = 0.09 * _sectionDepth_mm + 9 * gauge_mm - 20
		x = my / 1000
		x *= 0.86 - 0.2 * (_flangeWidth_mm * _sectionDepth_mm) / (span_mm * gauge_mm)
		r = CSng(Math.Sqrt((k + x) ^ 2 - k * (k + x)))
		ma = (((k + x - r) * span_m) / k)

		Wcs_Upward = 2 * (x * span_m + k * (span_m - ma)) / (ma * (span_m - ma))

	End Function

	''' <summary>
	''' Midspan deflection of a simple span from 5·W·L³/(384·E·I), where W is the total line
	''' load, equivalent to the 5·w·L⁴ form. addTotalWeight True adds self weight for downward
	''' load; False subtracts it for uplift, where self weight opposes the load.
	''' </summary>
	Public Function SingleSpan_Deflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal addTotalWeight As Boolean) As Double

		Dim line As Double
		Dim totalWeight_kNm As Double

		line = unfactoredLoads_kNm2 * span_m * centres_m
		totalWeight_kNm = _totalWeight_kgm * span_m
		If addTotalWeight = True Then
			line += totalWeight_kNm
		Else : line -= totalWeight_kNm
		End If

		' The 5/384 coefficient applies to uniform load on a single simple span;
		' DoubleSpanEqual uses 1/185 for two equal continuous spans.
		Return 5 * line * 1000 * span_m ^ 3 / (384 * _youngsModulus_E_kNcm2 * _sectionInertia_Ixx_cm4)

	End Function

	''' <summary>
	''' Two equal continuous spans: maximum deflection is taken as W·L³/(185·E·I), with the same
	''' self weight handling as SingleSpan_Deflection_mm.
	''' </summary>
	Public Function DoubleSpanEqual_Deflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal addTotalWeight As Boolean) As Double

		Dim line As Double
		Dim totalWeight_kNm As Double

		line = unfactoredLoads_kNm2 * span_m * centres_m
		totalWeight_kNm = _totalWeight_kgm * span_m
		If addTotalWeight = True Then
			line += totalWeight_kNm
		Else : line -= totalWeight_kNm
		End If

		Return line * 1000 * span_m ^ 3 / (185 * _youngsModulus_E_kNcm2 * _sectionInertia_Ixx_cm4)

	End Function

	''' <summary>
	''' Unequal double span. The end reaction of the selected span comes from the interior
	''' support moment w·(L1³ + L2³)/(8·(L1 + L2)); MaximumDeflectionPoint then finds where the
	''' slope is zero, and the deflection is evaluated there. Here w is a load per metre, so
	''' self weight is added per metre without multiplying by span. The absolute value is
	''' returned, so downward and uplift results are both positive.
	''' </summary>
	Public Function DoubleSpanUnequal_Deflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal selectedSpan_mm As Double, ByVal selectedSpan_m As Double, ByVal otherSpan_mm As Double, ByVal otherSpan_m As Double, ByVal centres_mm As Double, ByVal centres_m As Double, ByVal addTotalWeight As Boolean) As Double

		Dim w, r As Double
		Dim mmd As Double

		w = unfactoredLoads_kNm2 * centres_m
		If addTotalWeight = True Then
			w += _totalWeight_kgm
		Else : w -= _totalWeight_kgm
		End If
		' r = (w·L1²/2 − M)/L1, with M the interior moment. For example, w 10, L1 6 and L2 4
		' give M = 10 × 280/80 = 35 and r = (180 − 35)/6 ≈ 24.2.
		r = 1 / selectedSpan_m * ((w * selectedSpan_m ^ 2) / 2 - ((w * selectedSpan_m ^ 3) + (w * otherSpan_m ^ 3)) / (8 * (selectedSpan_m + otherSpan_m)))
		mmd = MaximumDeflectionPoint(w, r, selectedSpan_m)

		' Deflection at x is (r·x³/6 − w·x⁴/24 + L²·(w·L − 4r)·x/24) divided by E·I, with E
		' scaled ×100, Ixx ×10000 and the result ×10⁹.
		Dim l As Double = Math.Abs(1 / (_youngsModulus_E_kNcm2 * 100 * (_sectionInertia_Ixx_cm4 * 10000)) * ((r * (mmd ^ 3)) / 6 - (w * (mmd ^ 4)) / 24 + (selectedSpan_m ^ 2) / 24 * (w * selectedSpan_m - 4 * r) * mmd) * 1000000000)
		Return l

	End Function

	''' <summary>
	''' Newton iteration on the zero-slope condition 4w·x³ − 12r·x² + 4r·L² − w·L³ = 0, whose
	''' derivative 12w·x² − 24r·x forms the denominator. It starts at midspan and stops when a
	''' step changes x by less than 0.00001.
	''' </summary>
	Private Function MaximumDeflectionPoint(ByVal w As Double, ByVal r As Double, ByVal span_m As Double) As Double

		Dim k As Double
		Dim j As Double
		Dim a As Double
		Dim b As Double
		Dim c As Double
		Dim e As Double

		k = 4 * w
		j = 12 * w
		a = 12 * r
		b = 24 * r
		c = (4 * r) * (span_m ^ 2)
		e = w * (span_m ^ 3)

		Dim f1 As Double
		Dim f2 As Double = span_m / 2
		Dim f3 As Double = f2 ^ 2

		Do
			f1 = f2 - ((k * f2 ^ 3) - (a * f3) + c - e) / ((j * f3) - (b * f2))
			If Math.Abs(f1 - f2) < 0.00001 Then Exit Do
			f2 = f1
			f3 = f2 ^ 2
		Loop

		Return f1

	End Function

	''' <summary>
	''' End-span deflection in a continuous run. It reads only the two sections passed in, never
	''' this instance's fields, so it can be called on any section. Steps: GetMb gives the
	''' interior support moment, the end reaction is R1 = W/2 − Mb/L, GetM finds the zero-slope
	''' position, and GetDe gives the deflection there using the external section's E and Ixx.
	''' </summary>
	Public Function ContinuousExternal_DownwardDeflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection) As Double

		Dim w As Double
		Dim wd1 As Double
		Dim wd2 As Double
		Dim wd As Double
		Dim wd_iw As Double
		Dim mb As Double
		Dim R1 As Double
		Dim M As Double
		Dim de As Double

		w = unfactoredLoads_kNm2 * span_m * centres_m
		wd1 = externalMultibeamSection.TotalWeight_kgm * span_m
		' The external span carries the applied load plus the external section's weight, and
		' the internal span the internal section's weight, so GetMb sees two different loads
		' when the sections differ.
		wd_iw = w + wd1
		wd2 = internalMultibeamSection.TotalWeight_kgm * span_m
		wd = w + wd2
		mb = GetMb(wd_iw, wd, span_m, externalMultibeamSection.SectionInertia_Ixx_cm4, internalMultibeamSection.SectionInertia_Ixx_cm4)
		R1 = wd_iw / 2 - mb / span_m
		M = GetM(R1, wd_iw, span_m)
		de = GetDe(R1, M, wd_iw, span_m, externalMultibeamSection.YoungsModulus_E_kNcm2, externalMultibeamSection.SectionInertia_Ixx_cm4)

		Return de

	End Function

	''' <summary>
	''' Uplift counterpart: self weight is subtracted from each span's load because it opposes
	''' uplift; the steps are otherwise identical.
	''' </summary>
	Public Function ContinuousExternal_UpwardDeflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection) As Double

		Dim w As Double
		Dim wu1 As Double
		Dim wu2 As Double
		Dim wu As Double
		Dim wu_iw As Double
		Dim mb As Double
		Dim R1 As Double
		Dim M As Double
		Dim de As Double

		w = unfactoredLoads_kNm2 * span_m * centres_m
		wu1 = externalMultibeamSection.TotalWeight_kgm * span_m
		wu_iw = w - wu1
		wu2 = internalMultibeamSection.TotalWeight_kgm * span_m
		wu = w - wu2
		mb = GetMb(wu_iw, wu, span_m, externalMultibeamSection.SectionInertia_Ixx_cm4, internalMultibeamSection.SectionInertia_Ixx_cm4)
		R1 = wu_iw / 2 - mb / span_m
		M = GetM(R1, wu_iw, span_m)
		de = GetDe(R1, M, wu_iw, span_m, externalMultibeamSection.YoungsModulus_E_kNcm2, externalMultibeamSection.SectionInertia_Ixx_cm4)

		Return de

	End Function

	''' <summary>
	''' Interior support moment next to the end span, from loads sinUe and SinUi, span SinL and
	''' inertias sinIe and SinIi. fdash is linear in f2 with constant slope f4, so the first
	''' Newton step lands on the root and the second pass only confirms it. With equal loads W
	''' and equal inertias the root is 2·W·L/19 ≈ 0.105·W·L.
	''' </summary>
	Public Function GetMb(ByVal sinUe As Double, ByVal SinUi As Double, ByVal SinL As Double, ByVal sinIe As Double, ByVal sinIi As Double) As Double

		Dim f2 As Double
		Dim f3 As Double
		Dim fdash As Double
		Dim f4 As Double

		f2 = (sinUe * SinL * 1000000) / 8
		Do
			fdash = ((sinUe * SinL / 4) + (SinUi * SinL * sinIe / (4 * sinIi)) - (sinUe * SinL) + (8 * f2) - (3 * sinUe * SinL * sinIe / (2 * sinIi)) + (12 * f2 * sinIe / sinIi) - f2)
			f4 = (12 * sinIe / sinIi) + 7
			f3 = f2 - (fdash / f4)
			If Math.Abs(f3 - f2) < 0.00001 Then Exit Do
			f2 = f3
		Loop

		GetMb = f3

	End Function

	''' <summary>
	''' Newton search from midspan for the zero-slope point of an end span with end reaction
	''' sinR and total uniform load sinUe. ydash is the slope expression and ycap its derivative
	''' in y; the result is a position in metres, not a moment.
	''' </summary>
	Public Function GetM(ByVal sinR As Double, ByVal sinUe As Double, ByVal sinL As Double) As Double

		Dim y As Double
		Dim ynew As Double
		Dim ydash As Double
		Dim ycap As Double

		y = sinL / 2
		Do
			ydash = (sinR * y ^ 2 / 2) - (sinUe * y ^ 3 / (6 * sinL)) - (sinR * sinL ^ 2 / 6) + (sinUe * sinL ^ 2 / 24)
			ycap = (sinR * y) - (sinUe * y ^ 2 / (2 * sinL))
			ynew = y - (ydash / ycap)
			If Math.Abs(ynew - y) < 0.00001 Then Exit Do
			y = ynew
		Loop

		GetM = ynew

	End Function

	''' <summary>
	''' Deflection at position sinMD: R·x³/6 − W·x⁴/(24L) − R·L²·x/6 + W·L²·x/24, divided by
	''' E·I. The negative scale factor turns sag into a positive value. With R = W/2 at midspan
	''' this reduces to 5·W·L³/(384·E·I).
	''' </summary>
	Public Function GetDe(ByVal sinRd As Double, ByVal sinMD As Double, ByVal sinDue As Double, ByVal sinL As Double, ByVal SinExtYs As Double, ByVal SinExtIxx As Double) As Double

		Dim f3 As Double
		f3 = (sinRd * sinMD ^ 3) / 6 - (sinDue * sinMD ^ 4) / (24 * sinL)
		f3 = f3 - (sinRd * sinL ^ 2 * sinMD) / 6 + (sinDue * sinL ^ 2 * (sinMD / 24))
		f3 = f3 * (-1000000000000 / (SinExtYs * 1000 * (SinExtIxx * 1000000)))

		GetDe = f3

	End Function

	''' <summary>
	''' Interior-span deflection. GetMc gives the support moment and getDi the midspan
	''' deflection of the internal section under its own span load. Like the external version,
	''' it uses only the sections passed in.
	''' </summary>
	Public Function ContinuousInternal_DownwardDeflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection) As Double

		Dim w As Double
		Dim wd1 As Double
		Dim wd2 As Double
		Dim wd As Double
		Dim wd_iw As Double
		Dim mc As Double
		Dim di As Double

		w = unfactoredLoads_kNm2 * span_m * centres_m
		wd1 = externalMultibeamSection.TotalWeight_kgm * span_m
		wd_iw = w + wd1
		wd2 = internalMultibeamSection.TotalWeight_kgm * span_m
		wd = w + wd2
		mc = GetMc(wd_iw, wd, span_m, externalMultibeamSection.SectionInertia_Ixx_cm4, internalMultibeamSection.SectionInertia_Ixx_cm4)
		di = getDi(wd, span_m, internalMultibeamSection.YoungsModulus_E_kNcm2, internalMultibeamSection.SectionInertia_Ixx_cm4, mc)

		Return di

	End Function

	Public Function ContinuousInternal_UpwardDeflection_mm(ByVal unfactoredLoads_kNm2 As Double, ByVal span_m As Double, ByVal centres_m As Double, ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection) As Double

		Dim w As Double
		Dim wu1 As Double
		Dim wu2 As Double
		Dim wu As Double
		Dim wu_iw As Double
		Dim mc As Double
		Dim di As Double

		w = unfactoredLoads_kNm2 * span_m * centres_m
		wu1 = externalMultibeamSection.TotalWeight_kgm * span_m
		wu_iw = w - wu1
		wu2 = internalMultibeamSection.TotalWeight_kgm * span_m
		wu = w - wu2
		mc = GetMc(wu_iw, wu, span_m, externalMultibeamSection.SectionInertia_Ixx_cm4, internalMultibeamSection.SectionInertia_Ixx_cm4)
		di = getDi(wu, span_m, internalMultibeamSection.YoungsModulus_E_kNcm2, internalMultibeamSection.SectionInertia_Ixx_cm4, mc)

		Return di

	End Function

	''' <summary>
	''' Interior support moment for an internal span. As in GetMb, the residual is linear in f2,
	''' so one Newton step reaches the root. Equal loads and inertias give 1.5·W·L/19 ≈
	''' 0.079·W·L.
	''' </summary>
	Public Function GetMc(ByVal sinUe As Double, ByVal sinUi As Double, ByVal sinL As Double, ByVal sinIe As Double, ByVal sinIi As Double) As Double

		'Use Newton_Raphson Method Find Mc Value
		Dim f2 As Double
		Dim f3 As Double
		Dim fdash As Double
		Dim fcap As Double

		f2 = (sinUe * sinL * 1000000) / 8
		Do
			fdash = ((sinUe * sinL / 2) - (sinUe * sinL) - (sinUi * sinL * (sinIe / sinIi)) + (8 * f2) + (12 * f2 * (sinIe / sinIi)) - f2)
			fcap = ((12 * sinIe / sinIi) + 7)
			f3 = f2 - fdash / fcap
			If Math.Abs(f3 - f2) < 0.00001 Then Exit Do
			f2 = f3
		Loop

		GetMc = f3

	End Function

	''' <summary>
	''' Midspan deflection of a uniformly loaded span with equal hogging moments at both ends:
	''' 5·W·L³/(384·E·I) minus M·L²/(8·E·I). E and Ixx are rescaled in the parameters, which are
	''' ByVal, so the callers' values are unchanged.
	''' </summary>
	Public Function getDi(ByVal sinUi As Double, ByVal sinL As Double, ByVal sinIntYs As Double, ByVal sinIntIxx As Double, ByVal sinMc As Double) As Double

		Dim f3 As Double

		sinIntYs = sinIntYs * 100000
		sinIntIxx = sinIntIxx * 10000
		f3 = (5 * sinUi * 1000 * (sinL * 1000) ^ 3) / (384 * sinIntYs * sinIntIxx)
		f3 = f3 - (sinMc * 1000000 * (sinL * 1000) ^ 2) / (8 * sinIntYs * sinIntIxx)

		getDi = f3

	End Function

	''' <summary>
	''' Break-point span in metres, from the restraint count and depth band. With 0 restraints
	''' it is 6.1 for depths above 205 and 7 otherwise, for spans up to 7.5 m. With 1 restraint
	''' it is 8.2, or 7 for depths above 205 at spans of 7 m or less, for spans up to 9.1 m.
	''' With 2 restraints it is 9.1, for spans up to 9.1 m. Longer spans give −1, and any other
	''' count matches no Case and returns 0.
	''' </summary>
	Public Function BreakPointSpan_LB_m(ByVal numberOfRestraints As Integer, ByVal span_m As Double) As Double

		Select Case numberOfRestraints
			Case 0
				If _sectionDepth_mm > 205 Then
					If span_m <= 7.5 Then
						BreakPointSpan_LB_m = 6.1
					Else
						'ERROR: Not applicable for this span range
						BreakPointSpan_LB_m = -1
					End If
				Else
					If span_m <= 7.5 Then
						BreakPointSpan_LB_m = 7
					Else
						'ERROR: Not applicable for this span range
						BreakPointSpan_LB_m = -1
					End If
				End If
			Case 1
				If _sectionDepth_mm > 205 Then
					If span_m <= 9.1 Then
						If span_m > 7 Then
							BreakPointSpan_LB_m = 8.2
						Else
							BreakPointSpan_LB_m = 7
						End If
					Else
						'ERROR: Not applicable for this span range
						BreakPointSpan_LB_m = -1
					End If
				Else
					If span_m <= 9.1 Then
						BreakPointSpan_LB_m = 8.2
					Else
						'ERROR: Not applicable for this span range
						BreakPointSpan_LB_m = -1
					End If
				End If
			Case 2
				If span_m <= 9.1 Then
					BreakPointSpan_LB_m = 9.1
				Else
					'ERROR: Not applicable for this span range
					BreakPointSpan_LB_m = -1
				End If
		End Select

	End Function

	''' <summary>
	''' Ratio, capped at 1, between the uplift pressure the section resists at the actual span
	''' and a reference pressure at the break-point span, both at the table's specific centres.
	''' The upward capacity methods multiply their downward capacity by it. It needs _parent to
	''' reach the table. Whatever BreakPointSpan_LB_m returns, including −1 or 0, goes unchanged
	''' into the lookup and the divisions.
	''' </summary>
	Public Function UpliftCapacityRatio(ByVal numberOfRestraints As Integer, ByVal span_m As Double, ByVal considerSleeves As Boolean) As Double

		Dim windUpliftModificationFactor As WindUpliftModificationFactor
		Dim specificCentres_m As Double
		Dim sectionModificationFactor As Double
		Dim breakPoint_Lb_m As Double

		Dim l, l_mm As Double
		Dim sectionDepth_mm As Single
		Dim gauge_mm As Single
		Dim ys_Nmm2 As Single
		Dim iz_cm4 As Single
		Dim bh_mm As Single
		Dim A_mm2 As Single
		Dim E_kNmm2 As Single
		Dim r_mm As Single
		Dim W As Single
		Dim Fl As Single

		Dim gama_f As Single
		Dim dcc As Single
		Dim dp As Single

		Dim aa As Double
		Dim bb As Single
		Dim ca As Double
		Dim cb As Double
		Dim dca As Double
		Dim Wcs_kN As Double
		Dim Wc_kN As Double
		Dim uplift_capacity_kNm2 As Double
		Dim T4 As Double
		Dim gr_actual62_1 As Single
		Dim sectionProperty_Slot_Optimum As Double
		Dim Vara As Single
		Dim Vaga As Double
		Dim Vba As Double
		Dim Vcura As Double
		Dim Fa As Double
		Dim Fb As Double
		Dim FC1 As Double
		Dim Va As Double
		Dim Vb As Double
		Dim wup_act_kNm2 As Double

		Dim sleeveK As Double
		Dim sleeveX As Double
		Dim sleeveMa As Double
		Dim sleeveCapacity_kN As Double
		Dim sleeveCapacity_kNm2 As Double
		Dim governingCapacity_kNm2 As Double

		breakPoint_Lb_m = BreakPointSpan_LB_m(numberOfRestraints, span_m)
		' Lookup keyed by restraint count, section reference and break-point span, through the
		' owner chain. Only the specific centres and the section modification factor are taken
		' from the result.
		windUpliftModificationFactor = CType(CType(Me._parent, MultibeamSections).Parent, Sections).WindUpliftModificationFactors(numberOfRestraints, _sectionReference, breakPoint_Lb_m)
		specificCentres_m = windUpliftModificationFactor.SpecificCentresRequirement_m
		sectionModificationFactor = windUpliftModificationFactor.SectionModification_factor
		windUpliftModificationFactor = Nothing

		l = span_m
		sectionDepth_mm = _sectionDepth_mm
		gauge_mm = _coreGaugeThickness_mm
		ys_Nmm2 = _yieldStress_Y_Nmm2
		' iz_cm4 takes the horizontal cladding section modulus, and both the section capacity
		' and the buckling comparison below use it.
		iz_cm4 = _horizontalCladdingSectionModulus_Zxx_cm3
		bh_mm = _flangeWidth_mm
		A_mm2 = _area_A_mm2
		E_kNmm2 = _youngsModulus_E_kNmm2
		r_mm = _radiusOfGyration_Ryy_mm
		W = _selfWeight_W_kgm

		' Fl scales only the sleeve capacity. The effective length that follows is span over
		' (restraints + 1), times the table factor, in mm; 6 m with one restraint and factor 1
		' gives 3000 mm.
		Fl = _uplift_SleeveFactor

		'le
		l_mm = l / (numberOfRestraints + 1) * sectionModificationFactor * 1000

		'compression flange unstiffened width
		gama_f = sectionDepth_mm - 51
		' dp is the larger of depth − 51 and 0.75·depth + 12.75. Depth 200 gives 149 against
		' 162.75, so dp is 162.75.
		dcc = 0.75 * sectionDepth_mm + 12.75
		dp = Math.Max(gama_f, dcc)

		'Curvature buckling stress
		aa = (1.13 - 0.0019 * (dp / gauge_mm) * ((ys_Nmm2 / 280) ^ (1 / 2))) * ys_Nmm2
		' aa, set just above, is yield stress reduced by dp/gauge scaled by √(Y/280); (1/2) is
		' 0.5 because VB's / always divides in floating point. Example: dp 162.75, gauge 1.56
		' and Y 390 give about 350, below 390, so ca ≈ 350 and the section capacity is ca × iz
		' / 1000.
		bb = ys_Nmm2
		ca = Math.Min(aa, bb)

		'maximum allowable wind uplift based bending capacity section capacity is calculated using horizontal cladding section modulus
		Wcs_kN = ca * iz_cm4 / 1000

		' Strength reduction at the break-point span. For example, depth 200, flange 70, Lb 7
		' and gauge 1.56 give 1 − 3500/10920 ≈ 0.68.
		cb = 1 - 0.25 * sectionDepth_mm * bh_mm / (breakPoint_Lb_m * 1000 * gauge_mm)  'LB from table
		dca = Wcs_kN * cb
		' Wc_kN is Wcs_kN × (1 + 0.5·cb), e.g. 1.34 × Wcs_kN for cb 0.68.
		Wc_kN = Wcs_kN + dca * 0.5

		' Total load 8·M/L at the break-point span.
		uplift_capacity_kNm2 = Wc_kN * 8 / breakPoint_Lb_m

		' T4 is the reference pressure at the break-point span and the table's specific
		' centres; it is the denominator of the returned ratio.
		T4 = uplift_capacity_kNm2 / (breakPoint_Lb_m * specificCentres_m)
		' The fixed factor 1.75 appears both in the elastic buckling term and in the
		' slenderness threshold 40 × 1.75 = 70.
		gr_actual62_1 = 1.75

		' Elastic buckling moment from area, E, depth and slenderness l/r, scaled by 1.75 and
		' by √(1 + 0.05·(l/r · t/D)²), then divided by 1000 on the next line.
		sectionProperty_Slot_Optimum = (Math.PI ^ 2 * A_mm2 * E_kNmm2 * sectionDepth_mm) / (2 * (l_mm / r_mm) ^ 2) * gr_actual62_1 * (1 + 0.05 * (l_mm / r_mm * (gauge_mm / sectionDepth_mm)) ^ 2) ^ (1 / 2)
		sectionProperty_Slot_Optimum = sectionProperty_Slot_Optimum / 1000

		' Vara is the yield moment from the same modulus.
		Vara = ys_Nmm2 * (iz_cm4 / 1000)
		' The imperfection term grows by 0.002 per unit of slenderness above 70 and is 0 at or
		' below 70.
		If (l_mm / r_mm > 40 * gr_actual62_1) Then
			Vaga = 0.002 * (l_mm / r_mm - 40 * gr_actual62_1)
		Else
			Vaga = 0
		End If

		' Vba is half the sum of the yield moment and (1 + Vaga) × the buckling moment.
		Vba = (Vara + (1 + Vaga) * sectionProperty_Slot_Optimum) * 1 / 2
		' Smaller root of the interaction quadratic: this product-over-sum form equals Vba −
		' √(Vba² − Ms·My). Vba² ≥ Ms·My whenever both moments are non-negative, because their
		' mean is at least their geometric mean, so the root stays real.
		Vcura = sectionProperty_Slot_Optimum * Vara / (Vba + Math.Sqrt(Vba ^ 2 - sectionProperty_Slot_Optimum * Vara))
		Fa = Wcs_kN
		Fb = Vcura
		' The buckling resistance is capped at the section capacity.
		FC1 = Math.Min(Fa, Fb)

		' Same cb form as before, now at the actual span instead of the break-point span; the
		' resulting strength term is added to FC1.
		cb = 1 - 0.25 * sectionDepth_mm * bh_mm / (l * 1000 * gauge_mm)
		dca = Wcs_kN * cb
		Va = FC1 + dca * 0.5
		Vb = Va * 8 / l
		' Actual-span pressure at the same specific centres as T4, so the ratio compares like
		' with like.
		wup_act_kNm2 = Vb / (l * specificCentres_m)

		' Sleeve check: the least-load form of Wcs_Downward with the buckling-limited FC1 as
		' the span moment. The result is scaled by Fl and unfactored self weight (W × 0.00981
		' × span) is added.
		If considerSleeves Then
			sleeveK = 0.09 * sectionDepth_mm + 9 * gauge_mm - 20
			sleeveX = FC1
			sleeveMa = (sleeveK + sleeveX - Math.Sqrt((sleeveK + sleeveX) ^ 2 - sleeveK * (sleeveK + sleeveX))) / sleeveK * l
			sleeveCapacity_kN = 2 * (sleeveX * l + sleeveK * (l - sleeveMa)) / (sleeveMa * (l - sleeveMa))
			sleeveCapacity_kN = sleeveCapacity_kN * Fl + W * 0.00981 * l
		End If
		If considerSleeves Then
			sleeveCapacity_kNm2 = sleeveCapacity_kN / (l * specificCentres_m)
		End If
		' When sleeves are considered the lesser pressure governs; otherwise only the span
		' check counts.
		If considerSleeves Then
			If wup_act_kNm2 < sleeveCapacity_kNm2 Then
				governingCapacity_kNm2 = wup_act_kNm2
			Else
				governingCapacity_kNm2 = sleeveCapacity_kNm2
			End If
		Else
			governingCapacity_kNm2 = wup_act_kNm2
		End If

		' Division by T4, then the cap at 1, so the table route can lower the downward
		' capacity but never raise it. For example, a governing 1.8 kN/m² against T4 of 2.4
		' gives 0.75.
		UpliftCapacityRatio = governingCapacity_kNm2 / T4

		If (UpliftCapacityRatio > 1) Then
			UpliftCapacityRatio = 1
		End If

	End Function

	''' <summary>
	''' True only for spans up to 9.1 m, pitches from 3 to 18 degrees inclusive, and a section
	''' the table supports. The table lookup through _parent runs only after the span and pitch
	''' tests pass.
	''' </summary>
	Public Function WindUpliftModificationFactorApplicable(ByVal span_m As Double, ByVal roofPitch_degrees As Double) As Boolean

		If (span_m <= 9.1) AndAlso (roofPitch_degrees >= 3 And roofPitch_degrees <= 18) Then
			If CType(CType(Me._parent, MultibeamSections).Parent, Sections).WindUpliftModificationFactors.SectionSupported(_sectionReference) Then
				WindUpliftModificationFactorApplicable = True
				Exit Function
			End If
		End If

		WindUpliftModificationFactorApplicable = False

	End Function

	''' <summary>
	''' First warning line: empty with no restraints, otherwise decided by depth band. Centres
	''' above 2.5 m, or 2.0 m for depths of 205 or less, give the consult message; otherwise
	''' pitch and span choose between restraints continuous over the bay and restraints needed
	''' only in uplift areas. Example: depth 180, one restraint, centres 1.8, pitch 8 and span
	''' 6.5 give the uplift-areas message, since 6.5 does not exceed 7.
	''' </summary>
	Public Function WarningMessage1(ByVal numberOfRestraints As Integer, ByVal span_m As Double, ByVal centres_m As Double, ByVal roofPitch_degrees As Double) As String

		If numberOfRestraints = 0 Then
			WarningMessage1 = ""
		ElseIf _sectionDepth_mm > 265 Then
			If centres_m > 2.5 Then
				WarningMessage1 = "Centres exceed 2.5 metres consult Solrorel Technical Services."
			Else
				WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
			End If
		ElseIf _sectionDepth_mm > 205 Then
			If centres_m > 2.5 Then
				WarningMessage1 = "Centres exceed 2.5 metres consult Solrorel Technical Services."
			ElseIf roofPitch_degrees > 10 Then
				WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
			ElseIf roofPitch_degrees > 2 Then
				If span_m > 6.1 Then
					WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
				Else
					WarningMessage1 = "Anti Sag Requirements shown are only required in areas of design wind uplift."
				End If
			Else
				WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
			End If
		Else
			If centres_m > 2.0 Then
				WarningMessage1 = "Centres exceed 2.0 metres consult Solrorel Technical Services."
			ElseIf roofPitch_degrees > 15 Then
				WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
			ElseIf roofPitch_degrees > 10 Then
				If span_m > 6.1 Then
					WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
				Else
					WarningMessage1 = "Anti Sag Requirements shown are only required in areas of design wind uplift."
				End If
			ElseIf roofPitch_degrees > 2 Then
				If span_m > 7 Then
					WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
				Else
					WarningMessage1 = "Anti Sag Requirements shown are only required in areas of design wind uplift."
				End If
			Else
				WarningMessage1 = "Anti Sag Requirements shown are to be continuous over the entire bay."
			End If
		End If

	End Function

	''' <summary>
	''' Second warning line. Strings starting with "ERROR:" mark combinations outside the table,
	''' and an empty string means no warning. For depths above 265 the result depends on span
	''' band, restraint count and a pitch above 2 up to 18; spans of 6.099 m or less are covered
	''' only when unequalSpanB is True, and then only for one restraint. Shallower sections
	''' branch on restraint count, then pitch, then span. Example: depth 180, no restraints,
	''' pitch 12 and span 6.5 give the start of the "Care and attention…" sentence.
	''' </summary>
	Public Function WarningMessage2(ByVal numberOfRestraints As Integer, ByVal span_m As Double, ByVal roofPitch_degrees As Double, ByVal unequalSpanB As Boolean) As String

		If _sectionDepth_mm > 265 Then
			If span_m > 9.1 Then
				WarningMessage2 = "ERROR: Existing results screen should be shown"
				Exit Function
			ElseIf span_m > 8.2 Then
				If roofPitch_degrees > 18 Then
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case 2 : WarningMessage2 = ""
						Case Else : WarningMessage2 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				End If
			ElseIf span_m > 6.099 Then
				' This band begins just under 6.1, so a span of exactly 6.1 lands here.
				If roofPitch_degrees > 18 Then
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage2 = ""
						Case 2 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case Else : WarningMessage2 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				End If
			ElseIf unequalSpanB Then
				If roofPitch_degrees > 18 Then
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage2 = ""
						Case 2 : WarningMessage2 = "ERROR: Restraint option unavailable"
						Case Else : WarningMessage2 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage2 = "ERROR: Existing results screen should be shown"
				End If
			Else : WarningMessage2 = "ERROR: Not applicable for this span range"
			End If
		Else
			Select Case numberOfRestraints
				Case 0
					If _sectionDepth_mm > 205 Then
						If roofPitch_degrees > 18 Then
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						ElseIf roofPitch_degrees > 10 Then
							If span_m > 9.1 Then
								WarningMessage2 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage2 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							Else
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							End If
						ElseIf roofPitch_degrees > 2 Then
							If span_m > 9.1 Then
								WarningMessage2 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage2 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							Else
								WarningMessage2 = ""
							End If
						Else
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						End If
					Else
						If roofPitch_degrees > 18 Then
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						ElseIf roofPitch_degrees > 15 Then
							If span_m > 9.1 Then
								WarningMessage2 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage2 = "ERROR: Restraint option unavailable"
							Else
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							End If
						ElseIf roofPitch_degrees > 10 Then
							If span_m > 9.1 Then
								WarningMessage2 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage2 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							Else
								WarningMessage2 = ""
							End If
						ElseIf roofPitch_degrees > 2 Then
							If span_m > 9.1 Then
								WarningMessage2 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage2 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 7 Then
								WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
							Else
								WarningMessage2 = ""
							End If
						Else
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						End If
					End If
				Case 1
					If roofPitch_degrees > 18 Then
						WarningMessage2 = "ERROR: Existing results screen should be shown"
					ElseIf roofPitch_degrees > 2 Then
						If span_m > 9.1 Then
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						ElseIf span_m > 8.2 Then
							WarningMessage2 = "Care and attention must be taken when fixing purlins and cladding to"
						Else
							WarningMessage2 = ""
						End If
					Else
						WarningMessage2 = "ERROR: Existing results screen should be shown"
					End If
				Case 2
					If roofPitch_degrees > 18 Then
						WarningMessage2 = "ERROR: Existing results screen should be shown"
					ElseIf roofPitch_degrees > 2 Then
						If span_m > 9.1 Then
							WarningMessage2 = "ERROR: Existing results screen should be shown"
						Else
							WarningMessage2 = ""
						End If
					Else
						WarningMessage2 = "ERROR: Existing results screen should be shown"
					End If
				Case Else
					WarningMessage2 = "ERROR: Unsupported number of restraints"
			End Select
		End If

	End Function

	''' <summary>
	''' Mirrors WarningMessage2 branch for branch. Where that method returns the start of the
	''' fixing sentence, this returns its end, and the ERROR and empty results match. Any change
	''' to one decision table needs the same change in the other, or the two halves will not
	''' appear together.
	''' </summary>
	Public Function WarningMessage3(ByVal numberOfRestraints As Integer, ByVal span_m As Double, ByVal roofPitch_degrees As Double, ByVal unequalSpanB As Boolean) As String

		If _sectionDepth_mm > 265 Then
			If span_m > 9.1 Then
				WarningMessage3 = "ERROR: Existing results screen should be shown"
				Exit Function
			ElseIf span_m > 8.2 Then
				If roofPitch_degrees > 18 Then
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case 2 : WarningMessage3 = ""
						Case Else : WarningMessage3 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				End If
			ElseIf span_m > 6.099 Then
				If roofPitch_degrees > 18 Then
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage3 = ""
						Case 2 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case Else : WarningMessage3 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				End If
			ElseIf unequalSpanB Then
				If roofPitch_degrees > 18 Then
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				ElseIf roofPitch_degrees > 2 Then
					Select Case numberOfRestraints
						Case 0 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case 1 : WarningMessage3 = ""
						Case 2 : WarningMessage3 = "ERROR: Restraint option unavailable"
						Case Else : WarningMessage3 = "ERROR: Unsupported number of restraints"
					End Select
				Else
					WarningMessage3 = "ERROR: Existing results screen should be shown"
				End If
			Else : WarningMessage3 = "ERROR: Not applicable for this span range"
			End If
		Else
			Select Case numberOfRestraints
				Case 0
					If _sectionDepth_mm > 205 Then
						If roofPitch_degrees > 18 Then
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						ElseIf roofPitch_degrees > 10 Then
							If span_m > 9.1 Then
								WarningMessage3 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage3 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							Else
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							End If
						ElseIf roofPitch_degrees > 2 Then
							If span_m > 9.1 Then
								WarningMessage3 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage3 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							Else
								WarningMessage3 = ""
							End If
						Else
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						End If
					Else
						If roofPitch_degrees > 18 Then
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						ElseIf roofPitch_degrees > 15 Then
							If span_m > 9.1 Then
								WarningMessage3 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage3 = "ERROR: Restraint option unavailable"
							Else
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							End If
						ElseIf roofPitch_degrees > 10 Then
							If span_m > 9.1 Then
								WarningMessage3 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage3 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 6.1 Then
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							Else
								WarningMessage3 = ""
							End If
						ElseIf roofPitch_degrees > 2 Then
							If span_m > 9.1 Then
								WarningMessage3 = "ERROR: Existing results screen should be shown"
							ElseIf span_m > 7.5 Then
								WarningMessage3 = "ERROR: Restraint option unavailable"
							ElseIf span_m > 7 Then
								WarningMessage3 = "ensure straightness, this may include temporary propping"
							Else
								WarningMessage3 = ""
							End If
						Else
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						End If
					End If
				Case 1
					If roofPitch_degrees > 18 Then
						WarningMessage3 = "ERROR: Existing results screen should be shown"
					ElseIf roofPitch_degrees > 2 Then
						If span_m > 9.1 Then
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						ElseIf span_m > 8.2 Then
							WarningMessage3 = "ensure straightness, this may include temporary propping"
						Else
							WarningMessage3 = ""
						End If
					Else
						WarningMessage3 = "ERROR: Existing results screen should be shown"
					End If
				Case 2
					If roofPitch_degrees > 18 Then
						WarningMessage3 = "ERROR: Existing results screen should be shown"
					ElseIf roofPitch_degrees > 2 Then
						If span_m > 9.1 Then
							WarningMessage3 = "ERROR: Existing results screen should be shown"
						Else
							WarningMessage3 = ""
						End If
					Else
						WarningMessage3 = "ERROR: Existing results screen should be shown"
					End If
				Case Else
					WarningMessage3 = "ERROR: Unsupported number of restraints"
			End Select
		End If

	End Function

	''' <summary>
	''' Recommended restraint count, or −1 where the table gives none. Depths above 265 ignore
	''' pitch and give −1 for spans over 9.1 m, and for spans of 6.099 m or less unless
	''' unequalSpanB is True. Other depths give −1 for pitch above 18 or below 3, and otherwise
	''' step up from 0 or 1 to 3 as the span grows. Examples: depth 220, pitch 5 and span 6.5
	''' give 1; depth 180 at the same pitch and span gives 0. BreakPointSpan_LB_m and
	''' RestraintDescription handle counts 0 to 2 only.
	''' </summary>
	Public Function RecommendedNumberOfRestraints(ByVal span_m As Double, ByVal roofPitch_degrees As Double, ByVal unequalSpanB As Boolean) As Integer

		If Me._sectionDepth_mm > 265 Then
			If span_m > 9.1 Then
				RecommendedNumberOfRestraints = -1
			ElseIf span_m > 8.2 Then
				RecommendedNumberOfRestraints = 2
			ElseIf span_m > 6.099 Then
				RecommendedNumberOfRestraints = 1
			ElseIf unequalSpanB Then
				RecommendedNumberOfRestraints = 1
			Else
				RecommendedNumberOfRestraints = -1
			End If
		ElseIf Me._sectionDepth_mm > 205 Then
			If roofPitch_degrees > 18 Then
				RecommendedNumberOfRestraints = -1
			ElseIf roofPitch_degrees > 15 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 1
				Else
					RecommendedNumberOfRestraints = 1
				End If
			ElseIf roofPitch_degrees > 10 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 1
				Else
					RecommendedNumberOfRestraints = 1
				End If
			ElseIf roofPitch_degrees >= 3 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 0
				Else
					RecommendedNumberOfRestraints = 0
				End If
			Else
				RecommendedNumberOfRestraints = -1
			End If
		Else
			If roofPitch_degrees > 18 Then
				RecommendedNumberOfRestraints = -1
			ElseIf roofPitch_degrees > 15 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 1
				Else
					RecommendedNumberOfRestraints = 1
				End If
			ElseIf roofPitch_degrees > 10 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 0
				Else
					RecommendedNumberOfRestraints = 0
				End If
			ElseIf roofPitch_degrees >= 3 Then
				If span_m > 10.5 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 9.1 Then
					RecommendedNumberOfRestraints = 3
				ElseIf span_m > 8.2 Then
					RecommendedNumberOfRestraints = 2
				ElseIf span_m > 7 Then
					RecommendedNumberOfRestraints = 1
				ElseIf span_m > 6.1 Then
					RecommendedNumberOfRestraints = 0
				ElseIf span_m > 5.1 Then
					RecommendedNumberOfRestraints = 0
				Else
					RecommendedNumberOfRestraints = 0
				End If
			Else
				RecommendedNumberOfRestraints = -1
			End If
		End If

	End Function

	''' <summary>
	''' Tie type by depth band. A margin of 0.1 m above the 2.5 m or 2.0 m limit still gives the
	''' standard tie: 2.55 m on a deep section stays standard, while 2.7 m does not.
	''' </summary>
	Public Function RestraintType(ByVal centres_m As Double) As String

		If Me._sectionDepth_mm > 205 Then
			If (centres_m - 2.5) > 0.1 Then
				RestraintType = "Non standard struts"
			Else
				RestraintType = "Tubular ties"
			End If
		Else
			If (centres_m - 2.0) > 0.1 Then
				RestraintType = "Non standard struts"
			Else
				RestraintType = "Multilok ties"
			End If
		End If

	End Function

	''' <summary>
	''' Counts 0, 1 and 2 map to a description; any other count matches no Case and returns
	''' Nothing. centres_m arrives as a Single and widens to Double in RestraintType.
	''' </summary>
	Public Function RestraintDescription(ByVal numberOfRestraints As Integer, ByVal centres_m As Single) As String

		Select Case numberOfRestraints
			Case 0
				RestraintDescription = "No ties required"
			Case 1
				RestraintDescription = RestraintType(centres_m) & " at mid span"
			Case 2
				RestraintDescription = RestraintType(centres_m) & " at third points"
		End Select

	End Function

	''' <summary>
	''' Double-span snow drift check. The drift falls linearly from msd_kNm2 at the start of
	''' span X to zero at ls_m. For span X, the free moment at the zero-shear point under
	''' uniform load plus drift is expressed as 8·M/L and divided by a least-load capacity
	''' wc_kN. For span Y, moments come from area terms, a Newton position and the support
	''' moment ms_kNm, and are divided by my_kNm. Both ratios return through ByRef parameters;
	''' zero drift intensity or a zero ls_m makes the root formulas divide by zero.
	''' </summary>
	Public Sub CalculateAppliedCapacity_SnowDriftAlong_DoubleSpan(ByVal msd_kNm2 As Double, ByVal ls_m As Double, ByVal ls_mm As Double, ByVal maxSpan_m As Double, ByVal maxSpan_mm As Double, ByVal spanX_m As Double, ByVal spanX_mm As Double, ByVal spanY_m As Double, ByVal spanY_mm As Double, ByVal centres_m As Double, ByVal baySlope_cos As Double, ByVal unfactoredDeadLoad_kNm2 As Double, ByVal unfactoredServiceLoad_kNm2 As Double, ByVal deadLoadFactor As Double, ByVal serviceLoadFactor As Double, ByVal snowDriftLoadFactor As Double, ByRef spanX_AppliedCapacity_Ratio As Double, ByRef spanY_AppliedCapacity_Ratio As Double)

		Dim moment_kNm, spanYMoment_kNm, ms_kNm, my_kNm, spanMoment_kNm, mp_kNm, rc_kN, msdd_kN As Double
		Dim totalLoad_kNm, driftLoad_kN, driftIntensity_kNm As Double
		Dim applied_kN, wc_kN, m_ki, ma, mb As Double
		Dim position_m As Double

		' Factored uniform line load: dead load × centres and self weight take deadLoadFactor,
		' while service load takes serviceLoadFactor and the slope cosine.
		totalLoad_kNm = deadLoadFactor * unfactoredDeadLoad_kNm2 * centres_m + deadLoadFactor * _totalWeight_kgm + serviceLoadFactor * unfactoredServiceLoad_kNm2 * centres_m * baySlope_cos
		' driftLoad_kN is the factored resultant of the whole triangular drift (peak × ls/2).
		' msdd_kN is then reused for the peak alone, giving driftIntensity_kNm per metre.
		msdd_kN = msd_kNm2 * ls_m / 2
		driftLoad_kN = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos
		msdd_kN = msd_kNm2
		driftIntensity_kNm = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		' Maximum moment capacity
		mp_kNm = _sectionModulus_Zxx_cm3 * _yieldStress_Y_Nmm2 / 1000
		' my_kNm is reduced by flange slenderness and ms_kNm by depth × flange over maxSpan ×
		' gauge. These are the same factors Wc uses, here taken against maxSpan_mm.
		my_kNm = mp_kNm * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		ms_kNm = mp_kNm * (1.06 - 0.25 * (_sectionDepth_mm * _flangeWidth_mm / (maxSpan_mm * _coreGaugeThickness_mm)))

		' ma and mb are the stationary points of the least-load expression used by Wc, and the
		' smaller one lying strictly inside span X is kept. If neither lies inside, m_ki stays
		' 0 and the capacity line divides by zero.
		ma = (ms_kNm + my_kNm + Math.Sqrt((ms_kNm + my_kNm) ^ 2 - ms_kNm * (ms_kNm + my_kNm))) * spanX_m / ms_kNm
		mb = (ms_kNm + my_kNm - Math.Sqrt((ms_kNm + my_kNm) ^ 2 - ms_kNm * (ms_kNm + my_kNm))) * spanX_m / ms_kNm
		If ma > 0 And ma < spanX_m Then
			m_ki = ma
		End If
		If (mb > 0 And mb < spanX_m) AndAlso (m_ki = 0 Or mb < m_ki) Then
			m_ki = mb
		End If
		' Least total load on span X with support moment ms and span moment my, scaled by
		' Download_AdjustmentFactor.
		wc_kN = 2 * (my_kNm * spanX_m + ms_kNm * (spanX_m - m_ki)) / (m_ki * (spanX_m - m_ki)) * _download_AdjustmentFactor

		' Moment distribution for snow drift along the bay, span x-x
		If ls_m >= spanX_m + spanY_m Then
			' Drift covers all of span X. The left reaction of the simply supported span under
			' uniform w plus drift q·(1 − x/ls) is (w·X²/2 + q·X²/2 − q·X³/(6·ls))/X.
			Dim reaction_kN As Double = -1 * ((-0.5 * totalLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * spanX_m ^ 2 + 1 / 6 * (driftIntensity_kNm / ls_m) * spanX_m ^ 3) / spanX_m)
			' Shear is zero where q·x²/(2·ls) − (w + q)·x + R = 0. root1 and root2 are its two
			' solutions, and the smaller positive one is taken.
			Dim discriminant As Double = ls_m * totalLoad_kNm ^ 2 + 2 * ls_m * totalLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim x_m As Double
			Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			If root2 <= root1 Then
				If root2 > 0 Then
					x_m = root2
				Else
					x_m = root1
				End If
			ElseIf root1 > 0 Then
				x_m = root1
			Else
				x_m = root2
			End If
			' Free moment at that point, R·x − w·x²/2 − q·x²/2 + q·x³/(6·ls), written in
			' grouped terms.
			moment_kNm = reaction_kN * x_m - (totalLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
		ElseIf spanX_m <= ls_m And ls_m < spanX_m + spanY_m Then
			' Same formulas as the branch above, because the drift still covers all of span X;
			' only the treatment of span Y differs.
			Dim reaction_kN As Double = -1 * ((-0.5 * totalLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * spanX_m ^ 2 + 1 / 6 * (driftIntensity_kNm / ls_m) * spanX_m ^ 3) / spanX_m)
			Dim discriminant As Double = ls_m * totalLoad_kNm ^ 2 + 2 * ls_m * totalLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim x_m As Double
			Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			If root2 <= root1 Then
				If root2 > 0 Then
					x_m = root2
				Else
					x_m = root1
				End If
			ElseIf root1 > 0 Then
				x_m = root1
			Else
				x_m = root2
			End If
			moment_kNm = reaction_kN * x_m - (totalLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
		ElseIf ls_m < spanX_m Then
			' Drift ends inside span X. Its resultant q·ls/2 acts at ls/3 from the start,
			' giving R = (w·X²/2 + q·ls·X/2 − q·ls²/6)/X.
			Dim reaction_kN As Double = -1 * (-0.5 * totalLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * ls_m * spanX_m + 1 / 6 * driftIntensity_kNm * ls_m ^ 2) / spanX_m
			Dim discriminant As Double = ls_m * totalLoad_kNm ^ 2 + 2 * ls_m * totalLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim x_m As Double
			' With no real root, or with a root past ls_m, zero shear lies beyond the drift
			' where only uniform load acts: x = (R − q·ls/2)/w. The moment then treats the
			' drift resultant as a point load at ls/3.
			If discriminant <= 0 Then
				x_m = -1 * (-reaction_kN + driftIntensity_kNm * ls_m / 2) / totalLoad_kNm
				moment_kNm = reaction_kN * x_m - (totalLoad_kNm * x_m ^ 2 / 2 + 0.5 * driftIntensity_kNm * ls_m * (x_m - ls_m / 3))
			Else
				Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
				Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-totalLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
				If root2 <= root1 Then
					If root2 > 0 Then
						x_m = root2
					Else
						x_m = root1
					End If
				ElseIf root1 > 0 Then
					x_m = root1
				Else
					x_m = root2
				End If
				If ls_m < x_m Then
					x_m = -1 * (-reaction_kN + driftIntensity_kNm * ls_m / 2) / totalLoad_kNm
					moment_kNm = reaction_kN * x_m - (totalLoad_kNm * x_m ^ 2 / 2 + 0.5 * driftIntensity_kNm * ls_m * (x_m - ls_m / 3))
				Else
					moment_kNm = reaction_kN * x_m - (totalLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
				End If
			End If
		End If

		' The free moment is expressed as the equivalent uniform total load 8·M/L so that it
		' compares directly with wc_kN.
		applied_kN = 8 * (moment_kNm / spanX_m)

		' Ratio
		spanX_AppliedCapacity_Ratio = applied_kN / wc_kN

		' Span y-y
		If ls_m >= spanX_m + spanY_m Then
			' Drift covers both spans. areaX and areaY combine fsinArea terms, cgX and cgY are
			' their centroids from fsinCG, and momentCorrection sums area × lever arm over
			' both spans.
			Dim areaX As Double = fsinArea(1, totalLoad_kNm, spanX_m, 0) + fsinArea(6, driftLoad_kN, spanX_m, ls_m) + fsinArea(8, driftLoad_kN, spanX_m, ls_m)
			Dim areaY As Double
			Dim cgX As Double = (fsinArea(1, totalLoad_kNm, spanX_m, 0) * fsinCG(1, spanX_m, 0, 0) + fsinArea(6, driftLoad_kN, spanX_m, ls_m) * fsinCG(6, spanX_m, 0, 0) + fsinArea(8, driftLoad_kN, spanX_m, ls_m) * fsinCG(8, spanX_m, 0, 0)) / areaX
			areaY = fsinArea(1, totalLoad_kNm, spanY_m, 0) + fsinArea(7, driftLoad_kN, spanY_m, ls_m) + fsinArea(8, driftLoad_kN, spanY_m, ls_m)
			Dim cgY As Double = (fsinArea(1, totalLoad_kNm, spanY_m, 0) * fsinCG(1, spanY_m, 0, 0) + fsinArea(7, driftLoad_kN, spanY_m, ls_m) * fsinCG(7, spanY_m, 0, 0) + fsinArea(8, driftLoad_kN, spanY_m, ls_m) * fsinCG(8, spanY_m, 0, 0)) / areaY
			Dim momentCorrection As Double = 6 / (4 * spanY_m) * (areaX * cgX / spanY_m + areaY * (spanY_m - cgY) / spanY_m)
			' Reaction at the far end of span Y from the uniform and drift loads, reduced by
			' momentCorrection / spanY_m.
			rc_kN = totalLoad_kNm * spanY_m / 2 + driftLoad_kN * (ls_m - 2 * spanY_m) * spanY_m / (ls_m * ls_m) + driftLoad_kN * spanY_m ^ 2 / (3 * ls_m * ls_m) - momentCorrection / spanY_m
			' Solve_Shii finds the zero-shear position in span Y with the support moment
			' included.
			position_m = Solve_Shii(totalLoad_kNm, driftLoad_kN, spanY_m, ls_m, rc_kN, ms_kNm)
			spanYMoment_kNm = rc_kN * spanY_m - rc_kN * position_m - totalLoad_kNm * spanY_m ^ 2 / 2 + totalLoad_kNm * spanY_m * position_m - totalLoad_kNm * position_m ^ 2 / 2 - driftLoad_kN * (ls_m - 2 * spanY_m) * spanY_m ^ 2 / (ls_m * ls_m) + 2 * driftLoad_kN * (ls_m - 2 * spanY_m) * spanY_m * position_m / (ls_m * ls_m) - driftLoad_kN * (ls_m - 2 * spanY_m) * position_m ^ 2 / (ls_m * ls_m) - driftLoad_kN * spanY_m ^ 3 / (3 * ls_m * ls_m) + driftLoad_kN * position_m * spanY_m ^ 2 / (ls_m * ls_m) - driftLoad_kN * spanY_m * position_m ^ 2 / (ls_m * ls_m) - driftLoad_kN * position_m ^ 3 / (3 * ls_m * ls_m)
			' The support moment ms_kNm is subtracted in proportion to (spanY − x)/spanY: in
			' full at x = 0 and not at all at the far end.
			spanMoment_kNm = spanYMoment_kNm - ms_kNm * (spanY_m - position_m) / spanY_m
			spanX_AppliedCapacity_Ratio = applied_kN / wc_kN
		ElseIf spanX_m <= ls_m And ls_m < spanX_m + spanY_m Then
			' Take moments about support B
			rc_kN = driftLoad_kN * (ls_m - spanY_m) ^ 3 / (3 * ls_m * ls_m * spanY_m) + totalLoad_kNm * spanY_m / 2 - totalLoad_kNm * spanY_m / 8 - 6 / (4 * spanY_m * spanY_m) * (fsinArea(2, driftLoad_kN, spanY_m, ls_m) * fsinCG(2, spanY_m, 0, 0) / spanY_m + fsinArea(3, driftLoad_kN, spanY_m, ls_m) * fsinCG(3, spanY_m, 0, 0) / spanY_m + fsinArea(4, driftLoad_kN, spanY_m, ls_m) * fsinCG(4, spanY_m, 0, 0) / spanY_m)
			' Drift ends inside span Y. Solve_Sjii returns 0 when it has not converged by its
			' 16th step. That 0, or a position beyond where the drift ends, sends the
			' calculation to Solve_Skii, which assumes uniform load only.
			position_m = Solve_Sjii(totalLoad_kNm, driftLoad_kN, spanY_m, ls_m, rc_kN, ms_kNm)
			If ls_m >= spanX_m + position_m And position_m <> 0 Then
				spanYMoment_kNm = rc_kN * (spanY_m - position_m) - driftLoad_kN / (3 * ls_m * ls_m) * (ls_m - spanY_m - position_m) ^ 3 - totalLoad_kNm * (spanY_m - position_m) ^ 2 / 2
				spanMoment_kNm = spanYMoment_kNm - ms_kNm * (spanY_m - position_m) / spanY_m
			Else
				position_m = Solve_Skii(totalLoad_kNm, driftLoad_kN, spanY_m, ls_m, rc_kN, ms_kNm)
				spanYMoment_kNm = rc_kN * (spanY_m - position_m) - totalLoad_kNm * (spanY_m - position_m) ^ 2 / 2
				spanMoment_kNm = spanYMoment_kNm - ms_kNm * (spanY_m - position_m) / spanY_m
			End If
		ElseIf ls_m < spanX_m Then
			' Drift ends inside span X: span Y carries the uniform load alone, and the drift
			' reaches it only through the support moment, by fsinArea(5), the drift shape that
			' ends short of its span.
			rc_kN = totalLoad_kNm * spanY_m / 2 - totalLoad_kNm * spanY_m / 8 - 6 / (4 * spanY_m * spanY_m) * (fsinArea(5, driftLoad_kN, spanX_m, ls_m) * fsinCG(5, spanX_m, driftLoad_kN, ls_m) / spanX_m)
			position_m = Solve_Skii(totalLoad_kNm, driftLoad_kN, spanY_m, ls_m, rc_kN, ms_kNm)
			spanYMoment_kNm = rc_kN * (spanY_m - position_m) - totalLoad_kNm * (spanY_m - position_m) ^ 2 / 2
			spanMoment_kNm = spanYMoment_kNm - ms_kNm * (spanY_m - position_m) / spanY_m
		End If

		' Ratio
		spanY_AppliedCapacity_Ratio = spanMoment_kNm / my_kNm

	End Sub

	''' <summary>
	''' Single-span version: spans X and Y are checked as separate simple spans against my_kNm.
	''' On each span the drift splits into a uniform part (the drift height at the span's far
	''' end), folded into x2t or y2t, and a triangle whose resultant is xDrift_kN or yDrift_kN.
	''' Example: msd 2, ls 8 and span X 6 give a uniform 2 × (1 − 6/8) = 0.5 plus a triangle of
	''' 2 × 36/16 = 4.5, totalling the 7.5 the trapezoid carries.
	''' </summary>
	Public Sub CalculateAppliedCapacity_SnowDriftAlong_SingleSpan(ByVal msd_kNm2 As Double, ByVal ls_m As Double, ByVal maxSpan_mm As Double, ByVal spanX_m As Double, ByVal spanY_m As Double, ByVal centres_m As Double, ByVal baySlope_cos As Double, ByVal unfactoredDeadLoad_kNm2 As Double, ByVal unfactoredServiceLoad_kNm2 As Double, ByVal deadLoadFactor As Double, ByVal serviceLoadFactor As Double, ByVal snowDriftLoadFactor As Double, ByRef spanX_AppliedCapacity_Ratio As Double, ByRef spanY_AppliedCapacity_Ratio As Double)

		Dim xrc_, yrc_, ms_kNm, my_kNm, mp_kNm, msdd_kN As Double
		Dim x2t As Double
		Dim y2t As Double
		Dim unfactoredDeadLoadAdditionalWeight_kNm2 As Double
		Dim unfactoredDeadLoadAdditionalWeightY_kNm2 As Double
		Dim xDrift_kN As Double
		Dim yDrift_kN As Double
		Dim xDriftTotal As Double
		Dim yDriftTotal As Double
		Dim positionX_m As Double
		Dim positionY_m As Double

		' The uniform part is the drift height where span X ends, and zero when the drift
		' stops inside the span.
		If ls_m >= spanX_m Then
			msdd_kN = msd_kNm2 - msd_kNm2 * spanX_m / ls_m
		Else : msdd_kN = 0
		End If

		x2t = deadLoadFactor * unfactoredDeadLoad_kNm2 * centres_m + deadLoadFactor * _totalWeight_kgm + serviceLoadFactor * unfactoredServiceLoad_kNm2 * centres_m * baySlope_cos + snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		unfactoredDeadLoadAdditionalWeight_kNm2 = (unfactoredDeadLoad_kNm2 + unfactoredServiceLoad_kNm2 * baySlope_cos) * centres_m + _totalWeight_kgm
		If ls_m >= spanX_m Then
			' Triangle resultant over the span, msd·X²/(2·ls), or the full drift msd·ls/2 when
			' the drift ends inside span X.
			msdd_kN = msd_kNm2 * (spanX_m ^ 2) / (2 * ls_m)
		Else : msdd_kN = msd_kNm2 * (ls_m / 2)
		End If
		xDrift_kN = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		msdd_kN = msd_kNm2 * (ls_m / 2)
		xDriftTotal = msdd_kN * centres_m * baySlope_cos * 1000

		If ls_m >= spanX_m + spanY_m Then
			' Span Y starts at X, so its uniform part is the drift height at X + Y.
			msdd_kN = msd_kNm2 * (ls_m - (spanX_m + spanY_m)) / ls_m
		Else : msdd_kN = 0
		End If

		y2t = deadLoadFactor * unfactoredDeadLoad_kNm2 * centres_m + deadLoadFactor * _totalWeight_kgm + serviceLoadFactor * unfactoredServiceLoad_kNm2 * centres_m * baySlope_cos + snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		unfactoredDeadLoadAdditionalWeightY_kNm2 = (unfactoredDeadLoad_kNm2 + unfactoredServiceLoad_kNm2 * baySlope_cos) * centres_m + _totalWeight_kgm

		If ls_m >= spanX_m + spanY_m Then
			' If the drift reaches past span Y, it splits the same way as on span X. If it
			' ends inside span Y, the full resultant msd·ls/2 is used. If it ends before span
			' Y, there is no drift on it.
			msdd_kN = msd_kNm2 * (spanY_m ^ 2) / (2 * ls_m)
		ElseIf ls_m > spanX_m And ls_m < spanX_m + spanY_m Then
			msdd_kN = msd_kNm2 * ls_m / 2
		Else : msdd_kN = 0
		End If
		yDrift_kN = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		msdd_kN = msd_kNm2 * (ls_m / 2)
		yDriftTotal = msdd_kN * centres_m * baySlope_cos * 1000

		' Maximum moment capacity
		mp_kNm = _sectionModulus_Zxx_cm3 * _yieldStress_Y_Nmm2 / 1000
		my_kNm = mp_kNm * (1.4 - 0.01 * (_flangeWidth_mm / _coreGaugeThickness_mm))
		' Same reductions as Wc, using maxSpan_mm in place of the span; only my_kNm divides
		' the ratios here.
		ms_kNm = mp_kNm * (1.06 - 0.25 * (_sectionDepth_mm * _flangeWidth_mm / (maxSpan_mm * _coreGaugeThickness_mm)))

		' Span x-x
		If ls_m >= spanX_m Then
			' Triangle peaking at the start of span X and ending at its far end. SolveX_Sd
			' finds zero shear, and xrc_ is the moment there: W1·x·(L − x)/2 plus the
			' triangle's W2·x·(x² − 3L·x + 2L²)/(3L²).
			positionX_m = SolveX_Sd(x2t, xDrift_kN, spanX_m)
			xrc_ = x2t * positionX_m / 2 * (spanX_m - positionX_m) + xDrift_kN * positionX_m / (3 * spanX_m * spanX_m) * (positionX_m ^ 2 - 3 * spanX_m * positionX_m + 2 * spanX_m ^ 2)
		Else
			' Drift ends inside span X. SolveX_Se looks for zero shear within the drift; if it
			' returns 0 or a point past ls_m, SolveX_Sf places zero shear in the uniform zone.
			positionX_m = SolveX_Se(x2t, xDrift_kN, spanX_m, ls_m)

			If ls_m >= positionX_m And positionX_m <> 0 Then
				xrc_ = x2t * positionX_m / 2 * (spanX_m - positionX_m) + xDrift_kN * positionX_m - xDrift_kN * ls_m * positionX_m / (3 * spanX_m) - xDrift_kN * positionX_m ^ 2 / ls_m + xDrift_kN * positionX_m ^ 3 / (3 * ls_m * ls_m)
			Else
				positionX_m = SolveX_Sf(x2t, xDrift_kN, spanX_m, ls_m)
				xrc_ = x2t * positionX_m / 2 * (spanX_m - positionX_m) + xDrift_kN * ls_m / 3 - xDrift_kN * positionX_m * ls_m / (3 * spanX_m)
			End If
		End If

		' Ratio
		spanX_AppliedCapacity_Ratio = xrc_ / my_kNm

		' Span y-y
		If ls_m >= spanX_m + spanY_m Then
			' Same treatment as span X when the drift runs past the end of span Y.
			positionY_m = SolveX_Sd(y2t, yDrift_kN, spanY_m)
			yrc_ = y2t * positionY_m / 2 * (spanY_m - positionY_m) + yDrift_kN * positionY_m / (3 * spanY_m * spanY_m) * (positionY_m ^ 2 - 3 * spanY_m * positionY_m + 2 * spanY_m ^ 2)
		ElseIf spanY_m < ls_m And ls_m < spanX_m + spanY_m Then
			' The reaction takes half the uniform load plus a drift share built from the
			' length ls − spanY of drift beyond the span.
			Dim rc_kN As Double = y2t * spanY_m / 2 + 2 * yDrift_kN / ls_m * (1 - spanY_m / ls_m) * (ls_m - spanY_m) / 2 * (1 - (ls_m - spanY_m) / (3 * spanY_m))
			positionY_m = SolveY_Sh(y2t, yDrift_kN, spanY_m, ls_m, rc_kN)
			' A 0 from SolveY_Sh, or a point past where the drift reaches, leads to the closed
			' form: zero shear after the drift reaction is passed, x = (rc −
			' driftReaction)/y2t.
			If ls_m >= spanX_m + positionY_m And positionY_m <> 0 Then
				yrc_ = rc_kN * positionY_m - y2t * positionY_m ^ 2 / 2 - yDrift_kN * positionY_m ^ 2 / ls_m * (ls_m - spanY_m - positionY_m) / ls_m - 2 * yDrift_kN * positionY_m ^ 3 / (3 * ls_m ^ 2)
			Else
				Dim driftReaction_kN As Double = 2 * yDrift_kN / ls_m * (1 - spanY_m / ls_m) * (ls_m - spanY_m) / 2
				positionY_m = (rc_kN - driftReaction_kN) / y2t
				yrc_ = rc_kN * positionY_m - driftReaction_kN * (positionY_m - (ls_m - spanY_m) / 3) - y2t * positionY_m ^ 2 / 2
			End If
		ElseIf ls_m <= spanY_m Then
			' Drift no longer than span Y: uniform load only, w·L²/8.
			yrc_ = y2t * spanY_m * spanY_m / 8
		End If

		' Ratio
		spanY_AppliedCapacity_Ratio = yrc_ / my_kNm

	End Sub

	''' <summary>
	''' Area of the free bending-moment diagram for the load shape chosen by intWhich; sinLs is
	''' the drift length. Case 1 is the uniform-load parabola: two thirds of w·L²/8 times L,
	''' which is w·L³/12. Any number outside 1 to 8 returns 0.
	''' </summary>
	Private Function fsinArea(ByVal intWhich As Integer, ByVal sinW As Double, ByVal sinL As Double, ByVal sinLs As Double) As Double

		Dim a As Double
		Dim Q As Double
		Dim t1 As Double
		Dim t2 As Double
		Dim t3 As Double
		Dim t4 As Double

		Select Case intWhich

			' For example, w 10 and L 6 give 180.
			Case 1 : Return ((sinW * (sinL ^ 3)) / 12)
			Case 2 : Return ((sinW * (sinL ^ 4)) / (12 * sinLs * sinLs))
			Case 3
				a = sinLs - sinL
				Q = a / sinL
				t1 = (2 * a / (3 * sinL))
				t2 = Math.Sqrt(a / (3 * sinL))
				Return (2 * sinW * sinL * (a ^ 3) / (9 * sinLs * sinLs)) * (1 - Q + t1 * t2)

			Case 4 : Return ((sinW * (sinLs - sinL) * (sinL ^ 3)) / (6 * (sinLs * sinLs)))

			Case 5
				t1 = sinW * (1 - sinLs / (3 * sinL))
				t2 = t1 * (sinL ^ 2) / 2
				t3 = sinW * (sinL ^ 2) / 2
				t4 = sinW * (sinLs ^ 2) / 12
				Return (t2 - t3 + ((sinW * sinLs * sinL) / 3) - t4)

			Case 6 : Return ((2 * sinW * (sinLs - sinL) * (sinL ^ 3)) / (12 * (sinLs * sinLs)))
			Case 7 : Return (2 * sinW * (sinLs - 2 * sinL) * (sinL ^ 3) / (12 * sinLs * sinLs))
			Case 8 : Return (sinW * (sinL ^ 4) / (12 * sinLs * sinLs))
		End Select

	End Function

	''' <summary>
	''' Centroid distance from one end for each fsinArea shape. The symmetric shapes 1, 4, 6 and
	''' 7 sit at L/2, and shapes 2 and 8 at about 0.467·L. Case 5 computes its own centroid as
	''' first moment over fsinArea(5), and only that case reads sinW2 and sinLs.
	''' </summary>
	Private Function fsinCG(ByVal intWhich As Integer, ByVal sinL As Double, ByVal sinW2 As Double, ByVal sinLs As Double) As Double

		Select Case intWhich
			Case 1, 4, 6, 7
				Return (sinL / 2)
			Case 2
				Return (21 * sinL / 45)
			Case 3
				Return (0.55 * sinL)
			Case 5
				Return ((sinW2 * (1 - sinLs / (3 * sinL)) * (sinL ^ 3) / 3 - sinW2 * (sinL ^ 3) / 3 + sinW2 * sinLs * (sinL ^ 2) / 6 - sinW2 * (sinLs ^ 3) / 60) / fsinArea(5, sinW2, sinL, sinLs))

			Case 8
				Return (42 * sinL / 90)

			Case Else
				Return (0)
		End Select

	End Function

	''' <summary>
	''' Newton search from L/2 for the zero-shear point in span Y. f1 is the shear including the
	''' M1/L share of the support moment, and f2 is its exact derivative, −W1 − 2·W2·(Ls − L +
	''' x)/Ls². It iterates until successive estimates differ by less than 0.00001.
	''' </summary>
	Private Function Solve_Shii(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double, ByVal RC As Double, ByVal M1 As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 2
		f4 = 1
		Do
			f1 = -RC + (W1) * L - (W1) * f3 + 2 * (W2) * (Ls - 2 * L) * L / (Ls ^ 2) - 2 * (W2) * (Ls - 2 * L) * (f3) / (Ls ^ 2) + (W2) * (L ^ 2) / (Ls ^ 2) - 2 * (W2) * (L) * f3 / (Ls ^ 2) - (W2) * (f3 ^ 2) / (Ls ^ 2) + M1 / L
			f2 = -(W1) - 2 * (W2) / (Ls ^ 2) * (Ls - L + f3)
			Solve_Shii = f3 - f1 / f2
			If Math.Abs(Solve_Shii - f3) < 0.00001 Then Exit Do
			f3 = Solve_Shii
			f4 = f4 + 1
		Loop

	End Function

	''' <summary>
	''' Same search for drift ending inside span Y. After 16 steps without convergence it
	''' returns 0, which the caller treats as no position and answers with Solve_Skii.
	''' </summary>
	Private Function Solve_Sjii(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double, ByVal RC As Double, ByVal m1 As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 2
		f4 = 1
		Do
			f1 = -RC + (W2) * (f3 ^ 2) / (Ls ^ 2) - 2 * (W2) * f3 * (Ls - L) / (Ls ^ 2) - (W2) / (3 * (Ls ^ 2)) * (6 * Ls * L - 3 * (L ^ 2) - 3 * (Ls ^ 2)) - (W1) * f3 + (W1) * L + m1 / L
			f2 = 2 * (W2) * f3 / (Ls ^ 2) - 2 * (W2) * (Ls - L) / (Ls ^ 2) - (W1)
			Solve_Sjii = f3 - f1 / f2
			If Math.Abs(Solve_Sjii - f3) < 0.00001 Then Exit Do
			If f4 > 15 Then
				Solve_Sjii = 0
				Exit Do
			Else
				f3 = Solve_Sjii
			End If
			f4 = f4 + 1
		Loop

	End Function

	''' <summary>
	''' Uniform load only. f1 is linear in x, so the first step gives the exact root x = L +
	''' (M1/L − RC)/W1 and the second pass confirms it.
	''' </summary>
	Private Function Solve_Skii(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double, ByVal RC As Double, ByVal M1 As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 2
		f4 = 1
		Do
			f1 = -RC - (W1) * (f3 - L) + M1 / L
			f2 = -(W1)
			Solve_Skii = f3 - f1 / f2
			If Math.Abs(Solve_Skii - f3) < 0.0001 Then Exit Do
			f3 = Solve_Skii
			f4 = f4 + 1
		Loop

	End Function

	''' <summary>
	''' Simple span with uniform W1 per metre and a triangular drift of total W2 falling from
	''' its peak at x = 0 to zero at x = L. The left reaction is W1·L/2 + 2·W2/3, and f1 is the
	''' shear at x: R − W1·x − 2·W2·x/L + W2·x²/L². Newton iteration starts at midspan and
	''' returns 0 if it has not converged after 20 steps.
	''' </summary>
	Private Function SolveX_Sd(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 2
		f4 = 1
		Do
			f1 = (W1) * L / 2 - (W1) * f3 + (W2) * (f3 ^ 2) / (L ^ 2) - 2 * (W2) * f3 / L + 2 * (W2) / 3
			f2 = -(W1) + 2 * (W2) * f3 / (L ^ 2) - 2 * (W2) / L
			SolveX_Sd = f3 - f1 / f2
			If Math.Abs(SolveX_Sd - f3) < 0.00001 Then Exit Do
			f3 = SolveX_Sd
			f4 = f4 + 1
			If f4 > 20 Then
				SolveX_Sd = 0
				Exit Do
			End If
		Loop

	End Function

	''' <summary>
	''' Drift ending at Ls inside the span. The drift resultant acts at Ls/3, so its reaction
	''' share is W2·(1 − Ls/(3L)), and f1 is the shear within the drift zone. The search starts
	''' at L/4 and returns 0 after 21 unconverged steps, which the caller answers with
	''' SolveX_Sf.
	''' </summary>
	Private Function SolveX_Se(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 4
		f4 = 1
		Do
			f1 = (W1) * L / 2 - (W1) * f3 + (W2) - (W2) * Ls / (3 * L) - 2 * (W2) * f3 / Ls + (W2) * (f3 ^ 2) / (Ls ^ 2)
			f2 = -(W1) - 2 * (W2) / Ls + 2 * (W2) * f3 / (Ls ^ 2)
			SolveX_Se = f3 - f1 / f2
			If Math.Abs(SolveX_Se - f3) < 0.0001 Then Exit Do
			f3 = SolveX_Se
			If f4 > 20 Then
				SolveX_Se = 0
				Exit Do
			Else
				f4 = f4 + 1
			End If
		Loop

	End Function

	''' <summary>
	''' Zero shear beyond the drift, after the full drift resultant has been passed: R − W1·x −
	''' W2 = 0 gives x = L/2 − W2·Ls/(3·L·W1). A W1 of 0 divides by zero.
	''' </summary>
	Private Function SolveX_Sf(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double) As Double

		Dim f As Double

		f = (W1) * L / 2 - (W2) * Ls / (3 * L)
		SolveX_Sf = f / (W1)

	End Function

	''' <summary>
	''' Newton search from L/2 for zero shear along span Y, starting from reaction R3, with
	''' uniform W1 and drift terms in Ls. It returns 0 after 21 unconverged steps, and the
	''' caller then uses the closed-form position.
	''' </summary>
	Private Function SolveY_Sh(ByVal W1 As Double, ByVal W2 As Double, ByVal L As Double, ByVal Ls As Double, ByVal R3 As Double) As Double

		Dim f1 As Double
		Dim f2 As Double
		Dim f3 As Double
		Dim f4 As Integer

		f3 = L / 2
		f4 = 1
		Do
			f1 = R3 - 2 * (W2) * f3 / Ls + 2 * (W2) * f3 * L / (Ls ^ 2) + (W2) * (f3 ^ 2) / (Ls ^ 2) - (W1) * f3
			f2 = -2 * (W2) / Ls + 2 * (W2) * L / (Ls ^ 2) + 2 * (W2) * f3 / (Ls ^ 2) - (W1)
			SolveY_Sh = f3 - f1 / f2
			If Math.Abs(SolveY_Sh - f3) < 0.0001 Then Exit Do
			f3 = SolveY_Sh
			If f4 > 20 Then
				SolveY_Sh = 0
				Exit Do
			Else
				f4 = f4 + 1
			End If
		Loop

	End Function

	''' <summary>
	''' Continuous-run snow drift check. Span X uses the external section's capacity wcExternal,
	''' converted back to total load. Span Y uses the internal section's moments, combined as
	''' intMs + intMy, or scaled by the averaged adjustment factor when isSingleSpan is False.
	''' It reads no fields of this instance; everything comes from the two sections and the
	''' parameters.
	''' </summary>
	Public Sub CalculateAppliedCapacity_SnowDriftAlong_Continuous(ByVal isSingleSpan As Boolean, ByVal wcExternal As Double, ByVal externalMultibeamSection As MultibeamSection, ByVal internalMultibeamSection As MultibeamSection, ByVal msd_kNm2 As Double, ByVal ls_m As Double, ByVal maxSpan_m As Double, ByVal maxSpan_mm As Double, ByVal spanX_m As Double, ByVal spanY_m As Double, ByVal centres_m As Double, ByVal baySlope_cos As Double, ByVal unfactoredDeadLoad_kNm2 As Double, ByVal unfactoredServiceLoad_kNm2 As Double, ByVal deadLoadFactor As Double, ByVal serviceLoadFactor As Double, ByVal snowDriftLoadFactor As Double, ByRef spanX_AppliedCapacity_Ratio As Double, ByRef spanY_AppliedCapacity_Ratio As Double)

		Dim moment_kNm, capacity_kNm, extMs_kNm, intMs_kNm, spanYMoment_kNm, intMy_kNm, extMp_kNm, intMp_kNm, msdd_kN As Double
		Dim uniformLoad_kNm As Double
		Dim spanYLoad_kNm As Double
		Dim driftLoad_kN As Double
		Dim spanYDrift_kN As Double
		Dim driftIntensity_kNm As Double
		Dim externalCapacity_kN As Double

		If ls_m >= spanX_m + spanY_m Then
			msdd_kN = msd_kNm2 * (ls_m - (spanX_m + spanY_m)) / ls_m
		Else
			msdd_kN = 0
		End If
		' The span Y uniform load includes the drift's uniform part at X + Y, like y2t in the
		' single-span version.
		spanYLoad_kNm = deadLoadFactor * unfactoredDeadLoad_kNm2 * centres_m + deadLoadFactor * internalMultibeamSection.TotalWeight_kgm + serviceLoadFactor * unfactoredServiceLoad_kNm2 * centres_m * baySlope_cos + snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos
		If ls_m >= spanX_m + spanY_m Then
			msdd_kN = msd_kNm2 * spanY_m ^ 2 / (2 * ls_m)
		ElseIf ls_m > spanX_m And ls_m < spanX_m + spanY_m Then
			msdd_kN = msd_kNm2 * ls_m / 2
		Else
			msdd_kN = 0
		End If
		spanYDrift_kN = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos
		' The span X uniform load excludes drift, which enters through driftIntensity_kNm
		' instead.
		uniformLoad_kNm = deadLoadFactor * unfactoredDeadLoad_kNm2 * centres_m + deadLoadFactor * externalMultibeamSection.TotalWeight_kgm + serviceLoadFactor * unfactoredServiceLoad_kNm2 * centres_m * baySlope_cos
		msdd_kN = msd_kNm2 * ls_m / 2
		driftLoad_kN = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos
		msdd_kN = msd_kNm2
		driftIntensity_kNm = snowDriftLoadFactor * msdd_kN * centres_m * baySlope_cos

		' Maximum moment capacity
		extMp_kNm = externalMultibeamSection.SectionModulus_Zxx_cm3 * externalMultibeamSection.YieldStress_Y_Nmm2 / 1000
		extMs_kNm = extMp_kNm * (1.06 - 0.25 * (externalMultibeamSection.SectionDepth_mm * externalMultibeamSection.FlangeWidth_mm / (maxSpan_mm * externalMultibeamSection.CoreGaugeThickness_mm)))
		intMp_kNm = internalMultibeamSection.SectionModulus_Zxx_cm3 * internalMultibeamSection.YieldStress_Y_Nmm2 / 1000
		intMy_kNm = intMp_kNm * (1.4 - 0.01 * (internalMultibeamSection.FlangeWidth_mm / internalMultibeamSection.CoreGaugeThickness_mm))
		intMs_kNm = intMp_kNm * (1.06 - 0.25 * (internalMultibeamSection.SectionDepth_mm * internalMultibeamSection.FlangeWidth_mm / (maxSpan_mm * internalMultibeamSection.CoreGaugeThickness_mm)))

		' Reverses the final steps of the capacity methods: pressure × maxSpan × centres gives
		' total load, and the factored self weight they subtracted is added back. For example,
		' 2.66 kN/m² at a 6 m span and 1.5 m centres, with self weight 0.0981 and factor 1.4,
		' gives 23.94 + 0.82 ≈ 24.76 kN.
		externalCapacity_kN = wcExternal * maxSpan_m * centres_m + deadLoadFactor * externalMultibeamSection.TotalWeight_kgm * maxSpan_m

		' Span x-x
		If ls_m >= spanX_m + spanY_m Then
			' Same zero-shear and moment formulas as the double-span check; only the divisor
			' differs.
			Dim reaction_kN As Double = -1 * ((-0.5 * uniformLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * spanX_m ^ 2 + 1 / 6 * (driftIntensity_kNm / ls_m) * spanX_m ^ 3) / spanX_m)
			Dim discriminant As Double = ls_m * uniformLoad_kNm ^ 2 + 2 * ls_m * uniformLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim applied_kN, x_m As Double
			Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			If root2 <= root1 Then
				If root2 > 0 Then
					x_m = root2
				Else
					x_m = root1
				End If
			ElseIf root1 > 0 Then
				x_m = root1
			Else
				x_m = root2
			End If
			moment_kNm = reaction_kN * x_m - (uniformLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
			applied_kN = 8 * (moment_kNm / spanX_m)
			spanX_AppliedCapacity_Ratio = applied_kN / externalCapacity_kN
		ElseIf spanX_m <= ls_m And ls_m < spanX_m + spanY_m Then
			Dim reaction_kN As Double = -1 * ((-0.5 * uniformLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * spanX_m ^ 2 + 1 / 6 * (driftIntensity_kNm / ls_m) * spanX_m ^ 3) / spanX_m)
			Dim discriminant As Double = ls_m * uniformLoad_kNm ^ 2 + 2 * ls_m * uniformLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim applied_kN, x_m As Double
			Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
			If root2 <= root1 Then
				If root2 > 0 Then
					x_m = root2
				Else
					x_m = root1
				End If
			ElseIf root1 > 0 Then
				x_m = root1
			Else
				x_m = root2
			End If
			moment_kNm = reaction_kN * x_m - (uniformLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
			applied_kN = 8 * (moment_kNm / spanX_m)
			spanX_AppliedCapacity_Ratio = applied_kN / externalCapacity_kN
		ElseIf ls_m < spanX_m Then
			' Drift ending inside span X, with the same fallback to the uniform zone as in the
			' double-span check.
			Dim reaction_kN As Double = -1 * (-0.5 * uniformLoad_kNm * spanX_m ^ 2 - 0.5 * driftIntensity_kNm * ls_m * spanX_m + 1 / 6 * driftIntensity_kNm * ls_m ^ 2) / spanX_m
			Dim discriminant As Double = ls_m * uniformLoad_kNm ^ 2 + 2 * ls_m * uniformLoad_kNm * driftIntensity_kNm + ls_m * driftIntensity_kNm ^ 2 - 2 * driftIntensity_kNm * reaction_kN
			Dim x_m As Double
			If discriminant <= 0 Then
				x_m = -1 * (-reaction_kN + driftIntensity_kNm * ls_m / 2) / uniformLoad_kNm
				moment_kNm = reaction_kN * x_m - (uniformLoad_kNm * x_m ^ 2 / 2 + 0.5 * driftIntensity_kNm * ls_m * (x_m - ls_m / 3))
				Dim applied_kN As Double = 8 * (moment_kNm / spanX_m)
				spanX_AppliedCapacity_Ratio = applied_kN / externalCapacity_kN
			Else
				Dim root1 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm - Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
				Dim root2 As Double = -1 / driftIntensity_kNm * ls_m * (-uniformLoad_kNm - driftIntensity_kNm + Math.Sqrt(discriminant) / Math.Sqrt(ls_m))
				If root2 <= root1 Then
					If root2 > 0 Then
						x_m = root2
					Else
						x_m = root1
					End If
				ElseIf root1 > 0 Then
					x_m = root1
				Else
					x_m = root2
				End If
				If ls_m < x_m Then
					x_m = -1 * (-reaction_kN + driftIntensity_kNm * ls_m / 2) / uniformLoad_kNm
					moment_kNm = reaction_kN * x_m - (uniformLoad_kNm * x_m ^ 2 / 2 + 0.5 * driftIntensity_kNm * ls_m * (x_m - ls_m / 3))
					Dim applied_kN As Double = 8 * (moment_kNm / spanX_m)
					spanX_AppliedCapacity_Ratio = applied_kN / externalCapacity_kN
				Else
					moment_kNm = reaction_kN * x_m - (uniformLoad_kNm * (x_m ^ 2 / 2) + driftIntensity_kNm / ls_m * (ls_m - x_m) * (x_m ^ 2 / 3) * 0.5 + driftIntensity_kNm * (x_m ^ 2 / 3))
					Dim applied_kN As Double = 8 * moment_kNm / spanX_m
					spanX_AppliedCapacity_Ratio = applied_kN / externalCapacity_kN
				End If
			End If
		End If

		' Span y-y
		If ls_m >= spanX_m + spanY_m Then
			Dim areaX As Double = fsinArea(1, uniformLoad_kNm, spanX_m, 0) + fsinArea(6, driftLoad_kN, spanX_m, ls_m) + fsinArea(8, driftLoad_kN, spanX_m, ls_m)
			Dim areaY, driftMoment_kNm As Double
			Dim cgX As Double = (fsinArea(1, uniformLoad_kNm, spanX_m, 0) * fsinCG(1, spanX_m, 0, 0) + fsinArea(6, driftLoad_kN, spanX_m, ls_m) * fsinCG(6, spanX_m, 0, 0) + fsinArea(8, driftLoad_kN, spanX_m, ls_m) * fsinCG(8, spanX_m, 0, 0)) / areaX
			areaY = fsinArea(1, uniformLoad_kNm, spanY_m, 0) + fsinArea(7, driftLoad_kN, spanY_m, ls_m) + fsinArea(8, driftLoad_kN, spanY_m, ls_m)
			Dim cgY As Double = (fsinArea(1, uniformLoad_kNm, spanY_m, 0) * fsinCG(1, spanY_m, 0, 0) + fsinArea(7, driftLoad_kN, spanY_m, ls_m) * fsinCG(7, spanY_m, 0, 0) + fsinArea(8, driftLoad_kN, spanY_m, ls_m) * fsinCG(8, spanY_m, 0, 0)) / areaY
			Dim momentCorrection As Double = 6 / (4 * spanY_m) * (areaX * cgX / spanY_m + areaY * (spanY_m - cgY) / spanY_m)
			Dim position_m As Double = SolveX_Sd(spanYLoad_kNm, spanYDrift_kN, spanY_m)
			driftMoment_kNm = spanYLoad_kNm * position_m / 2 * (spanY_m - position_m) + spanYDrift_kN * position_m / (3 * spanY_m * spanY_m) * (position_m ^ 2 - 3 * spanY_m * position_m + 2 * spanY_m ^ 2)
			' In every branch the span Y ratio uses the uniform-load moment spanYLoad·Y²/8.
			spanYMoment_kNm = spanYLoad_kNm * spanY_m * spanY_m / 8
			' The capacity is the internal section's support moment plus span moment, as in
			' Wc_Internal. When isSingleSpan is False it is scaled by the average of
			' Download_AdjustmentFactor and 1, e.g. (10 + 18.55) × 1.1 ≈ 31.4 for a factor of
			' 1.2.
			If isSingleSpan Then
				capacity_kNm = intMs_kNm + intMy_kNm
			Else
				capacity_kNm = (intMs_kNm + intMy_kNm) * ((internalMultibeamSection.Download_AdjustmentFactor + 1) / 2)
			End If
			' intMy_kNm is overwritten with the capacity so that the final ratio divides by
			' it.
			intMy_kNm = capacity_kNm
		ElseIf spanX_m <= ls_m And ls_m < spanX_m + spanY_m Then
			Dim rc_kN As Double = spanYLoad_kNm * spanY_m / 2 + 2 * spanYDrift_kN / ls_m * (1 - spanY_m / ls_m) * (ls_m - spanY_m) / 2 * (1 - (ls_m - spanY_m) / (3 * spanY_m))
			Dim position_m As Double = SolveY_Sh(spanYLoad_kNm, spanYDrift_kN, spanY_m, ls_m, rc_kN)
			If ls_m >= spanX_m + position_m And position_m <> 0 Then
				Dim driftMoment_kNm As Double = rc_kN * position_m - spanYLoad_kNm * position_m ^ 2 / 2 - spanYDrift_kN * position_m ^ 2 / ls_m * (ls_m - spanY_m - position_m) / ls_m - 2 * spanYDrift_kN * position_m ^ 3 / (3 * ls_m ^ 2)
				spanYMoment_kNm = spanYLoad_kNm * spanY_m * spanY_m / 8
				If isSingleSpan Then
					capacity_kNm = intMs_kNm + intMy_kNm
				Else
					capacity_kNm = (intMs_kNm + intMy_kNm) * ((internalMultibeamSection.Download_AdjustmentFactor + 1) / 2)
				End If
				intMy_kNm = capacity_kNm
			Else
				Dim driftMoment_kNm As Double
				Dim driftReaction_kN As Double = 2 * spanYDrift_kN / ls_m * (1 - spanY_m / ls_m) * (ls_m - spanY_m) / 2
				position_m = (rc_kN - driftReaction_kN) / spanYLoad_kNm
				driftMoment_kNm = rc_kN * position_m - driftReaction_kN * (position_m - (ls_m - spanY_m) / 3) - spanYLoad_kNm * position_m ^ 2 / 2
				spanYMoment_kNm = spanYLoad_kNm * spanY_m * spanY_m / 8
				If isSingleSpan Then
					capacity_kNm = intMs_kNm + intMy_kNm
				Else
					capacity_kNm = (intMs_kNm + intMy_kNm) * ((internalMultibeamSection.Download_AdjustmentFactor + 1) / 2)
				End If
				intMy_kNm = capacity_kNm
			End If
		ElseIf ls_m < spanX_m Then
			spanYMoment_kNm = spanYLoad_kNm * spanY_m * spanY_m / 8
			If isSingleSpan Then
				capacity_kNm = intMs_kNm + intMy_kNm
			Else
				capacity_kNm = (intMs_kNm + intMy_kNm) * ((internalMultibeamSection.Download_AdjustmentFactor + 1) / 2)
			End If
			intMy_kNm = capacity_kNm
		End If

		' Ratio
		spanY_AppliedCapacity_Ratio = spanYMoment_kNm / intMy_kNm

	End Sub
End Class

''' <summary>
''' Plain container for a worst-case unfactored wind load and one load for each of faces 1 to 4.
''' Every value starts at 0.0 and is set only through the constructor or the properties.
''' </summary>
Public Class UnfactoredAppliedWindLoads

#Region " CONSTRUCTORS "

	''' <summary>
	''' Leaves all five loads at their 0.0 defaults.
	''' </summary>
	Public Sub New()
		' do nothing ...
	End Sub
	''' <summary>
	''' Runs the parameterless constructor, then stores the worst-case value and the Face1 to
	''' Face4 unfactored values, matched by parameter name rather than by position.
	''' </summary>
	Public Sub New(ByVal unfactoredLoad_WorstCase_kNm2 As Double, ByVal factoredLoad_WorstCase_kNm2 As Double, ByVal unfactoredLoad_Face1_kNm2 As Double, ByVal unfactoredLoad_Face2_kNm2 As Double, ByVal unfactoredLoad_Face3_kNm2 As Double, ByVal unfactoredLoad_Face4_kNm2 As Double, ByVal factoredLoad_Face1_kNm2 As Double, ByVal factoredLoad_Face2_kNm2 As Double, ByVal factoredLoad_Face3_kNm2 As Double, ByVal factoredLoad_Face4_kNm2 As Double)
		Me.New()
		_unfactoredLoad_WorstCase_kNm2 = unfactoredLoad_WorstCase_kNm2
		_unfactoredLoad_Face1_kNm2 = unfactoredLoad_Face1_kNm2
		_unfactoredLoad_Face2_kNm2 = unfactoredLoad_Face2_kNm2
		_unfactoredLoad_Face3_kNm2 = unfactoredLoad_Face3_kNm2
		_unfactoredLoad_Face4_kNm2 = unfactoredLoad_Face4_kNm2
	End Sub

#End Region

#Region " PROPERTIES "

	''' <summary>
	''' The properties store and return values as given, with no range or sign checks.
	''' </summary>
	Public Property UnfactoredLoad_WorstCase_kNm2() As Double
		Get
			Return _unfactoredLoad_WorstCase_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredLoad_WorstCase_kNm2 = value
		End Set
	End Property
	Private _unfactoredLoad_WorstCase_kNm2 As Double = 0.0

	Public Property UnfactoredLoad_Face1_kNm2() As Double
		Get
			Return _unfactoredLoad_Face1_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredLoad_Face1_kNm2 = value
		End Set
	End Property
	Private _unfactoredLoad_Face1_kNm2 As Double = 0.0

	Public Property UnfactoredLoad_Face2_kNm2() As Double
		Get
			Return _unfactoredLoad_Face2_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredLoad_Face2_kNm2 = value
		End Set
	End Property
	Private _unfactoredLoad_Face2_kNm2 As Double = 0.0

	Public Property UnfactoredLoad_Face3_kNm2() As Double
		Get
			Return _unfactoredLoad_Face3_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredLoad_Face3_kNm2 = value
		End Set
	End Property
	Private _unfactoredLoad_Face3_kNm2 As Double = 0.0

	Public Property UnfactoredLoad_Face4_kNm2() As Double
		Get
			Return _unfactoredLoad_Face4_kNm2
		End Get
		Set(ByVal value As Double)
			_unfactoredLoad_Face4_kNm2 = value
		End Set
	End Property
	Private _unfactoredLoad_Face4_kNm2 As Double = 0.0

#End Region

End Class

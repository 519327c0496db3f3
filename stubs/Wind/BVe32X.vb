Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Stand-in for the outside site wind-speed component (registered as BVe32XControl2.BVe32X), which
''' cannot be had here. It holds the site the callers give it, works out in Calculate the factors of
''' the BS 6399-2 hybrid method (directional wind speeds for standard pressure coefficients) for the
''' twelve 30-degree wind directions, and shows one small input form in place of the site browsers
''' and editors. It has no map or site database: a site is whatever was typed in or set. Its
''' licence members always refuse.
''' </summary>
<ProgId("BVe32XControl2.BVe32X")>
Public Class BVe32X

#Region " Licence "
	''' <summary>
	''' Taken and kept, but never opens anything: the stand-in has no licence to unlock.
	''' </summary>
	Public Sub setPassword(ByVal password As Integer, ByVal key As Integer)
	End Sub

	Public Property PassKey As Integer

	Public ReadOnly Property isUnlocked As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Answers the rights granted, always none (0), so the caller's licence flag stays False.
	''' </summary>
	Public Function authorize() As Integer
		Return 0
	End Function
#End Region

#Region " Settings "
	Public Property AutoWizard As Boolean
	Public Property AutoSite As Boolean
	Public Property Tick As Integer
	Public Property ErrorLevel As Integer
#End Region

#Region " Site "
	''' <summary>
	''' The site as this component holds it: its name, altitude, basic wind speed and, for each
	''' wind direction, the topography and the upwind fetches. The input form edits a copy.
	''' </summary>
	Public Class SiteInputs
		<Description("Grid reference or other name of the site.")>
		Public Property SiteID As String = ""
		<Description("Site altitude above mean sea level, m.")>
		Public Property SiteAltitude As Single
		<Description("Basic wind speed Vb from the wind map, m/s.")>
		Public Property BSVb As Single
		<Description("Per wind direction [0] = 0 degrees to [11] = 330 degrees: distance upwind to the sea, km.")>
		Public Property ToSea As Single() = New Single(11) {}
		<Description("Per wind direction: distance from the upwind edge of town to the site, km (0 = country).")>
		Public Property InTown As Single() = New Single(11) {}
		<Description("Per wind direction: average height of the upwind buildings (town sites), m.")>
		Public Property ObsHt As Single() = New Single(11) {}
		<Description("Per wind direction: spacing of the upwind buildings (town sites), m.")>
		Public Property ObsSep As Single() = New Single(11) {}
		<Description("Per wind direction: altitude of the base of the hill, ridge or escarpment, m.")>
		Public Property BaseAlt As Single() = New Single(11) {}
		<Description("Per wind direction: height of the crest above its base, m.")>
		Public Property CrestHt As Single() = New Single(11) {}
		<Description("Per wind direction: horizontal distance of the site from the crest, m (negative upwind).")>
		Public Property CrestX As Single() = New Single(11) {}
		<Description("Per wind direction: length of the upwind slope, m.")>
		Public Property UpwLen As Single() = New Single(11) {}
		<Description("Per wind direction: length of the downwind slope, m (0 = none).")>
		Public Property DnwLen As Single() = New Single(11) {}

		Public Function Copy() As SiteInputs
			Dim result As SiteInputs = DirectCast(MemberwiseClone(), SiteInputs)
			For Each p In GetType(SiteInputs).GetProperties()
				If p.PropertyType.IsArray Then p.SetValue(result, DirectCast(p.GetValue(Me, Nothing), Array).Clone(), Nothing)
			Next
			Return result
		End Function
	End Class

	Private _site As New SiteInputs

	Public Property SiteID As String
		Get
			Return _site.SiteID
		End Get
		Set(ByVal value As String)
			_site.SiteID = value
		End Set
	End Property

	Public Property SiteAltitude As Single
		Get
			Return _site.SiteAltitude
		End Get
		Set(ByVal value As Single)
			_site.SiteAltitude = value
		End Set
	End Property

	Public Property BSVb As Single
		Get
			Return _site.BSVb
		End Get
		Set(ByVal value As Single)
			_site.BSVb = value
		End Set
	End Property

	Public Function getToSea(ByVal sector As Integer) As Single
		Return _site.ToSea(sector)
	End Function
	Public Sub setToSea(ByVal sector As Integer, ByVal value As Single)
		_site.ToSea(sector) = value
	End Sub
	Public Function getInTown(ByVal sector As Integer) As Single
		Return _site.InTown(sector)
	End Function
	Public Sub setInTown(ByVal sector As Integer, ByVal value As Single)
		_site.InTown(sector) = value
	End Sub
	Public Function getObsHt(ByVal sector As Integer) As Single
		Return _site.ObsHt(sector)
	End Function
	Public Sub setObsHt(ByVal sector As Integer, ByVal value As Single)
		_site.ObsHt(sector) = value
	End Sub
	Public Function getObsSep(ByVal sector As Integer) As Single
		Return _site.ObsSep(sector)
	End Function
	Public Sub setObsSep(ByVal sector As Integer, ByVal value As Single)
		_site.ObsSep(sector) = value
	End Sub
	Public Function getBaseAlt(ByVal sector As Integer) As Single
		Return _site.BaseAlt(sector)
	End Function
	Public Sub setBaseAlt(ByVal sector As Integer, ByVal value As Single)
		_site.BaseAlt(sector) = value
	End Sub
	Public Function getCrestHt(ByVal sector As Integer) As Single
		Return _site.CrestHt(sector)
	End Function
	Public Sub setCrestHt(ByVal sector As Integer, ByVal value As Single)
		_site.CrestHt(sector) = value
	End Sub
	Public Function getCrestX(ByVal sector As Integer) As Single
		Return _site.CrestX(sector)
	End Function
	Public Sub setCrestX(ByVal sector As Integer, ByVal value As Single)
		_site.CrestX(sector) = value
	End Sub
	Public Function getUpwLen(ByVal sector As Integer) As Single
		Return _site.UpwLen(sector)
	End Function
	Public Sub setUpwLen(ByVal sector As Integer, ByVal value As Single)
		_site.UpwLen(sector) = value
	End Sub
	Public Function getDnwLen(ByVal sector As Integer) As Single
		Return _site.DnwLen(sector)
	End Function
	Public Sub setDnwLen(ByVal sector As Integer, ByVal value As Single)
		_site.DnwLen(sector) = value
	End Sub

	''' <summary>
	''' Site exposure analysis: with no map data there is nothing to derive, so it answers 1 when a
	''' site has been given (SiteID set) and 0 otherwise, keeping the values already set.
	''' </summary>
	Public Function BuildSite() As Integer
		Return If(_site.SiteID <> "", 1, 0)
	End Function

	''' <summary>
	''' Refinement of the exposure: nothing further to refine, so it answers as BuildSite.
	''' </summary>
	Public Function Wizard() As Integer
		Return BuildSite()
	End Function

	''' <summary>
	''' The site browsers and editors all show the input form on the current site; True (or 1 for
	''' Edit) when the user accepts it, which then becomes the site.
	''' </summary>
	Public Function BrowseGBR() As Boolean
		Return AskSite("Site in Great Britain")
	End Function
	Public Function BrowseIRL() As Boolean
		Return AskSite("Site in Ireland")
	End Function
	Public Function SelectDlg() As Boolean
		Return AskSite("Enter site")
	End Function
	Public Function Edit() As Integer
		Return If(AskSite("Edit site"), 1, 0)
	End Function

	Private Function AskSite(ByVal title As String) As Boolean
		Dim edited As SiteInputs = _site.Copy()
		Using form As New Form(), grid As New PropertyGrid(), ok As New Button(), cancel As New Button()
			form.Text = title
			form.ClientSize = New Drawing.Size(420, 480)
			form.StartPosition = FormStartPosition.CenterParent
			grid.Dock = DockStyle.Fill
			grid.SelectedObject = edited
			ok.Text = "OK"
			ok.DialogResult = DialogResult.OK
			ok.Dock = DockStyle.Bottom
			cancel.Text = "Cancel"
			cancel.DialogResult = DialogResult.Cancel
			cancel.Dock = DockStyle.Bottom
			form.Controls.AddRange(New Control() {grid, ok, cancel})
			form.AcceptButton = ok
			form.CancelButton = cancel
			If form.ShowDialog() <> DialogResult.OK Then Return False
		End Using
		_site = edited
		Return True
	End Function
#End Region

#Region " Calculation inputs "
	''' <summary>
	''' Annual risk Q of the wind speed being exceeded; 0.02 is the 50-year return period.
	''' </summary>
	Public Property Risk As Single = 0.02
	''' <summary>
	''' Period of exposure: 0 all year, 1 winter (October to March), 2 summer (April to
	''' September), 3, 4 and 5 four, two and one months from StartMonth (0 = January).
	''' </summary>
	Public Property Season As Integer
	Public Property StartMonth As Integer
	''' <summary>
	''' 0 takes the topography of each direction into account; any other mode the site altitude
	''' alone.
	''' </summary>
	Public Property TopogMode As Integer = 2
	''' <summary>
	''' Building height above ground, m.
	''' </summary>
	Public Property H As Single
	''' <summary>
	''' Diagonal dimension a of the loaded area, m, for the gust peak factor and size effect.
	''' </summary>
	Public Property A As Single = 5
	''' <summary>
	''' 0 gives BSGust as the effective wind speed Ve in m/s, 1 as the dynamic pressure q in N/m².
	''' </summary>
	Public Property Units As Integer
#End Region

#Region " Results "
	Private _sp As Double = 1
	Private _ss As Double = 1
	Private ReadOnly _sa(11), _sb(11), _sc(11), _sd(11), _sh(11), _st(11), _tc(11), _tt(11), _zd(11), _he(11), _ca(11), _gust(11) As Double

	''' <summary>
	''' Probability factor Sp for Risk, from the last Calculate.
	''' </summary>
	Public ReadOnly Property Sp As Double
		Get
			Return _sp
		End Get
	End Property
	''' <summary>
	''' Seasonal factor Ss for Season and StartMonth, from the last Calculate.
	''' </summary>
	Public ReadOnly Property Ss As Double
		Get
			Return _ss
		End Get
	End Property

	''' <summary>
	''' Per wind direction, from the last Calculate: altitude factor Sa, terrain and building
	''' factor Sb, fetch factor Sc and its town adjustment Tc, turbulence factor St and its town
	''' adjustment Tt, direction factor Sd, topographic increment Sh, displacement height Zd (Hd)
	''' and effective height He in m, size effect factor Ca for A, and the gust value (see Units).
	''' </summary>
	Public Function Sa(ByVal sector As Integer) As Double
		Return _sa(sector)
	End Function
	Public Function Sb(ByVal sector As Integer) As Double
		Return _sb(sector)
	End Function
	Public Function Sc(ByVal sector As Integer) As Double
		Return _sc(sector)
	End Function
	Public Function Tc(ByVal sector As Integer) As Double
		Return _tc(sector)
	End Function
	Public Function St(ByVal sector As Integer) As Double
		Return _st(sector)
	End Function
	Public Function Tt(ByVal sector As Integer) As Double
		Return _tt(sector)
	End Function
	Public Function Sd(ByVal sector As Integer) As Double
		Return _sd(sector)
	End Function
	Public Function Sh(ByVal sector As Integer) As Double
		Return _sh(sector)
	End Function
	Public Function Zd(ByVal sector As Integer) As Double
		Return _zd(sector)
	End Function
	Public Function He(ByVal sector As Integer) As Double
		Return _he(sector)
	End Function
	Public Function BSHybCa(ByVal sector As Integer) As Double
		Return _ca(sector)
	End Function
	Public Function BSGust(ByVal sector As Integer) As Double
		Return _gust(sector)
	End Function
#End Region

#Region " Calculation "
	''' <summary>
	''' Direction factor Sd for 0, 30, ... 330 degrees (BS 6399-2 Table 3).
	''' </summary>
	Private Shared ReadOnly DirectionFactors() As Double = {0.78, 0.73, 0.73, 0.74, 0.73, 0.8, 0.85, 0.93, 1.0, 0.99, 0.91, 0.82}
	''' <summary>
	''' One-month seasonal factors, January to December; a shorter period takes the largest of its
	''' months, the whole year 1.
	''' </summary>
	Private Shared ReadOnly MonthFactors() As Double = {0.98, 0.83, 0.82, 0.75, 0.69, 0.66, 0.62, 0.71, 0.82, 0.82, 0.88, 0.94}

	''' <summary>
	''' Rows of the fetch and turbulence tables (BS 6399-2 Tables 22 and 23): effective height He
	''' in m; columns: distance upwind to the sea, or inside town, in km.
	''' </summary>
	Private Shared ReadOnly Heights() As Double = {2, 5, 10, 15, 20, 30, 50, 100}
	Private Shared ReadOnly SeaDistances() As Double = {0.1, 0.3, 1, 3, 10, 30, 100}
	Private Shared ReadOnly TownDistances() As Double = {0.1, 0.3, 1, 3, 10, 30}
	Private Shared ReadOnly FetchSc(,) As Double = {
		{0.873, 0.84, 0.812, 0.792, 0.774, 0.761, 0.723},
		{1.06, 1.02, 0.99, 0.966, 0.944, 0.928, 0.882},
		{1.21, 1.17, 1.13, 1.1, 1.07, 1.06, 1.0},
		{1.28, 1.25, 1.21, 1.18, 1.15, 1.13, 1.08},
		{1.32, 1.31, 1.27, 1.23, 1.21, 1.19, 1.13},
		{1.39, 1.39, 1.35, 1.31, 1.28, 1.26, 1.2},
		{1.47, 1.47, 1.46, 1.42, 1.39, 1.36, 1.3},
		{1.59, 1.59, 1.59, 1.57, 1.54, 1.51, 1.43}}
	Private Shared ReadOnly TurbulenceSt(,) As Double = {
		{0.203, 0.215, 0.215, 0.215, 0.215, 0.215, 0.215},
		{0.161, 0.179, 0.192, 0.192, 0.192, 0.192, 0.192},
		{0.137, 0.154, 0.169, 0.175, 0.178, 0.178, 0.178},
		{0.131, 0.141, 0.156, 0.167, 0.171, 0.171, 0.171},
		{0.127, 0.132, 0.145, 0.157, 0.163, 0.164, 0.166},
		{0.12, 0.122, 0.132, 0.145, 0.155, 0.159, 0.159},
		{0.112, 0.113, 0.117, 0.125, 0.135, 0.145, 0.149},
		{0.097, 0.1, 0.1, 0.1, 0.11, 0.12, 0.132}}
	Private Shared ReadOnly TownTc(,) As Double = {
		{0.695, 0.653, 0.619, 0.596, 0.576, 0.562},
		{0.846, 0.795, 0.754, 0.725, 0.701, 0.684},
		{0.929, 0.873, 0.828, 0.796, 0.77, 0.751},
		{0.969, 0.911, 0.863, 0.831, 0.803, 0.783},
		{0.984, 0.935, 0.886, 0.853, 0.824, 0.804},
		{0.984, 0.965, 0.915, 0.88, 0.851, 0.83},
		{0.984, 0.984, 0.947, 0.912, 0.881, 0.859},
		{0.984, 0.984, 0.984, 0.948, 0.917, 0.894}}
	Private Shared ReadOnly TownTt(,) As Double = {
		{1.92, 1.93, 1.93, 1.93, 1.93, 1.93},
		{1.41, 1.6, 1.63, 1.63, 1.63, 1.63},
		{1.16, 1.34, 1.5, 1.52, 1.52, 1.52},
		{1.04, 1.22, 1.38, 1.47, 1.47, 1.47},
		{1.0, 1.17, 1.35, 1.44, 1.45, 1.45},
		{1.0, 1.06, 1.21, 1.33, 1.43, 1.43},
		{1.0, 1.0, 1.12, 1.24, 1.38, 1.42},
		{1.0, 1.0, 1.0, 1.14, 1.28, 1.38}}

	''' <summary>
	''' Works out every result from the current inputs. Per direction: Sa = 1 + 0.001 × altitude
	''' (the base of a significant hill in topography mode, else the site); Sh = 1.6 ψ s from the
	''' hill; He = max(H - Hd, 0.4 H) with Hd from the upwind buildings in town; Sc, St, Tc, Tt from
	''' the tables; Sb = Sc Tc (1 + gt St Tt + Sh) with gust peak factor gt = 3.44 - 0.42 ln(a/5)
	''' for a ≥ 5 m; Ca = ((1 + gt St Tt + Sh) / (1 + 3.44 St Tt + Sh))²; Ve = Vb Sa Sd Ss Sp Sb
	''' and q = 0.613 Ve².
	''' </summary>
	Public Sub Calculate()
		_sp = Math.Sqrt((5 - Math.Log(-Math.Log(1 - Risk))) / (5 - Math.Log(-Math.Log(0.98))))
		_ss = SeasonalFactor()
		Dim gt As Double = 3.44 - 0.42 * Math.Log(Math.Max(A, 5) / 5)
		For c As Integer = 0 To 11
			Dim slope As Double = TopographicSlopeAndLocation(c)
			Dim topographic As Boolean = TopogMode = 0 AndAlso slope > 0
			_sa(c) = 1 + 0.001 * If(topographic, _site.BaseAlt(c), _site.SiteAltitude)
			_sh(c) = If(topographic, 1.6 * slope, 0)
			_sd(c) = DirectionFactors(c)
			Dim town As Boolean = _site.InTown(c) > 0
			_zd(c) = If(town, DisplacementHeight(_site.ObsHt(c), _site.ObsSep(c)), 0)
			_he(c) = Math.Max(H - _zd(c), 0.4 * H)
			_sc(c) = Interpolate(FetchSc, _he(c), SeaDistances, _site.ToSea(c))
			_st(c) = Interpolate(TurbulenceSt, _he(c), SeaDistances, _site.ToSea(c))
			_tc(c) = If(town, Interpolate(TownTc, _he(c), TownDistances, _site.InTown(c)), 1)
			_tt(c) = If(town, Interpolate(TownTt, _he(c), TownDistances, _site.InTown(c)), 1)
			Dim gust As Double = _st(c) * _tt(c)
			_sb(c) = _sc(c) * _tc(c) * (1 + gt * gust + _sh(c))
			_ca(c) = ((1 + gt * gust + _sh(c)) / (1 + 3.44 * gust + _sh(c))) ^ 2
			Dim ve As Double = _site.BSVb * _sa(c) * _sd(c) * _ss * _sp * _sb(c)
			_gust(c) = If(Units = 1, 0.613 * ve ^ 2, ve)
		Next
	End Sub

	Private Function SeasonalFactor() As Double
		Dim first As Integer = StartMonth
		Dim months As Integer
		Select Case Season
			Case 0
				Return 1
			Case 1
				first = 9
				months = 6
			Case 2
				first = 3
				months = 6
			Case 3
				months = 4
			Case 4
				months = 2
			Case Else
				months = 1
		End Select
		Dim factor As Double = 0
		For m As Integer = first To first + months - 1
			factor = Math.Max(factor, MonthFactors(m Mod 12))
		Next
		Return factor
	End Function

	''' <summary>
	''' ψ × s for one direction: upwind slope ψ = Z/Lu (at most 0.3, with effective length Le = Lu,
	''' or Z/0.3 on steep slopes) times a location factor s that is 1 at the crest at ground
	''' level, falls off linearly to 0 at 1.5 Le upwind and at 2.5 Le (or the end of the downwind
	''' slope) downwind, and decays with height as exp(-2.5 H/Le). 0 where the slope is 0.05 or
	''' less, so the hill is not significant.
	''' </summary>
	Private Function TopographicSlopeAndLocation(ByVal c As Integer) As Double
		Dim z As Double = _site.CrestHt(c)
		Dim lu As Double = _site.UpwLen(c)
		If z <= 0 OrElse lu <= 0 OrElse z / lu <= 0.05 Then Return 0
		Dim le As Double = Math.Max(lu, z / 0.3)
		Dim x As Double = _site.CrestX(c)
		Dim reach As Double = If(x < 0, 1.5 * le, If(_site.DnwLen(c) > 0, Math.Min(_site.DnwLen(c), 2.5 * le), 2.5 * le))
		Dim s As Double = Math.Max(0, 1 - Math.Abs(x) / reach) * Math.Exp(-2.5 * H / le)
		Return Math.Min(z / lu, 0.3) * s
	End Function

	''' <summary>
	''' Displacement height Hd: 0.8 Ho for close buildings (spacing Xo ≤ 2 Ho), 1.2 Ho - 0.2 Xo up to
	''' Xo = 6 Ho, and 0 beyond.
	''' </summary>
	Private Shared Function DisplacementHeight(ByVal ho As Double, ByVal xo As Double) As Double
		If xo <= 2 * ho Then Return 0.8 * ho
		If xo < 6 * ho Then Return 1.2 * ho - 0.2 * xo
		Return 0
	End Function

	''' <summary>
	''' Reads a table at effective height he (linear between rows) and distance (linear in its
	''' logarithm between columns), both held to the table's range.
	''' </summary>
	Private Shared Function Interpolate(ByVal table(,) As Double, ByVal he As Double, ByVal distances() As Double, ByVal distance As Double) As Double
		Dim row As Integer, rowPart As Double, col As Integer, colPart As Double
		Locate(Heights, he, row, rowPart)
		Locate(Array.ConvertAll(distances, Function(d) Math.Log(d)), Math.Log(Math.Max(distance, distances(0))), col, colPart)
		Dim low As Double = table(row, col) + (table(row, col + 1) - table(row, col)) * colPart
		Dim high As Double = table(row + 1, col) + (table(row + 1, col + 1) - table(row + 1, col)) * colPart
		Return low + (high - low) * rowPart
	End Function

	Private Shared Sub Locate(ByVal keys() As Double, ByVal value As Double, ByRef index As Integer, ByRef part As Double)
		index = 0
		Do While index < keys.Length - 2 AndAlso value > keys(index + 1)
			index += 1
		Loop
		part = Math.Max(0, Math.Min(1, (value - keys(index)) / (keys(index + 1) - keys(index))))
	End Sub
#End Region

End Class

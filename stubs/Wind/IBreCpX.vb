Imports System.Globalization
Imports System.Linq
Imports System.Runtime.InteropServices

''' <summary>
''' Stand-in for the outside pressure-coefficient component (registered as
''' BreCp23XControl1.BreCp23X), which cannot be had here. It answers the external pressure
''' coefficient Cpe of one roof zone of a flat, mono-pitched, duo-pitched or hipped roof for the
''' wind angle, pitch and plan size set on it, from small coefficient tables of the BS 6399-2
''' standard-method kind (zone letters as the callers use them), interpolated on pitch or on the
''' eaves detail of a flat roof. Its licence members always refuse.
''' </summary>
<ProgId("BreCp23XControl1.BreCp23X")>
Public Class IBreCpX

#Region " Licence "
	Private ReadOnly _developerKey As Integer = New Random().Next(65000)

	Public ReadOnly Property licensed As Boolean
		Get
			Return False
		End Get
	End Property

	Public Property AuthorizeMode As Integer

	''' <summary>
	''' The challenge a developer password would answer; no password is ever accepted.
	''' </summary>
	Public Function getDeveloperKey() As Integer
		Return _developerKey
	End Function

	Public Sub setDeveloperPassword(ByVal password As String)
	End Sub

	Public Function Authorize() As Boolean
		Return False
	End Function
#End Region

#Region " Settings "
	''' <summary>
	''' Only the standard method (0) is known; Breadth and Depth always follow the wind angle.
	''' </summary>
	Public Property Method As Integer
	Public Property AutoBreadth As Boolean = True
	Public Property Reporting As Integer
#End Region

#Region " Building "
	''' <summary>
	''' Building type as numbered by the caller: 2 flat, 3 mono-pitched, 4 duo-pitched, 5 hipped
	''' roof; other types have no zones here.
	''' </summary>
	Public Property TypeIndex As Integer
	''' <summary>
	''' Wind angle in degrees: near 0 or 180 the wind blows across Dim_L (onto the low eaves of a
	''' mono-pitched roof at 0), near 90 or 270 across Dim_W.
	''' </summary>
	Public Property Theta As Double
	Public Property ZoneIndex As Integer
	''' <summary>
	''' Roof pitch in degrees; negative is a troughed duo-pitched roof, or a mono-pitched roof
	''' facing the other way.
	''' </summary>
	Public Property Roof_Pitch As Double
	Public Property Dim_L As Double
	Public Property Dim_W As Double
	Public Property Dim_H As Double
	Public Property Dim_gap As Double
	''' <summary>
	''' Flat-roof eaves detail: mansard slope in degrees, curved-eaves radius and parapet height
	''' in m; all 0 is sharp eaves.
	''' </summary>
	Public Property Eaves_Pitch As Double
	Public Property Eaves_Radius As Double
	Public Property Parapet_H As Double
	Public Property Barrel_r As Double
	Public Property Solidity As Double
	''' <summary>
	''' Picks the suction (lower) value where a zone has both a suction and a pressure value.
	''' </summary>
	Public Property Suction As Boolean

	Private ReadOnly Property AcrossLength As Boolean
		Get
			Return Quarter() Mod 2 = 0
		End Get
	End Property

	''' <summary>
	''' Crosswind breadth B and inwind depth D of the building for the wind angle.
	''' </summary>
	Public ReadOnly Property Breadth As Double
		Get
			Return If(AcrossLength, Dim_L, Dim_W)
		End Get
	End Property
	Public ReadOnly Property Depth As Double
		Get
			Return If(AcrossLength, Dim_W, Dim_L)
		End Get
	End Property
	''' <summary>
	''' Scaling length b: the breadth or twice the height, whichever is smaller.
	''' </summary>
	Public ReadOnly Property Scale_b As Double
		Get
			Return Math.Min(Breadth, 2 * Dim_H)
		End Get
	End Property
#End Region

#Region " Zones "
	''' <summary>
	''' True when ZoneIndex names a zone of this roof type at this wind angle.
	''' </summary>
	Public ReadOnly Property Valid As Boolean
		Get
			Dim key As Double
			Dim table As CpTable = ZoneTable(key)
			Return table IsNot Nothing AndAlso ZoneIndex >= 0 AndAlso ZoneIndex < table.Zones.Length AndAlso table.Zones(ZoneIndex) <> "x"
		End Get
	End Property

	Public ReadOnly Property ZoneString As String
		Get
			Dim key As Double
			Return If(Valid, ZoneTable(key).Zones(ZoneIndex), "")
		End Get
	End Property

	''' <summary>
	''' External pressure coefficient of the zone, or 0 for a zone that is not Valid.
	''' </summary>
	Public ReadOnly Property Cpe As Double
		Get
			If Not Valid Then Return 0
			Dim key As Double
			Dim table As CpTable = ZoneTable(key)
			Return table.Value(key, ZoneIndex, Suction)
		End Get
	End Property

	''' <summary>
	''' Wind angle to the nearest quarter: 0, 1, 2 or 3 for 0, 90, 180 and 270 degrees.
	''' </summary>
	Private Function Quarter() As Integer
		Return CInt(Math.Round(((Theta Mod 360 + 360) Mod 360) / 90)) Mod 4
	End Function

	''' <summary>
	''' The table for the roof type and wind angle, and the key to read it at: the pitch, or for a
	''' flat roof the parapet height or eaves radius over b, or the mansard slope.
	''' </summary>
	Private Function ZoneTable(ByRef key As Double) As CpTable
		Select Case TypeIndex
			Case 2
				If Parapet_H > 0 Then
					key = Parapet_H / Scale_b
					Return FlatParapet
				ElseIf Eaves_Radius > 0 Then
					key = Eaves_Radius / Scale_b
					Return FlatCurved
				End If
				key = Eaves_Pitch
				Return FlatMansard
			Case 3
				key = Math.Abs(Roof_Pitch)
				If Quarter() Mod 2 = 1 Then Return MonoAlong
				Return If((Quarter() = 0) = (Roof_Pitch >= 0), MonoLowEaves, MonoHighEaves)
			Case 4, 5
				key = Roof_Pitch
				Return If(Quarter() Mod 2 = 1, DuoAlong, DuoAcross)
		End Select
		Return Nothing
	End Function

	''' <summary>
	''' Coefficients by zone (columns, in zone-index order) and key (rows, first on each line).
	''' A cell "lo/hi" holds a suction and a pressure value; a single value serves both.
	''' </summary>
	Private Shared ReadOnly FlatParapet As New CpTable("A B C D", "0: -2.0 -1.4 -0.7 -0.2/0.2", "0.05: -1.4 -0.9 -0.7 -0.2/0.2", "0.1: -1.2 -0.8 -0.7 -0.2/0.2", "0.2: -1.0 -0.8 -0.7 -0.2/0.2")
	Private Shared ReadOnly FlatCurved As New CpTable("A B C D", "0: -2.0 -1.4 -0.7 -0.2/0.2", "0.05: -1.0 -1.2 -0.4 -0.2/0.2", "0.1: -0.7 -0.8 -0.3 -0.2/0.2", "0.2: -0.5 -0.5 -0.3 -0.2/0.2")
	Private Shared ReadOnly FlatMansard As New CpTable("A B C D", "0: -2.0 -1.4 -0.7 -0.2/0.2", "30: -1.0 -1.0 -0.3 -0.2/0.2", "45: -1.2 -1.3 -0.4 -0.2/0.2", "60: -1.3 -1.3 -0.5 -0.2/0.2")
	Private Shared ReadOnly MonoLowEaves As New CpTable("A B C", "0: -2.0 -1.4 -0.6/0.2", "5: -1.7/0 -1.2/0 -0.6/0", "15: -0.9/0.2 -0.8/0.2 -0.3/0.2", "30: -0.5/0.7 -1.5/0.7 -0.2/0.4", "45: 0/0.7 0/0.7 0/0.6", "60: 0.7 0.7 0.7", "75: 0.8 0.8 0.8")
	Private Shared ReadOnly MonoHighEaves As New CpTable("A B C", "0: -2.0 -1.4 -0.6/0.2", "5: -2.3 -1.3 -0.8", "15: -2.5 -1.3 -0.9", "30: -1.1 -0.8 -0.8", "45: -0.6 -0.5 -0.7", "60: -0.5 -0.5 -0.5", "75: -0.5 -0.5 -0.5")
	Private Shared ReadOnly MonoAlong As New CpTable("AL B C D AU", "0: -2.0 -1.4 -0.7 -0.2/0.2 -2.0", "5: -2.1 -1.8 -0.6 -0.5 -2.1", "15: -1.6 -1.9 -0.8 -0.7 -2.4", "30: -1.3 -1.5 -1.0 -0.8 -2.1", "45: -1.3 -1.4 -1.0 -0.9 -1.5", "60: -1.2 -1.2 -1.0 -0.7 -1.2", "75: -1.2 -1.2 -1.0 -0.5 -1.2")
	Private Shared ReadOnly DuoAcross As New CpTable("A B C x E F G",
		"-45: -0.6 -0.6 -0.8 x -1.0 -1.0 -0.7", "-30: -1.1 -0.8 -0.8 x -0.8 -0.8 -0.6", "-15: -2.5 -1.3 -0.9 x -0.7 -0.7 -0.5",
		"-5: -2.3 -1.2 -0.8 x -0.6/0.2 -0.6/0.2 -0.6/0.2", "5: -1.7/0 -1.2/0 -0.6/0 x -0.6/0.2 -0.6/0.2 -0.6/0.2",
		"15: -0.9/0.2 -0.8/0.2 -0.3/0.2 x -1.0/0 -1.0/0 -0.4/0", "30: -0.5/0.7 -0.5/0.7 -0.2/0.4 x -0.5/0 -0.5/0 -0.4/0",
		"45: 0/0.7 0/0.7 0/0.6 x -0.3/0 -0.3/0 -0.2/0", "60: 0.7 0.7 0.7 x -0.3 -0.3 -0.2", "75: 0.8 0.8 0.8 x -0.3 -0.3 -0.2")
	Private Shared ReadOnly DuoAlong As New CpTable("A B C D",
		"-45: -1.4 -1.2 -1.0 -0.9", "-30: -1.5 -1.2 -1.0 -0.9", "-15: -1.9 -1.2 -0.8 -0.8", "-5: -1.8 -1.2 -0.7 -0.6",
		"5: -1.6 -1.3 -0.7 -0.6", "15: -1.3 -1.3 -0.6 -0.5", "30: -1.1 -1.4 -0.8 -0.5", "45: -1.1 -1.4 -0.9 -0.5",
		"60: -1.1 -1.2 -0.8 -0.5", "75: -1.1 -1.2 -0.8 -0.5")

	Private NotInheritable Class CpTable
		''' <summary>
		''' Zone letters by zone index; "x" marks an index with no zone, which is not Valid.
		''' </summary>
		Public ReadOnly Zones() As String
		Private ReadOnly _keys As New List(Of Double)
		Private ReadOnly _cells As New List(Of String())

		Public Sub New(ByVal zones As String, ByVal ParamArray rows() As String)
			Me.Zones = zones.Split(" "c)
			For Each row As String In rows
				Dim parts() As String = row.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
				_keys.Add(Double.Parse(parts(0).TrimEnd(":"c), CultureInfo.InvariantCulture))
				_cells.Add(parts.Skip(1).ToArray())
			Next
		End Sub

		''' <summary>
		''' The zone's value at key, linear between the rows either side and held at the first
		''' and last rows beyond them.
		''' </summary>
		Public Function Value(ByVal key As Double, ByVal zone As Integer, ByVal suction As Boolean) As Double
			Dim i As Integer = 0
			Do While i < _keys.Count - 2 AndAlso key > _keys(i + 1)
				i += 1
			Loop
			Dim part As Double = Math.Max(0, Math.Min(1, (key - _keys(i)) / (_keys(i + 1) - _keys(i))))
			Return Cell(i, zone, suction) * (1 - part) + Cell(i + 1, zone, suction) * part
		End Function

		Private Function Cell(ByVal row As Integer, ByVal zone As Integer, ByVal suction As Boolean) As Double
			Dim values() As String = _cells(row)(zone).Split("/"c)
			Return Double.Parse(If(suction, values(0), values(values.Length - 1)), CultureInfo.InvariantCulture)
		End Function
	End Class
#End Region

End Class

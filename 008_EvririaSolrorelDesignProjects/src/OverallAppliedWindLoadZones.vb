Imports System.IO
Imports System.ComponentModel

''' <summary>
''' Rebuilds, for one frame and one face, a list of roof zones, each carrying its geometry, its
''' external and internal applied loads, and the worst net pressure and suction found by
''' combining them. The list is exposed to Windows Forms binding as five read-only columns.
''' </summary>
Public Class OverallAppliedWindLoadZones
	Inherits CollectionBase : Implements ITypedList, IBindingList

#Region " CONSTRUCTORS "

	''' <summary>
	''' Leaves Parent as Nothing; use the other constructor or set Parent to link an owner.
	''' </summary>
	Public Sub New()
		_parent = Nothing
	End Sub
	Public Sub New(ByVal parent As Object)
		Me.New()
		Me._parent = parent
	End Sub

#End Region

#Region " PROPERTIES "

	''' <summary>
	''' XmlIgnore keeps this untyped back-reference out of XML serialization, so only the zones
	''' themselves are written.
	''' </summary>
	<Xml.Serialization.XmlIgnore()> _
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
	''' Typed indexer over the CollectionBase list; an index outside 0 to Count-1 throws rather
	''' than returning Nothing.
	''' </summary>
	Public Default ReadOnly Property Item(ByVal index As Integer) As OverallAppliedWindLoadZone
		Get
			Return DirectCast(List(index), OverallAppliedWindLoadZone)
		End Get
	End Property

#End Region

#Region " ADD/REMOVE "

	''' <summary>
	''' Sets the zone's Parent to this collection before storing it, so every zone in the list
	''' points back here even if it was built with another owner; returns the new item's index.
	''' </summary>
	Public Function Add(ByVal value As OverallAppliedWindLoadZone) As Integer
		value.Parent = Me
		Return List.Add(value)
	End Function

#End Region

#Region " CALCULATE OVERALL APPLIED LOADS "

	''' <summary>
	''' Discards the current zones and builds one per roof external-pressure zone of the given
	''' frame and face, in the same order. frameNumber is 1-based: frame 1 reads element 0 of
	''' each per-frame collection. Internal coefficients are taken per face, so every zone on
	''' the face shares the same internal loads and the same enclosed-building flag.
	''' </summary>
	Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer, ByVal face As Project.Faces)

		' BUILDING INFORMATION ...
		Dim buildingDimensionsFrame As BuildingDimensionsFrame = parentProject.BuildingDimensions.BuildingDimensionsFrames(frameNumber - 1)
		Dim buildingFrameCount As Integer = parentProject.BuildingDimensions.NumberOfFrames

		' PRESSURE COEFFICIENTS ...
		Dim internalPressureCoefficientFrame As InternalPressureCoefficientFrame = parentProject.InternalPressureCoefficients.InternalPressureCoefficientFrames(frameNumber - 1)
			Dim internalPressureCoefficientFace As InternalPressureCoefficientFace = internalPressureCoefficientFrame.InternalPressureCoefficientFaces(face) ' NOTE - All pressure coefficients (wall faces, roof faces except end faces) are applicable to all frames, but only on a face-by-face basis.
			' When True, the positive internal load is always combined in both net-load
			' functions, even where its coefficient is zero.
			Dim enclosedBuilding_NoPositiveInternalPressure As Boolean = internalPressureCoefficientFrame.EnclosedBuilding_NoPositiveInternalPressure

		' Clearing first makes repeated calls replace rather than append, so the list always
		' mirrors a single frame and face.
		Clear()

		Dim externalPressureCoefficientZone As ExternalPressureCoefficientZone
		Dim overallAppliedWindLoadZone As OverallAppliedWindLoadZone
			' Geometry and labels are copied field by field from the external zone; the two
			' net loads are then derived from that zone and the face's internal coefficients.
			For Each externalPressureCoefficientZone In parentProject.ExternalPressureCoefficients.RoofExternalPressureCoefficientFrames(frameNumber - 1).ExternalPressureCoefficientFaces(face).ExternalPressureCoefficientZones
				overallAppliedWindLoadZone = New OverallAppliedWindLoadZone(Me)
				overallAppliedWindLoadZone.ZoneIndex = externalPressureCoefficientZone.ZoneIndex
				overallAppliedWindLoadZone.ZoneString = externalPressureCoefficientZone.ZoneString
				overallAppliedWindLoadZone.ZoneDimensions = externalPressureCoefficientZone.ZoneDimensions
				overallAppliedWindLoadZone.Theta_degrees = externalPressureCoefficientZone.Theta_degrees
				overallAppliedWindLoadZone.Dim_L = externalPressureCoefficientZone.Dim_L
				overallAppliedWindLoadZone.Dim_W = externalPressureCoefficientZone.Dim_W
				overallAppliedWindLoadZone.Dim_H = externalPressureCoefficientZone.Dim_H
				overallAppliedWindLoadZone.Dim_gap = externalPressureCoefficientZone.Dim_gap
				overallAppliedWindLoadZone.ExternalAppliedLoads = externalPressureCoefficientZone.ExternalAppliedLoads
				overallAppliedWindLoadZone.InternalAppliedLoads = internalPressureCoefficientFace.InternalAppliedLoads
				' Pressure and suction are computed separately from the same inputs: one keeps
				' the largest positive combination, the other the most negative.
				overallAppliedWindLoadZone.OverallAppliedLoad_Pressure = OverallAppliedLoad_Pressure(externalPressureCoefficientZone, internalPressureCoefficientFace, enclosedBuilding_NoPositiveInternalPressure)
				overallAppliedWindLoadZone.OverallAppliedLoad_Suction = OverallAppliedLoad_Suction(externalPressureCoefficientZone, internalPressureCoefficientFace, enclosedBuilding_NoPositiveInternalPressure)
				Add(overallAppliedWindLoadZone)
			Next externalPressureCoefficientZone
		End Sub

	''' <summary>
	''' Returns the largest net load (external minus internal) over the four external/internal
	''' pairings whose coefficients are both non-zero, and never less than 0. Example: cpe
	''' pressure load 0.5, cpe suction load 0.8, cpi pressure load 0.2, cpi suction load 0.3;
	''' the suction loads flip to -0.8 and -0.3, giving A 0.3, B 0.8, C -1.0, D -0.5, so the
	''' result is 0.8.
	''' </summary>
	Private Function OverallAppliedLoad_Pressure(ByVal externalPressureCoefficientZone As ExternalPressureCoefficientZone, ByVal internalPressureCoefficientFace As InternalPressureCoefficientFace, ByVal enclosedBuilding_NoPositiveInternalPressure As Boolean) As Double
		Dim returnValue As Double
		Dim overallAppliedLoadPressure As Double = 0.0
		Dim cpe_Pressure As Double = 0.0
		Dim cpe_Suction As Double = 0.0
		Dim cpi_Pressure As Double = 0.0
		Dim cpi_Suction As Double = 0.0
		Dim cpe_Pressure_NotZero As Boolean = False
		Dim cpe_Suction_NotZero As Boolean = False
		Dim cpi_Pressure_NotZero As Boolean = False
		Dim cpi_Suction_NotZero As Boolean = False

			With externalPressureCoefficientZone
				' The three-section format gives an empty string for a zero coefficient, so a
				' side with no coefficient is left out of every pairing instead of taking part
				' as 0. The flag tests the coefficient, but the value kept is the applied
				' load.
				If Format(.ExternalCoefficientFactor_Cpe_Pressure, "+0.000;-0.000;#").Trim <> "" Then
					cpe_Pressure = .ExternalAppliedLoad_Pressure
					cpe_Pressure_NotZero = True
				End If
				If Format(.ExternalCoefficientFactor_Cpe_Suction, "+0.000;-0.000;#").Trim <> "" Then
					' Reverse the sign of cpe_Suction (due to the way the information is "structured" in the XLS spreadsheet - note Germany requirements remain UNCHANGED!) ...
					cpe_Suction = ReverseSign(.ExternalAppliedLoad_Suction)
					cpe_Suction_NotZero = True
				End If
			End With

			With internalPressureCoefficientFace
				' Or forces the positive internal load in when the enclosed-building flag is
				' set, whatever its coefficient; both operands are always evaluated.
				If enclosedBuilding_NoPositiveInternalPressure Or Format(.InternalCoefficientFactor_Cpi_Pressure, "+0.000;-0.000;#").Trim <> "" Then
					cpi_Pressure = .InternalAppliedLoad_Pressure
					cpi_Pressure_NotZero = True
				End If
				If Format(.InternalCoefficientFactor_Cpi_Suction, "+0.000;-0.000;#").Trim <> "" Then
					' Reverse the sign of cpi_Suction (due to the way the information is "structured" in the XLS spreadsheet - note Germany requirements remain UNCHANGED!) ...
					cpi_Suction = ReverseSign(.InternalAppliedLoad_Suction)
					cpi_Suction_NotZero = True
				End If
			End With

		' Case A ...
		If cpe_Pressure_NotZero And cpi_Pressure_NotZero Then
			' Each case updates a running maximum seeded at 0.0, so a negative combination can
			' never become the result, and a zone where no pair is valid yields 0.
			returnValue = cpe_Pressure - cpi_Pressure
			If returnValue > overallAppliedLoadPressure Then
				overallAppliedLoadPressure = returnValue
			End If
		End If

		' Case B ...
		If cpe_Pressure_NotZero And cpi_Suction_NotZero Then
			returnValue = cpe_Pressure - cpi_Suction
			If returnValue > overallAppliedLoadPressure Then
				overallAppliedLoadPressure = returnValue
			End If
		End If

		' Case C ...
		If cpe_Suction_NotZero And cpi_Pressure_NotZero Then
			returnValue = cpe_Suction - cpi_Pressure
			If returnValue > overallAppliedLoadPressure Then
				overallAppliedLoadPressure = returnValue
			End If
		End If

		' Case D ...
		If cpe_Suction_NotZero And cpi_Suction_NotZero Then
			returnValue = cpe_Suction - cpi_Suction
			If returnValue > overallAppliedLoadPressure Then
				overallAppliedLoadPressure = returnValue
			End If
		End If

		Return overallAppliedLoadPressure

	End Function

	''' <summary>
	''' Mirrors OverallAppliedLoad_Pressure with the comparison reversed, returning the most
	''' negative of the same four combinations and never more than 0. With the example values
	''' given there, the candidates 0.3, 0.8, -1.0 and -0.5 give -1.0.
	''' </summary>
	Private Function OverallAppliedLoad_Suction(ByVal externalPressureCoefficientZone As ExternalPressureCoefficientZone, ByVal internalPressureCoefficientFace As InternalPressureCoefficientFace, ByVal enclosedBuilding_NoPositiveInternalPressure As Boolean) As Double
		Dim returnValue As Double
		Dim overallAppliedLoadSuction As Double = 0.0
		Dim cpe_Pressure As Double = 0.0
		Dim cpe_Suction As Double = 0.0
		Dim cpi_Pressure As Double = 0.0
		Dim cpi_Suction As Double = 0.0
		Dim cpe_Pressure_NotZero As Boolean = False
		Dim cpe_Suction_NotZero As Boolean = False
		Dim cpi_Pressure_NotZero As Boolean = False
		Dim cpi_Suction_NotZero As Boolean = False

			With externalPressureCoefficientZone
				If Format(.ExternalCoefficientFactor_Cpe_Pressure, "+0.000;-0.000;#").Trim <> "" Then
					cpe_Pressure = .ExternalAppliedLoad_Pressure
					cpe_Pressure_NotZero = True
				End If
				If Format(.ExternalCoefficientFactor_Cpe_Suction, "+0.000;-0.000;#").Trim <> "" Then
					' Reverse the sign of cpe_Suction (due to the way the information is "structured" in the XLS spreadsheet - note Germany requirements remain UNCHANGED!) ...
					cpe_Suction = ReverseSign(.ExternalAppliedLoad_Suction)
					cpe_Suction_NotZero = True
				End If
			End With

			With internalPressureCoefficientFace
				' Same inclusion rules as the pressure function; the two must stay in step, or
				' the pressure and suction for a zone would be drawn from different
				' combinations.
				If enclosedBuilding_NoPositiveInternalPressure Or Format(.InternalCoefficientFactor_Cpi_Pressure, "+0.000;-0.000;#").Trim <> "" Then
					cpi_Pressure = .InternalAppliedLoad_Pressure
					cpi_Pressure_NotZero = True
				End If
				If Format(.InternalCoefficientFactor_Cpi_Suction, "+0.000;-0.000;#").Trim <> "" Then
					' Reverse the sign of cpi_Suction (due to the way the information is "structured" in the XLS spreadsheet - note Germany requirements remain UNCHANGED!) ...
					cpi_Suction = ReverseSign(.InternalAppliedLoad_Suction)
					cpi_Suction_NotZero = True
				End If
			End With

		' Case A ...
		If cpe_Pressure_NotZero And cpi_Pressure_NotZero Then
			' Seeded at 0.0 and lowered only by smaller values, so any positive combination is
			' ignored here.
			returnValue = cpe_Pressure - cpi_Pressure
			If returnValue < overallAppliedLoadSuction Then
				overallAppliedLoadSuction = returnValue
			End If
		End If

		' Case B ...
		If cpe_Pressure_NotZero And cpi_Suction_NotZero Then
			returnValue = cpe_Pressure - cpi_Suction
			If returnValue < overallAppliedLoadSuction Then
				overallAppliedLoadSuction = returnValue
			End If
		End If

		' Case C ...
		If cpe_Suction_NotZero And cpi_Pressure_NotZero Then
			returnValue = cpe_Suction - cpi_Pressure
			If returnValue < overallAppliedLoadSuction Then
				overallAppliedLoadSuction = returnValue
			End If
		End If

		' Case D ...
		If cpe_Suction_NotZero And cpi_Suction_NotZero Then
			returnValue = cpe_Suction - cpi_Suction
			If returnValue < overallAppliedLoadSuction Then
				overallAppliedLoadSuction = returnValue
			End If
		End If

		Return overallAppliedLoadSuction

	End Function

	''' <summary>
	''' Used on suction loads only, turning them negative so the same external-minus-internal
	''' subtraction works for every pairing.
	''' </summary>
	Private Function ReverseSign(ByVal value As Double) As Double
		Return -value
	End Function

#End Region

#Region " ITypedList IMPLEMENTATION "

	''' <summary>
	''' Defines the bound columns as exactly these five properties of
	''' OverallAppliedWindLoadZone, in this order, whatever listAccessors holds. Each name must
	''' match a public property there, so renaming that property stops it being found here.
	''' </summary>
	Function GetItemProperties(ByVal listAccessors() As PropertyDescriptor) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties

		Dim propertyDescriptorCollection As New PropertyDescriptorCollection(Nothing)

		Dim propertyDescriptor As PropertyDescriptor

		Dim propertyDescriptor_ZoneString As PropertyDescriptor = Nothing
		Dim propertyDescriptor_ZoneDimensionsString As PropertyDescriptor = Nothing

		Dim propertyDescriptor_ExternalAppliedLoads As PropertyDescriptor = Nothing
		Dim propertyDescriptor_InternalAppliedLoads As PropertyDescriptor = Nothing
		Dim propertyDescriptor_OverallAppliedLoads As PropertyDescriptor = Nothing
			' Scanning all properties and picking them by name lets the column order below be
			' fixed independently of declaration order.
			For Each propertyDescriptor In TypeDescriptor.GetProperties(GetType(OverallAppliedWindLoadZone))
				Select Case propertyDescriptor.Name
					Case "ZoneString"
						propertyDescriptor_ZoneString = propertyDescriptor
					Case "ZoneDimensionsString"
						propertyDescriptor_ZoneDimensionsString = propertyDescriptor
					Case "ExternalAppliedLoads"
						propertyDescriptor_ExternalAppliedLoads = propertyDescriptor
					Case "InternalAppliedLoads"
						propertyDescriptor_InternalAppliedLoads = propertyDescriptor
					Case "OverallAppliedLoads"
						propertyDescriptor_OverallAppliedLoads = propertyDescriptor
					Case Else
						' do nothing ...
				End Select
			Next propertyDescriptor

		' Insertion order here is the column order a bound grid shows.
		propertyDescriptorCollection.Add(propertyDescriptor_ZoneString)
		propertyDescriptorCollection.Add(propertyDescriptor_ZoneDimensionsString)

		propertyDescriptorCollection.Add(propertyDescriptor_ExternalAppliedLoads)
		propertyDescriptorCollection.Add(propertyDescriptor_InternalAppliedLoads)
		propertyDescriptorCollection.Add(propertyDescriptor_OverallAppliedLoads)

		Return propertyDescriptorCollection

	End Function

	''' <summary>
	''' The same fixed name is returned for any accessor list.
	''' </summary>
	Function GetListName(ByVal listAccessors() As PropertyDescriptor) As String Implements ITypedList.GetListName

		Return "OverallAppliedWindLoadZones"

	End Function

#End Region

#Region " IBindingList IMPLEMENTATION "

	Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
	End Sub

	Function AddNew() As Object Implements IBindingList.AddNew
	End Function

	''' <summary>
	''' AllowEdit, AllowNew and AllowRemove all return False, so bound controls treat the list
	''' as read-only; rows change only through Calculate.
	''' </summary>
	ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
		Get
			Return False
		End Get
	End Property

	ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
		Get
			Return False
		End Get
	End Property

	ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
		Get
			Return False
		End Get
	End Property

	Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
	End Sub

	Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
	End Function

	ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
		Get
		End Get
	End Property

	Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged

	Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
	End Sub

	Sub RemoveSort() Implements IBindingList.RemoveSort
	End Sub

	ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
		Get
		End Get
	End Property

	ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
		Get
		End Get
	End Property

	''' <summary>
	''' Returning False tells binders not to rely on ListChanged; a view must be rebound to show
	''' rows produced by a later Calculate.
	''' </summary>
	ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
		Get
			Return False
		End Get
	End Property

	ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Searching and sorting are reported as unsupported, so binders that honour these flags do
	''' not call Find, ApplySort or the index members.
	''' </summary>
	ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
		Get
			Return False
		End Get
	End Property

#End Region

#Region " LOGGER "

	''' <summary>
	''' Appends one timestamped line to a log named after the current user and today's date, in
	''' the entry executable's folder. The file is opened and closed on every call, so each line
	''' is written out when the call returns.
	''' </summary>
	Private Sub Log(ByVal logText As String)
		Dim streamWriter As New StreamWriter(ApplicationStartupPath & "\" & Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
		streamWriter.WriteLine(Now.ToString & " : " & logText)
		streamWriter.Close()
	End Sub

	''' <summary>
	''' Gives the folder of the process's entry assembly, not the current working directory.
	''' </summary>
	Private Function ApplicationStartupPath() As String
		Return Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location)
	End Function

#End Region

End Class

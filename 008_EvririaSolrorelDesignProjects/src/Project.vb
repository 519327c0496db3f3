Imports System.IO
Imports System.Xml.Serialization
Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections

''' <summary>
''' Project model that XmlSerializer writes and reads as a whole, with a static slot holding the
''' current project. Load replaces the current project in that slot; Save writes whichever instance
''' it is called on.
''' </summary>
Public NotInheritable Class Project
	Implements System.IComparable

#Region "CONSTANTS/STRUCTURES/ENUMS"
	''' <summary>
	''' Top of the progress scale for UpdateBayPurlins. The per-frame interval there starts from the
	''' same 1000, so the increments add up to this value when every bay has purlins.
	''' </summary>
	Private Const _statusMaximum As Integer = 1000

	Public Enum Faces
		Face1
		Face2
		Face3
		Face4
	End Enum
#End Region

#Region "EVENTS/EVENT ARGS"
	''' <summary>
	''' Load and Save are Shared, so they can only report through shared events. Progress moves
	''' through 0, 25, 50, 75 and 100.
	''' </summary>
	Public Shared Event LoadStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer) 'not a public sub, because we need to be able to call it from the SolrorelPortalApplication class
	Public Shared Event SaveStatusUpdate(ByVal statusText As String, ByVal statusProgress As Integer)
	''' <summary>
	''' Declared Shared even though it is raised by an instance, so a handler receives updates from
	''' every Project and must use sender to tell them apart.
	''' </summary>
	Public Shared Event StatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)
	Protected Sub OnStatusUpdate(ByVal e As StatusUpdateEventArgs)
		RaiseEvent StatusUpdate(Me, e)
	End Sub
	Public Class StatusUpdateEventArgs
		Inherits EventArgs

		Public Property StatusText As String
		Public Property ProgressValue As Integer

		Public Sub New()
		End Sub

		Public Sub New(ByVal statusText As String, ByVal progressValue As Integer)
			Me.New()
			Me.StatusText = statusText
			Me.ProgressValue = progressValue
		End Sub
	End Class

	''' <summary>
	''' Shared like StatusUpdate. It is raised only by the IsDesignDirty setter.
	''' </summary>
	Public Shared Event IsDesignDirtyChanged(ByVal sender As Object, ByVal e As IsDesignDirtyChangedEventArgs)
	Protected Sub OnIsDesignDirtyChanged(ByVal e As IsDesignDirtyChangedEventArgs)
		RaiseEvent IsDesignDirtyChanged(Me, e)
	End Sub
	Public Class IsDesignDirtyChangedEventArgs
		Inherits EventArgs

		Public Property OldValue As Boolean
		Public Property NewValue As Boolean

		Public Sub New()
		End Sub

		Public Sub New(ByVal oldValue As Boolean, ByVal newValue As Boolean)
			Me.New()
			Me.OldValue = oldValue
			Me.NewValue = newValue
		End Sub
	End Class
#End Region

#Region "VARIABLES AND PROPERTIES"
	''' <summary>
	''' Backing field for the current project. Load assigns it, and GetSharedInstance fills it on
	''' demand.
	''' </summary>
	Private Shared _sharedInstance As Project
	Public Shared Property SharedInstance As Project
		Get
			Return _sharedInstance
		End Get
		Set(value As Project)
			_sharedInstance = value
		End Set
	End Property
	''' <summary>
	''' Unlike SharedInstance, this never returns Nothing. The first access without a loaded project
	''' builds a default Project, with all of its parts created by the constructor.
	''' </summary>
	Public Shared ReadOnly Property GetSharedInstance As Project
		Get
			If _sharedInstance Is Nothing Then
				_sharedInstance = New Project
			End If
			Return _sharedInstance
		End Get
	End Property

    ''' <summary>
    ''' As a public read/write property it is written into the XML, but Load overwrites it with the
    ''' path actually read, and Save overwrites it with the target path.
    ''' </summary>
    Private _projectPath As String = ""

    Public Property ProjectPath() As String
        Get
            Return _projectPath
        End Get
        Set(ByVal value As String)
            _projectPath = value
        End Set
    End Property

    Private _portalTransferPath As String = ""
    Public Property PortalTransferPath() As String
        Get
            Return _portalTransferPath
        End Get
        Set(ByVal value As String)
            _portalTransferPath = value
        End Set
    End Property

	''' <summary>
	''' Among the setters in this class, JobNumber's is the one that sets this flag when it changes
	''' a value.
	''' </summary>
	Private _dirty As Boolean = False
	Public Property Dirty() As Boolean
		Get
			Return _dirty
		End Get
		Set(ByVal value As Boolean)
			_dirty = value
		End Set
	End Property

	Private _jobNumber As String = ""
	Public Property JobNumber() As String
		Get
			Return _jobNumber
		End Get
		Set(ByVal value As String)
			' Only a real change marks the project dirty. Assigning the same job number again
			' leaves Dirty as it was.
			If value <> _jobNumber Then
				_jobNumber = value
				_dirty = True
			End If
		End Set
	End Property

	Private _title As String = ""
	Public Property Title() As String
		Get
			Return _title
		End Get
		Set(ByVal value As String)
			_title = value
		End Set
	End Property

	Private _structure As String = ""
	Public Property [Structure]() As String
		Get
			Return _structure
		End Get
		Set(ByVal value As String)
			_structure = value
		End Set
	End Property

	Private _engineer As String = ""
	Public Property Engineer() As String
		Get
			Return _engineer
		End Get
		Set(ByVal value As String)
			_engineer = value
		End Set
	End Property

	Private _client As String = ""
	Public Property Client() As String
		Get
			Return _client
		End Get
		Set(ByVal value As String)
			_client = value
		End Set
	End Property

	Private _notes As String = ""
	Public Property Notes() As String
		Get
			Return _notes
		End Get
		Set(ByVal value As String)
			_notes = value
		End Set
	End Property

	''' <summary>
	''' Nothing for a Date is DateTime.MinValue. Save treats that value as never saved and stamps
	''' the creation time then.
	''' </summary>
	Private _created As Date = Nothing
	Public Property Created() As Date
		Get
			Return _created
		End Get
		Set(ByVal value As Date)
			_created = value
		End Set
	End Property

	Private _lastModified As Date = Nothing
	Public Property LastModified() As Date
		Get
			Return _lastModified
		End Get
		Set(ByVal value As Date)
			_lastModified = value
		End Set
	End Property


    ''' <summary>
    ''' Each part's setter points value.Parent at this project before storing it, so the part can
    ''' reach its sibling data through the project. Assigning Nothing throws at value.Parent.
    ''' </summary>
    Private _buildingDimensions As BuildingDimensions
    Public Property BuildingDimensions() As BuildingDimensions
        Get
            Return _buildingDimensions
        End Get
        Set(ByVal value As BuildingDimensions)
            value.Parent = Me
            _buildingDimensions = value
        End Set
    End Property


    Private _site As Site
    Public Property Site() As Site
        Get
            Return _site
        End Get
        Set(ByVal value As Site)
            value.Parent = Me
            _site = value
        End Set
    End Property


    Private _dynamicPressures As DynamicPressures
    Public Property DynamicPressures() As DynamicPressures
        Get
            Return _dynamicPressures
        End Get
        Set(ByVal value As DynamicPressures)
            value.Parent = Me
            _dynamicPressures = value
        End Set
    End Property

    Private _externalPressureCoefficients As ExternalPressureCoefficients
    Public Property ExternalPressureCoefficients() As ExternalPressureCoefficients
        Get
            Return _externalPressureCoefficients
        End Get
        Set(ByVal value As ExternalPressureCoefficients)
            value.Parent = Me
            _externalPressureCoefficients = value
        End Set
    End Property

    Private _internalPressureCoefficients As InternalPressureCoefficients
    Public Property InternalPressureCoefficients() As InternalPressureCoefficients
        Get
            Return _internalPressureCoefficients
        End Get
        Set(ByVal value As InternalPressureCoefficients)
            value.Parent = Me
            _internalPressureCoefficients = value
        End Set
    End Property

    Private _overallAppliedWindLoads As OverallAppliedWindLoads
    Public Property OverallAppliedWindLoads() As OverallAppliedWindLoads
        Get
            Return _overallAppliedWindLoads
        End Get
        Set(ByVal value As OverallAppliedWindLoads)
            value.Parent = Me
            _overallAppliedWindLoads = value
        End Set
    End Property

    Private _loadFactors As LoadFactors
    Public Property LoadFactors() As LoadFactors
        Get
            Return _loadFactors
        End Get
        Set(ByVal value As LoadFactors)
            value.Parent = Me
            _loadFactors = value
        End Set
    End Property

    Private _loadCombinations As LoadCombinations
    Public Property LoadCombinations() As LoadCombinations
        Get
            Return _loadCombinations
        End Get
        Set(ByVal value As LoadCombinations)
            value.Parent = Me
            _loadCombinations = value
        End Set
    End Property

    Private _generalLoads As GeneralLoads
    Public Property GeneralLoads() As GeneralLoads
        Get
            Return _generalLoads
        End Get
        Set(ByVal value As GeneralLoads)
            value.Parent = Me
            _generalLoads = value
        End Set
    End Property

    Private _snowLoadCases As SnowLoadCases
    Public Property SnowLoadCases() As SnowLoadCases
        Get
            Return _snowLoadCases
        End Get
        Set(ByVal value As SnowLoadCases)
            value.Parent = Me
            _snowLoadCases = value
        End Set
    End Property


	''' <summary>
	''' Independent of Dirty. The setter raises IsDesignDirtyChanged only when the value actually
	''' changes, passing the old and new values.
	''' </summary>
	Private _isDesignDirty As Boolean = False
	Public Property IsDesignDirty() As Boolean
		Get
			Return _isDesignDirty
		End Get
		Set(ByVal value As Boolean)
			If value <> _isDesignDirty Then
				Dim oldValue As Boolean = _isDesignDirty
				_isDesignDirty = value
				Me.OnIsDesignDirtyChanged(New IsDesignDirtyChangedEventArgs(oldValue, _isDesignDirty))
			End If
		End Set
	End Property
#End Region

#Region "CONSTRUCTORS"
    ''' <summary>
    ''' Assigning through the property setters rather than the fields gives every new part its
    ''' Parent. XmlSerializer needs this public parameterless constructor to create the instance
    ''' during Load.
    ''' </summary>
    Public Sub New()
        Me.BuildingDimensions = New BuildingDimensions
        Me.Site = New Site
        Me.DynamicPressures = New DynamicPressures
        Me.ExternalPressureCoefficients = New ExternalPressureCoefficients
        Me.InternalPressureCoefficients = New InternalPressureCoefficients
        Me.OverallAppliedWindLoads = New OverallAppliedWindLoads
        Me.LoadFactors = New LoadFactors
        Me.LoadCombinations = New LoadCombinations
        Me.GeneralLoads = New GeneralLoads
        Me.SnowLoadCases = New SnowLoadCases
    End Sub
#End Region

#Region "METHODS"
	''' <summary>
	''' Returns Nothing when the file is missing. Otherwise it upgrades the file in place,
	''' deserializes it into _sharedInstance and repairs purlin data before returning that same
	''' instance.
	''' </summary>
	Public Shared Function Load(ByVal projectPath As String) As Project
		If File.Exists(projectPath) Then
			RaiseEvent LoadStatusUpdate("Loading project", 0)

			Dim hasEntriesForSpanB As Boolean = False
			' Must run before the stream is opened, because it rewrites the file on disk. It also
			' reports through hasEntriesForSpanB whether the text already contained span-B fields.
			UpgradeProjectFile(projectPath, hasEntriesForSpanB)

			' FileShare.Read lets other readers open the file while it is deserialized, but blocks
			' writers.
			Dim fs As New FileStream(projectPath, FileMode.Open, FileAccess.Read, FileShare.Read)
			Try

			RaiseEvent LoadStatusUpdate("Loading project", 25)

			Dim xmlSerializer As New XmlSerializer(GetType(Project))

			RaiseEvent LoadStatusUpdate("Loading project", 50)

			_sharedInstance = DirectCast(xmlSerializer.Deserialize(fs), Project)

			' Deserialized objects need their parent-dependent values recomputed. Each purlin also
			' receives the project-wide unfactored dead, service and superimposed loads. The same
			' steps run for along-the-building and across-the-building bays.
			Dim generalLoadsPlaceHolder As GeneralLoads = _sharedInstance.GeneralLoads
			For Each buildingDimensionsFrame As BuildingDimensionsFrame In _sharedInstance.BuildingDimensions.BuildingDimensionsFrames
				buildingDimensionsFrame.UpdateParentDependentProperties()
				For Each bay As Bay In buildingDimensionsFrame.BuildingBays.AlongTheBuildingBays
					bay.UpdateParentDependentProperties()

					For Each alongTheBuildingbayPurlin As BayPurlin In bay.BayPurlins
						alongTheBuildingbayPurlin.UpdateParentDependentProperties()
                        alongTheBuildingbayPurlin.UnfactoredDeadLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredDeadLoad_kNm2
                        alongTheBuildingbayPurlin.UnfactoredServiceLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredServiceLoad_kNm2
                        alongTheBuildingbayPurlin.UnfactoredSuperimposedLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredSuperimposedLoad_kNm2
                        ' Files without span-B fields carry only A values, renamed by the upgrade.
                        ' For a double-span purlin, span B starts as a copy of span A. For
                        ' example, an old value of 2 for SelectedNumberOfRestraints gives A = 2
                        ' and B = 2.
                        If Not hasEntriesForSpanB Then
                            If alongTheBuildingbayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                                alongTheBuildingbayPurlin.SelectedNumberOfRestraintsB = alongTheBuildingbayPurlin.SelectedNumberOfRestraintsA
                                alongTheBuildingbayPurlin.UltimateCapacity_UpwardB_kNm2 = alongTheBuildingbayPurlin.UltimateCapacity_UpwardA_kNm2
                            End If
                        End If
                    Next
                Next
                For Each bay As Bay In buildingDimensionsFrame.BuildingBays.AcrossTheBuildingBays
					bay.UpdateParentDependentProperties()

					For Each acrossTheBuildingbayPurlin As BayPurlin In bay.BayPurlins
						acrossTheBuildingbayPurlin.UpdateParentDependentProperties()
                        acrossTheBuildingbayPurlin.UnfactoredDeadLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredDeadLoad_kNm2
                        acrossTheBuildingbayPurlin.UnfactoredServiceLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredServiceLoad_kNm2
                        acrossTheBuildingbayPurlin.UnfactoredSuperimposedLoad_kNm2 = generalLoadsPlaceHolder.UnfactoredSuperimposedLoad_kNm2
                        If Not hasEntriesForSpanB Then
                            If acrossTheBuildingbayPurlin.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                                acrossTheBuildingbayPurlin.SelectedNumberOfRestraintsB = acrossTheBuildingbayPurlin.SelectedNumberOfRestraintsA
                                acrossTheBuildingbayPurlin.UltimateCapacity_UpwardB_kNm2 = acrossTheBuildingbayPurlin.UltimateCapacity_UpwardA_kNm2
                            End If
                        End If
                    Next
                Next
            Next

			RaiseEvent LoadStatusUpdate("Loading project", 75)

			Finally
				fs.Close()
			End Try
			' Set after deserialization so that the path stored inside the XML is replaced by the
			' path the file was read from.
			_sharedInstance.ProjectPath = projectPath

			RaiseEvent LoadStatusUpdate("Project load complete", 100)

			Return _sharedInstance
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' FileMode.Create replaces any existing file. ProjectPath is set before serializing, so the
	''' saved XML carries the new path.
	''' </summary>
	Public Sub Save(ByVal projectPath As String)
		RaiseEvent SaveStatusUpdate("Saving project", 0)

		Me.ProjectPath = projectPath

		Dim fs As New FileStream(projectPath, FileMode.Create, FileAccess.Write, FileShare.None)
		Try

		RaiseEvent SaveStatusUpdate("Saving project", 25)

		Dim xmlSerializer As New XmlSerializer(GetType(Project))

		RaiseEvent SaveStatusUpdate("Saving project", 50)

		' Created is stamped once, on the first save while it still holds MinValue. LastModified
		' changes on every save. Both are set before Serialize so the file contains them.
		If _created = Nothing Then _created = Now()
		_lastModified = Now()
		xmlSerializer.Serialize(fs, Me)

		RaiseEvent SaveStatusUpdate("Saving project", 75)

		Finally
			fs.Close()
		End Try

		RaiseEvent SaveStatusUpdate("Project save complete", 100)
	End Sub

	''' <summary>
	''' Pairs properties by their index in the TypeDescriptor collections. Because both objects are
	''' Projects, the orders match, and a value is copied only when the names at an index agree.
	''' </summary>
	Public Sub CopyTo(ByVal destinationObject As Project)
		Dim originalProperties As System.ComponentModel.PropertyDescriptorCollection
		Dim destinationProperties As System.ComponentModel.PropertyDescriptorCollection

		originalProperties = System.ComponentModel.TypeDescriptor.GetProperties(Me)
		destinationProperties = System.ComponentModel.TypeDescriptor.GetProperties(destinationObject)

		For x As Integer = 0 To originalProperties.Count - 1
			If destinationProperties(x).Name = originalProperties(x).Name Then
				destinationProperties(x).SetValue(destinationObject, originalProperties(x).GetValue(Me))
			Else
				destinationProperties(x).SetValue(destinationObject, Nothing)
			End If
		Next
	End Sub

	''' <summary>
	''' Works as an equality test rather than an ordering: it returns 0 when all String properties
	''' match and -1 on the first difference. Dates and part objects are not compared, and obj must
	''' be a Project or DirectCast throws.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
		Dim selfProperties As System.ComponentModel.PropertyDescriptorCollection
		Dim objProperties As System.ComponentModel.PropertyDescriptorCollection

		selfProperties = System.ComponentModel.TypeDescriptor.GetProperties(Me)
		objProperties = System.ComponentModel.TypeDescriptor.GetProperties(DirectCast(obj, Project))

		For x As Integer = 0 To selfProperties.Count - 1
			If selfProperties(x).Name = objProperties(x).Name Then
				Select Case selfProperties(x).PropertyType.Name.ToUpper
					Case "STRING"
						If CType(selfProperties(x).GetValue(Me), String) <> CType(objProperties(x).GetValue(obj), String) Then Return -1
				End Select
			Else
				Return -1
			End If
		Next
		Return 0
	End Function

	''' <summary>
	''' Runs in two passes. The first refreshes parent-dependent values on every frame, bay and
	''' purlin, so the second pass sees all of them current when it selects or rechecks each
	''' purlin's section.
	''' </summary>
	Public Sub UpdateBayPurlins(ByVal alwaysSelect As Boolean)
		Dim allSections As Evriria.Solrorel.Sections.MultibeamSections = Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSections

		Dim statusProgress As Single = 0

		Dim buildingDimensionsFrames As BuildingDimensionsFrames = _buildingDimensions.BuildingDimensionsFrames
		Dim framesCount As Integer = buildingDimensionsFrames.Count
		' Progress splits 0–1000 evenly by frame, then by bay within the frame, then by purlin
		' within the bay. For example, with 2 frames each frame gets 500; a frame with 3 along and
		' 1 across bays gives 125 per bay; 5 purlins give 25 each.
		Dim perFrameInterval As Single = 1000
		' With zero frames the interval stays 1000, but no loop adds it, so only the final report
		' is sent.
		If framesCount <> 0 Then perFrameInterval /= framesCount

		'set the bay parameters
		For Each buildingDimensionsFrame As BuildingDimensionsFrame In buildingDimensionsFrames
			buildingDimensionsFrame.UpdateParentDependentProperties()
			For Each altbBay As Bay In buildingDimensionsFrame.BuildingBays.AlongTheBuildingBays
				altbBay.UpdateParentDependentProperties()

				For Each altbBayPurlin As BayPurlin In altbBay.BayPurlins
					altbBayPurlin.UpdateParentDependentProperties()
				Next
			Next

			For Each atbBay As Bay In buildingDimensionsFrame.BuildingBays.AcrossTheBuildingBays
				atbBay.UpdateParentDependentProperties()

				For Each atbBayPurlin As BayPurlin In atbBay.BayPurlins
					atbBayPurlin.UpdateParentDependentProperties()
				Next
			Next
		Next

		For Each buildingDimensionsFrame As BuildingDimensionsFrame In buildingDimensionsFrames
			Dim perBayInterval As Single = perFrameInterval
			Dim bayCount As Integer = buildingDimensionsFrame.BuildingBays.AlongTheBuildingBays.Count + buildingDimensionsFrame.BuildingBays.AcrossTheBuildingBays.Count
			' A bay with no purlins adds nothing, so the running total can stay below 1000 until
			' the final report.
			If bayCount <> 0 Then perBayInterval /= bayCount

			For Each altbBay As Bay In buildingDimensionsFrame.BuildingBays.AlongTheBuildingBays
				Dim perPurlinInterval As Single = perBayInterval
				Dim purlinCount As Integer = altbBay.BayPurlins.Count
				If purlinCount <> 0 Then perPurlinInterval /= purlinCount

				For Each altbBayPurlin As BayPurlin In altbBay.BayPurlins
					' The running total is a Single and is rounded by CInt for each report. The
					' order is frames, then along bays, then across bays.
					statusProgress += perPurlinInterval
					OnStatusUpdate(New StatusUpdateEventArgs(String.Format("Updating Section: Frame {0}, Bay {1}, Purlin Run {2}", _
																		   buildingDimensionsFrame.FrameNumber, _
																		   altbBay.BayNumber, _
																		   altbBayPurlin.PurlinRunNumber), _
															 CInt(statusProgress)))

					' A new section is chosen when alwaysSelect is set or when the purlin's
					' SelectedSectionName is not found in the shared MultibeamSections. Otherwise
					' the current section is kept, its applied loads are refreshed, and it is
					' rechecked.
					If alwaysSelect OrElse allSections.Item(altbBayPurlin.SelectedSectionName) Is Nothing Then
						altbBayPurlin.SelectSection()
					Else
                        altbBayPurlin.UpdateAppliedLoads()
                        altbBayPurlin.UpdateSection()
                    End If
				Next
			Next

			For Each atbBay As Bay In buildingDimensionsFrame.BuildingBays.AcrossTheBuildingBays
				Dim perPurlinInterval As Single = perBayInterval
				Dim purlinCount As Integer = atbBay.BayPurlins.Count
				If purlinCount <> 0 Then perPurlinInterval /= purlinCount

				For Each atbBayPurlin As BayPurlin In atbBay.BayPurlins
					statusProgress += perPurlinInterval
					OnStatusUpdate(New StatusUpdateEventArgs(String.Format("Updating Section: Frame {0}, Bay {1}, Purlin Run {2}", _
																		   buildingDimensionsFrame.FrameNumber, _
																		   atbBay.BayNumber, _
																		   atbBayPurlin.PurlinRunNumber), _
															 CInt(statusProgress)))

					If alwaysSelect OrElse allSections.Item(atbBayPurlin.SelectedSectionName) Is Nothing Then
						atbBayPurlin.SelectSection()
					Else
                        atbBayPurlin.UpdateAppliedLoads()
                        atbBayPurlin.UpdateSection()
                    End If
				Next
			Next
		Next
		' The final report always uses _statusMaximum, whatever the rounded running total reached.
		OnStatusUpdate(New StatusUpdateEventArgs("Update complete", _statusMaximum))
	End Sub
	''' <summary>
	''' Default overload: keeps each purlin's section when that section is still found in the
	''' catalogue.
	''' </summary>
	Public Sub UpdateBayPurlins()
		Me.UpdateBayPurlins(False)
	End Sub

	''' <summary>
	''' Runs on every Load with plain text replacements, so each one must leave an already upgraded
	''' file unchanged. For example, "&gt;ApexToEaves&lt;" no longer matches
	''' "&gt;ApexToEavesOnSlope&lt;", and "SelectedNumberOfRestraints&gt;" does not match
	''' "SelectedNumberOfRestraintsA&gt;".
	''' </summary>
	Private Shared Sub UpgradeProjectFile(ByVal projectPath As String, ByRef hasEntriesForSpanB As Boolean)
		Dim rawData As String
		Dim sr As New StreamReader(projectPath)
		rawData = sr.ReadToEnd
		sr.Close()

		' These are element values. The surrounding > and < restrict the match to the whole text
		' of an element.
		rawData = rawData.Replace(">ApexToEaves<", ">ApexToEavesOnSlope<")
		rawData = rawData.Replace(">EavesToApex<", ">EavesToApexOnSlope<")
		rawData = rawData.Replace(">SupportStart<", ">SupportStartOnSlope<")

		' A suffix match ending at ">" renames both opening and closing tags. It also renames any
		' element whose name ends in DeflectionLimit. For example,
		' <DeflectionLimit>x</DeflectionLimit> becomes
		' <DeflectionLimit_Downward>x</DeflectionLimit_Downward>.
		rawData = rawData.Replace("DeflectionLimit>", "DeflectionLimit_Downward>")

		rawData = rawData.Replace("OuterWallColumnSection>", "OuterWallColumnSectionName>")

		rawData = rawData.Replace("InnerWallColumnSection>", "InnerWallColumnSectionName>")

		rawData = rawData.Replace("RoofRafterSection>", "RoofRafterSectionName>")

		rawData = rawData.Replace("SelectedNumberOfRestraints>", "SelectedNumberOfRestraintsA>")

		rawData = rawData.Replace("UltimateCapacity_Upward_kNm2>", "UltimateCapacity_UpwardA_kNm2>")

        ' A match anywhere in the text counts, including inside a text value. The renames above
        ' never produce these B names.
        hasEntriesForSpanB = (rawData.Contains("SelectedNumberOfRestraintsB")) Or _
            (rawData.Contains("UltimateCapacity_UpwardB_kNm2"))


        ' The text is written back even when no replacement matched, so every Load needs write
        ' access to the project file.
        Dim sw As New StreamWriter(projectPath)
		sw.Write(rawData)
		sw.Close()
	End Sub
#End Region
End Class

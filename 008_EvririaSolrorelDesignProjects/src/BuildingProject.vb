Imports System.Drawing
Imports System.ComponentModel
Imports Evriria.Solrorel.Sections
Imports Evriria.Drawing

Public NotInheritable Class BreApps
#Region " Properties "
	''' <summary>
	''' Lazily created single instance; because the constructor is private, every caller shares
	''' one pair of components and one licence flag.
	''' </summary>
	Private Shared _sharedInstance As BreApps
	''' <summary>
	''' The first access builds the instance, which creates and unlocks both components; later
	''' accesses return that same object.
	''' </summary>
	Public Shared ReadOnly Property SharedInstance() As BreApps
		Get
			If _sharedInstance Is Nothing Then
				_sharedInstance = New BreApps()
			End If
			Return _sharedInstance
		End Get
	End Property

	''' <summary>
	''' Late-bound wind-speed component whose members are resolved at run time, so the members
	''' available depend on the class name that TypeName reports.
	''' </summary>
	Private _breVeControl As Object
	Public Property BreVeControl() As Object
		Get
			Return _breVeControl
		End Get
		Set(ByVal value As Object)
			_breVeControl = value
		End Set
	End Property

	Private _breCpControl As Object
	Public Property BreCpControl() As Object
		Get
			Return _breCpControl
		End Get
		Set(ByVal value As Object)
			_breCpControl = value
		End Set
	End Property

	''' <summary>
	''' Set only in Initialize_BreVe, so it reflects the wind-speed component's unlock state and
	''' not the pressure component's.
	''' </summary>
	Private _isLicensed As Boolean
	Public Property IsLicensed() As Boolean
		Get
			Return _isLicensed
		End Get
		Set(ByVal value As Boolean)
			_isLicensed = value
		End Set
	End Property
#End Region

	Private Sub New()
		Call Initialize_BreApps()
	End Sub

#Region " Site Exposure "

	''' <summary>
	''' Returns True only when the site analysis call returns 1; the 32 class exposes it as
	''' BuildSite and the other classes as GBSite.
	''' </summary>
	Public Function AnalyseSiteExposure() As Boolean
		If IsBreVe32() Then
			Return _breVeControl.BuildSite = 1
		Else
			Return _breVeControl.GBSite = 1
		End If
	End Function

	''' <summary>
	''' Swaps AutoWizard for a single Wizard call and then restores the previous value, so the
	''' True set at initialization survives; the result is True only when Wizard returns 1.
	''' </summary>
	Public Function RefineSiteExposure(ByVal autoWizard As Boolean) As Boolean
		Dim blnAuto As Boolean

		With _breVeControl
			blnAuto = .AutoWizard
			.AutoWizard = autoWizard
			RefineSiteExposure = (.Wizard = 1)
			.AutoWizard = blnAuto
		End With
	End Function

#End Region

#Region " Initialization "

#Region " BreApps "

	''' <summary>
	''' Shapes the pressure component distinguishes, valued from 0 in declaration order.
	''' </summary>
	Public Enum BreCpBuildingTypes
		VerticalWall
		CircularWall
		FlatRoof
		MonoPitchedRoof
		DuoPitchedRoof
		HippedRoof
		MonoPitchedCanopy
		DuoPitchedCanopy
		FreeStandingWall
		GableWall
		NonVerticalWall
		BarrelVaultRoof
	End Enum

	''' <summary>
	''' CpStandard (0) is the method assigned when the pressure component is initialized.
	''' </summary>
	Public Enum TxtCpMethod
		CpStandard
		CpDirectional
	End Enum

	''' <summary>
	''' Each component is created by its registered name in its own Try block, so a failure in
	''' one still lets the other load; failures are shown in a critical message box and not
	''' rethrown, leaving that field unset.
	''' </summary>
	Private Sub Initialize_BreApps()
		Dim strDevCode As String = "DEVCODE_PLACEHLD"
		Dim msg As String
		Dim ex As Exception

		Try
			_breVeControl = CreateObject("BVe32XControl2.BVe32X")
			Call Initialize_BreVe(strDevCode)
		Catch ex
			msg &= ControlChars.NewLine & ex.Message
			If (ex.InnerException IsNot Nothing) Then
				msg &= ControlChars.NewLine & ex.InnerException.Message
			End If
			MsgBox(msg, MsgBoxStyle.Critical, "BREVe Error")
		End Try

		Try
			_breCpControl = CreateObject("BreCp23XControl1.BreCp23X")
			Call Initialize_BreCp(strDevCode)
		Catch ex
			msg = ex.Message
			If (ex.InnerException IsNot Nothing) Then
				msg &= ControlChars.NewLine & ex.InnerException.Message
			End If
			MsgBox(msg, MsgBoxStyle.Critical, "BRECp Error")
		End Try
	End Sub

#Region " BreVe "

	''' <summary>
	''' Version checks compare the component's run-time class name; at most one of the three
	''' matches, and none matches if creation failed.
	''' </summary>
	Public Function IsOldBreVe() As Boolean
		Return TypeName(_breVeControl) = "BVe2X"
	End Function

	Public Function IsBreVe31() As Boolean
		Return TypeName(_breVeControl) = "BVe31X"
	End Function

	Public Function IsBreVe32() As Boolean
		Return TypeName(_breVeControl) = "BVe32X"
	End Function

	Public Function IsNewBreVe() As Boolean
		Return IsBreVe31() Or IsBreVe32()
	End Function

	''' <summary>
	''' Depth-first search that returns the first file matching licenseFile in searchPath,
	''' otherwise recurses into each subdirectory in turn, and returns an empty string when
	''' nothing matches.
	''' </summary>
	Private Function GetBreDataPath(ByVal searchPath As String, ByVal licenseFile As String) As String
		Dim strFilePath As String
		For Each strFilePath In IO.Directory.GetFiles(searchPath, licenseFile)
			Return strFilePath
		Next
		Dim strSearchPath As String
		Dim strDataPath As String
		For Each strSearchPath In IO.Directory.GetDirectories(searchPath)
			strDataPath = GetBreDataPath(strSearchPath, licenseFile)
			If strDataPath <> "" Then
				Return strDataPath
			End If
		Next
		Return ""
	End Function

	''' <summary>
	''' _isLicensed starts True and turns False only where a branch assigns it; a component that
	''' is neither the 32 class nor in AccessMode 0 skips unlocking, but every class still gets
	''' the common settings at the end.
	''' </summary>
	Private Sub Initialize_BreVe(ByVal developerCode As String)
		_isLicensed = True
		With _breVeControl
			If Me.IsBreVe32() Then
				Call _breVeControl.setPassword(311946658, 314159)
				_breVeControl.PassKey = 1393980678
				If _breVeControl.isUnlocked Then
					_isLicensed = True
				Else
					_isLicensed = _breVeControl.authorize
				End If
			Else
				If .AccessMode = 0 Then
					If Me.IsOldBreVe() Then
						With _breVeControl
							.AuthorizeMode = 3
							.setDeveloperPassword(DeveloperPassword(developerCode, .getDeveloperKey))
							.authorize()
							Call Initialize_BreOSDatabase(True)
						End With
					Else
						.setapplication("1297EDA2", "Multibeam")
						Dim authorized As Integer
						Dim authorizeLevel As Integer
						Dim accessMode As Integer
						' The authorize result that counts as success differs by class: 511
						' for 3.1 and 255 otherwise.
						If Me.IsBreVe31() Then
							authorized = 511
						Else
							authorized = 255
						End If
						authorizeLevel = _breVeControl.authorize
						accessMode = _breVeControl.accessMode
						If authorizeLevel <> authorized Then
							' The third argument makes Shell wait for the registration service
							' to exit before authorize is checked again.
							Call Shell(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\NJC Wind\BREVe\2\BRegService.exe Multibeam", AppWinStyle.NormalFocus, True)
							_isLicensed = _breVeControl.authorize = authorized
						End If
					End If
				End If
			End If

			.AutoWizard = True
			.AutoSite = True
			.Tick = 0
			' SiteAltWarn is set only on the older classes.
			If Not IsNewBreVe() Then
				.SiteAltWarn = False
			End If
			.ErrorLevel = 0
		End With
	End Sub

#End Region

#Region " BreCp "

	''' <summary>
	''' Unlocks only when not already licensed; the IBreCpX class uses the developer-password
	''' handshake, while other classes take a key string directly.
	''' </summary>
	Private Sub Initialize_BreCp(ByVal developerCode As String)
		With _breCpControl

			If Not .licensed Then
				If TypeName(_breCpControl) = "IBreCpX" Then
					.AuthorizeMode = 3
					.setDeveloperPassword(DeveloperPassword(developerCode, .getDeveloperKey))
					.Authorize()
				Else
					.Authorize("LICENSE_KEY_PLACEHOLDER")
				End If
			End If

			' Method, breadth and reporting are set whether or not unlocking succeeded.
			.Method = TxtCpMethod.CpStandard
			.AutoBreadth = True
			.Reporting = 0
		End With
	End Sub

	''' <summary>
	''' Takes the first 16 character codes of developerCode, so it needs at least 16 characters.
	''' It walks them from last to first, XORing each with the key divided by 256 and folding
	''' the result into a running key, so each character depends on all later ones.
	''' </summary>
	Private Function DeveloperPassword(ByVal developerCode As String, ByVal developerKey As Integer) As String
		Dim passwordArray(15) As Integer
		Dim count As Integer = 0
		Do
			passwordArray(count) = Asc(Mid(developerCode, count + 1, 1))
			count += 1
		Loop Until count = 16

		count = 15
		Do
			passwordArray(count) = (passwordArray(count) Xor developerKey \ 256)
			developerKey = ((passwordArray(count) * developerKey) Mod 65000 + passwordArray(count))
			count = count - 1
		Loop Until count = -1

		count = 0
		DeveloperPassword = ""
		Do
			DeveloperPassword = DeveloperPassword & Chr(passwordArray(count))
			count += 1
		Loop Until count = 16
	End Function

	''' <summary>
	''' Bit 128 of AccessMode is changed only when it differs from the requested state, so the
	''' Xor branch runs only when the bit is set and therefore clears it.
	''' </summary>
	Private Sub Initialize_BreOSDatabase(ByVal useOrdnanceSurveyDatabases As Boolean)
		Dim OSdatabasesEnabled As Boolean
		With _breVeControl
			OSdatabasesEnabled = (.AccessMode And 128) = 128
			If (useOrdnanceSurveyDatabases <> OSdatabasesEnabled) Then
				If useOrdnanceSurveyDatabases Then
					.AccessMode = .AccessMode Or 128
				Else
					.AccessMode = .AccessMode Xor 128
				End If
			End If
		End With
	End Sub

#End Region

#End Region

#End Region

End Class

''' <summary>
''' Parent is not serialized to XML, and the parameterless constructor leaves it Nothing.
''' </summary>
Public Class DynamicPressures

#Region "Properties"
	<Xml.Serialization.XmlIgnore()> _
	Public Property Parent As Object = Nothing
	Public Property OverrideCalculatedResults As Boolean = False
	Public Property RoofDynamicPressureWindDirections As DynamicPressureWindDirections = New DynamicPressureWindDirections(Me)
#End Region

#Region "Constructor"
	Public Sub New()
	End Sub
	Public Sub New(ByVal parent As Object)
		Me.Parent = parent
	End Sub
#End Region

	''' <summary>
	''' Parent must already hold a Project; its site and building data feed the per-direction
	''' roof calculation.
	''' </summary>
	Public Sub Calculate()
		Dim prj As Project = Me.Parent
		With prj
			Me.RoofDynamicPressureWindDirections.Calculate(.Site.AnnualRisk, .Site.Duration, .Site.StartMonth, _
															.Site.AltitudeFactorBasedUpon, .Site.SiteAltitude_m, _
															.Site.BasicWindSpeed_Vb_ms, .BuildingDimensions.ApexHeight_m, _
															.BuildingDimensions.RoofDiagonalDimension_a_m)
		End With
	End Sub

End Class

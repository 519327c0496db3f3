Imports System
Imports System.Xml.serialization

Imports Evriria.Solrorel.Sections
''' <summary>
''' Holds the site values for a project and copies them from the shared wind-loading control. The
''' probability and seasonal factors are not stored: each read recalculates them on the control.
''' </summary>
Public Class Site
    ''' <summary>
    ''' Only stored here; nothing in this class reads it or passes it to the control.
    ''' </summary>
    Public Enum AltitudeFactorBasedUponTypes
        Altitude
        Topography
    End Enum
    Public Enum BuildingLifeTimeTypes
        Permanent
        Temporary
    End Enum
    ''' <summary>
    ''' In the Duration setter, AllYear, Winter and Summer need no start month, while FourMonths,
    ''' TwoMonths and OneMonth are the durations that check one is set.
    ''' </summary>
    Public Enum Durations
        AllYear
        Winter
        Summer
        FourMonths
        TwoMonths
        OneMonth
    End Enum
    ''' <summary>
    ''' Members take the default zero-based values, January = 0 to December = 11. They reach the
    ''' control unchanged through SeasonalFactor_Ss.
    ''' </summary>
    Public Enum StartMonths
        January
        February
        March
        April
        May
        June
        July
        August
        September
        October
        November
        December
    End Enum

#Region "events"
    ''' <summary>
    ''' Most change events fire only when a setter receives a value different from the stored one,
    ''' and only after the field has been updated. The two grid-reference events instead bracket
    ''' that update.
    ''' </summary>
    Public Event SiteSelectedChanged As SiteSelectedChangedEventHandler
    Public Event BeforeGridReferenceChanged As GridReferenceChangedEventHandler
    Public Event AfterGridReferenceChanged As GridReferenceChangedEventHandler
    Public Event BuildingOrientationUnknownChanged As BuildingOrientationUnknownChangedEventHandler
    Public Event PostCodeChanged As PostCodeChangedEventHandler
    Public Event AnnualRiskChanged As AnnualRiskChangedEventHandler
    Public Event BuildingLifetimeChanged As BuildingLifetimeChangedEventHandler
    Public Event DurationChanged As DurationChangedEventHandler
    Public Event StartMonthChanged As StartMonthChangedEventHandler

#End Region

#Region "property procedures"
    ''' <summary>
    ''' Always the shared instance taken in the constructor, so every Site drives the same control
    ''' object and sees the inputs the others last wrote to it.
    ''' </summary>
    Private _breApps As BreApps
    Private _parent As Object = Nothing

    ''' <summary>
    ''' Kept out of XML serialization, so the owning object is not written with the site and must be
    ''' set again after loading.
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

    Private _postcode As String = ""
    Public Property Postcode() As String
        Get
            Return _postcode
        End Get
        Set(ByVal value As String)
            ' The equality check stops PostCodeChanged from firing again when the same postcode is
            ' reassigned.
            If value = _postcode Then Exit Property
            _postcode = value
            RaiseEvent PostCodeChanged(Me, New PostCodeChangedEventArgs(_postcode))
        End Set
    End Property

    Private _gridReference As String = ""
    Public Property GridReference() As String
        Get
            Return _gridReference
        End Get
        Set(ByVal value As String)
            If value = _gridReference Then Exit Property
            ' Raised before the field is assigned, so handlers get the new value in the arguments
            ' and can still read the old one through GridReference.
            RaiseEvent BeforeGridReferenceChanged(Me, New GridReferenceChangedEventArgs(value))
            Me._gridReference = value
            ' The skip flag is true only while RefreshSiteProperties copies the control's SiteID
            ' back. Skipping at that point avoids pushing the same ID to the control again and
            ' running a second analysis and refresh.
            If Not Me._skipBreSiteUpdate Then
                Dim runWizard = _runSiteWizard
                With _breApps
                    Try
                        ' Any exception from assigning SiteID is discarded, so the analysis below
                        ' still runs on whatever site the control currently holds.
                        .BreVeControl.SiteID = Me._gridReference
                    Catch ex As Exception

                    End Try
                    ' When RunSiteWizard was set beforehand, typing in a grid reference also runs
                    ' the refine step, not just the analysis.
                    UpdateSite(runWizard)
                End With
            End If
            ' Carries the stored value and is raised whether or not the control was updated.
            RaiseEvent AfterGridReferenceChanged(Me, New GridReferenceChangedEventArgs(Me._gridReference))
        End Set
    End Property


    Private _altitudeFactorBasedUpon As AltitudeFactorBasedUponTypes = AltitudeFactorBasedUponTypes.Altitude
    Public Property AltitudeFactorBasedUpon() As AltitudeFactorBasedUponTypes
        Get
            Return _altitudeFactorBasedUpon
        End Get
        Set(ByVal value As AltitudeFactorBasedUponTypes)
            _altitudeFactorBasedUpon = value
        End Set
    End Property

    Private _siteAltitude_m As Single = 0
    Public Property SiteAltitude_m() As Single
        Get
            Return _siteAltitude_m
        End Get
        Set(value As Single)
            _siteAltitude_m = value
        End Set
    End Property


    Private _basicWindSpeed_Vb_ms As Single = 0
    Public Property BasicWindSpeed_Vb_ms() As Single
        Get
            Return _basicWindSpeed_Vb_ms
        End Get
        Set(value As Single)
            _basicWindSpeed_Vb_ms = value
        End Set
    End Property

    ''' <summary>
    ''' An annual risk of 0.02 is a mean return period of 1 / 0.02 = 50 years.
    ''' </summary>
    Private _annualRisk As Single = 0.02
    Public Property AnnualRisk() As Single
        Get
            Return _annualRisk
        End Get
        Set(ByVal value As Single)
            If value = _annualRisk Then Exit Property
            _annualRisk = value
            RaiseEvent AnnualRiskChanged(Me, New AnnualRiskChangedEventArgs(_annualRisk))
        End Set
    End Property

    ''' <summary>
    ''' Writes Risk to the shared control and calls Calculate, so every read costs a calculation.
    ''' The control is left holding this risk, not necessarily the stored AnnualRisk.
    ''' </summary>
    Public ReadOnly Property ProbabilityFactor_Sp(ByVal annualRisk As Single) As Single
        Get
            With _breApps.BreVeControl
                .Risk = annualRisk
                .Calculate()
                Return .Sp
            End With
        End Get
    End Property

    Public ReadOnly Property ProbabilityFactor_Sp() As Single
        Get
            Return Me.ProbabilityFactor_Sp(_annualRisk)
        End Get
    End Property

    Private _buildingLifeTime As BuildingLifeTimeTypes = BuildingLifeTimeTypes.Permanent
    Public Property BuildingLifeTime() As BuildingLifeTimeTypes
        Get
            Return _buildingLifeTime
        End Get
        Set(ByVal value As BuildingLifeTimeTypes)
            If value = _buildingLifeTime Then Exit Property
            _buildingLifeTime = value
            ' Permanent forces AllYear starting in January through the property setters. Their
            ' DurationChanged and StartMonthChanged events therefore fire, if the values differ,
            ' before BuildingLifetimeChanged. Temporary leaves duration and start month as they
            ' were.
            If _buildingLifeTime = BuildingLifeTimeTypes.Permanent Then
                Me.Duration = Durations.AllYear
                Me.StartMonth = StartMonths.January
            End If
            RaiseEvent BuildingLifetimeChanged(Me, New BuildingLifetimeChangedEventArgs(_buildingLifeTime))
        End Set
    End Property


    Private _duration As Durations = Durations.AllYear
    Public Property Duration() As Durations
        Get
            Return _duration
        End Get
        Set(ByVal value As Durations)
            If value = _duration Then Exit Property
            _duration = value
            ' Only FourMonths, TwoMonths and OneMonth reach the Else branch. There a start month
            ' equal to -1 is replaced by January before DurationChanged is raised.
            Select Case _duration
                Case Durations.AllYear, Durations.Winter, Durations.Summer
                Case Else
                    If _startMonth = -1 Then
                        Me.StartMonth = StartMonths.January
                    End If
            End Select

            RaiseEvent DurationChanged(Me, New DurationChangedEventArgs(_duration))
        End Set
    End Property

    Private _startMonth As StartMonths = StartMonths.January
    Public Property StartMonth() As StartMonths
        Get
            Return _startMonth
        End Get
        Set(ByVal value As StartMonths)
            If value = _startMonth Then Exit Property
            _startMonth = value
            RaiseEvent StartMonthChanged(Me, New StartMonthChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the probability factor: it overwrites Season and StartMonth on the shared
    ''' control and recalculates. For example, Winter with April sends those enum values unchanged
    ''' and returns the resulting Ss.
    ''' </summary>
    Public ReadOnly Property SeasonalFactor_Ss(ByVal duration As Site.Durations, ByVal startMonth As Site.StartMonths) As Single
        Get
            With _breApps.BreVeControl
                .Season = duration
                .StartMonth = startMonth
                .Calculate()
                Return .Ss
            End With
        End Get
    End Property

    Public ReadOnly Property SeasonalFactor_Ss() As Single
        Get
            Return Me.SeasonalFactor_Ss(_duration, _startMonth)
        End Get
    End Property
    ''' <summary>
    ''' The orientation flag raises an event on change, but OrientationAngle_degrees below is stored
    ''' without an event or range check.
    ''' </summary>
    Private _buildingOrientationUnknown As Boolean = True
    Public Property BuildingOrientationUnknown() As Boolean
        Get
            Return _buildingOrientationUnknown
        End Get
        Set(ByVal value As Boolean)
            If value = _buildingOrientationUnknown Then Exit Property


            _buildingOrientationUnknown = value

            RaiseEvent BuildingOrientationUnknownChanged(Me, New BuildingOrientationUnknownChangedEventArgs(value))
        End Set
    End Property

    Private _orientationAngle_degrees As Double = 0

    Public Property OrientationAngle_degrees() As Double
        Get
            Return _orientationAngle_degrees
        End Get
        Set(ByVal value As Double)
            _orientationAngle_degrees = value
        End Set
    End Property

    ''' <summary>
    ''' RefreshSiteProperties sets this to True at the end of every refresh. Because the setter
    ''' ignores repeats, SiteSelectedChanged fires only on the first refresh.
    ''' </summary>
    Private _siteSelected As Boolean = False
    Public Property SiteSelected() As Boolean
        Get
            Return _siteSelected
        End Get
        Set(ByVal value As Boolean)
            If value = _siteSelected Then Exit Property
            _siteSelected = value
            RaiseEvent SiteSelectedChanged(Me, New SiteSelectedChangedEventArgs(_siteSelected))
        End Set
    End Property

    Private _siteEdited As Boolean = False
    Private _skipBreSiteUpdate As Boolean = False
    ''' <summary>
    ''' Read only by the GridReference setter, which passes it to UpdateSite so a typed grid
    ''' reference can trigger RefineSiteExposure.
    ''' </summary>
    Private _runSiteWizard As Boolean = False
    Public Property RunSiteWizard() As Boolean
        Get
            Return _runSiteWizard
        End Get
        Set(ByVal value As Boolean)
            _runSiteWizard = value
        End Set
    End Property

    Private _location As String = "Aberdeen"
    Public Property Location() As String
        Get
            Return _location
        End Get
        Set(ByVal value As String)
            _location = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and defaulted here; no method in this class reads it from the control.
    ''' </summary>
    Private _basicSnowLoad_Sb_kNm2 As Double = 0.8
    Public Property BasicSnowLoad_Sb_kNm2() As Double
        Get
            Return _basicSnowLoad_Sb_kNm2
        End Get
        Set(ByVal value As Double)
            _basicSnowLoad_Sb_kNm2 = value
        End Set
    End Property

#End Region

#Region "methods"
    ''' <summary>
    ''' Both constructors bind to BreApps.SharedInstance. The parent overload chains here first,
    ''' then records the owner.
    ''' </summary>
    Public Sub New()
        _breApps = BreApps.SharedInstance
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub
    Public Function SelectSite() As Boolean
        Return SelectSite(True)
    End Function
    ''' <summary>
    ''' On BreVe32 controls the flag chooses the Great Britain or Ireland browser. Other versions
    ''' use the generic Browse and ignore the flag. A successful pick always runs the refine step
    ''' through UpdateSite(True).
    ''' </summary>
    Public Function SelectSite(ByVal isGBSite As Boolean) As Boolean
        Dim apps = _breApps
        Dim b As Boolean
        If _breApps.IsBreVe32() Then
            If isGBSite Then
                b = apps.BreVeControl.BrowseGBR()
            Else
                b = apps.BreVeControl.BrowseIRL()
            End If
        Else
            b = apps.BreVeControl.Browse()
        End If
        If b Then
            Me.UpdateSite(True)
        End If
        Return b
    End Function
    ''' <summary>
    ''' A site accepted in the dialog goes through the same analysis, refinement and refresh as a
    ''' browsed one.
    ''' </summary>
    Public Function EnterSite() As Boolean
        Dim apps = _breApps
        Dim b As Boolean
        b = apps.BreVeControl.SelectDlg()
        If b Then
            Me.UpdateSite(True)
        End If
        Return b
    End Function
    ''' <summary>
    ''' The order is required: the exposure analysis, then optional refinement, must finish before
    ''' RefreshSiteProperties reads their results from the control.
    ''' </summary>
    Public Sub UpdateSite(ByVal runSiteWizard As Boolean)
        With _breApps
            .AnalyseSiteExposure()
            If runSiteWizard Then
                .RefineSiteExposure(False)
            End If
        End With
        Me.RefreshSiteProperties()
    End Sub
    Public Sub UpdateSite()
        Me.UpdateSite(False)
    End Sub
    ''' <summary>
    ''' The control signals acceptance with 1. An accepted edit only re-reads values and does not
    ''' re-run the exposure analysis.
    ''' </summary>
    Public Function EditSite() As Boolean
        Dim b As Boolean = BreApps.SharedInstance.BreVeControl.Edit() = 1
        If b Then
            Me.RefreshSiteProperties()
        End If
        Return b
    End Function
    ''' <summary>
    ''' Copies altitude and basic wind speed, then per-direction topography into the shared project,
    ''' then writes the grid reference back and marks the site selected.
    ''' </summary>
    Private Sub RefreshSiteProperties()
        With _breApps.BreVeControl
            _siteAltitude_m = .SiteAltitude
            ' The property holding the basic wind speed depends on the control version: BSVb for
            ' BreVe32, BSBaseV for BreVe31, otherwise BaseV.
            If _breApps.IsBreVe32 Then
                _basicWindSpeed_Vb_ms = .BSVb
            ElseIf _breApps.IsBreVe31 Then
                _basicWindSpeed_Vb_ms = .BSBaseV
            Else
                _basicWindSpeed_Vb_ms = .BaseV
            End If


            Dim currentProject = Project.SharedInstance
            ' With no shared project the direction data is skipped, but altitude, wind speed and
            ' grid reference are still updated.
            If currentProject IsNot Nothing Then

                Dim derestrictWindDirection As Boolean
                ' Newer controls always supply direction data. Older ones are asked through
                ' derestrict, and False leaves the project's direction list untouched.
                If _breApps.IsNewBreVe() Then
                    derestrictWindDirection = True
                Else
                    derestrictWindDirection = .derestrict(13240897)
                End If

                If derestrictWindDirection Then

                    Dim windDirections = currentProject.DynamicPressures.RoofDynamicPressureWindDirections

                    ' wasEmpty is taken once before the loop, so the Add calls inside it do not
                    ' switch branches midway. An empty list gains twelve entries for directions 0
                    ' to 11. A non-empty list is overwritten in place and must already hold at
                    ' least twelve entries.
                    Dim wasEmpty = windDirections.Count = 0
                    Dim windDir As DynamicPressureWindDirection
                    For i = 0 To 11
                        If wasEmpty Then
                            windDir = New DynamicPressureWindDirection
                            windDirections.Add(windDir)
                        Else
                            windDir = windDirections(i)
                        End If
                        ' Newer controls expose get methods and older ones indexed properties, but
                        ' the same nine values are read for each direction.
                        If _breApps.IsNewBreVe Then
                            windDir.CrestHeight_Z = .getCrestHt(i)
                            windDir.SiteLocation_X = .getCrestX(i)
                            windDir.UpwindLength_LU = .getUpwLen(i)
                            windDir.DownwindLength_LD = .getDnwLen(i)

                            windDir.BaseAltitude = .getBaseAlt(i)
                            windDir.ObstructionHeight_Ho = .getObsHt(i)
                            windDir.ObstructionSpacing_Xo = .getObsSep(i)

                            windDir.FetchesToSea = .getToSea(i)
                            windDir.FetchesInTown = .getInTown(i)
                        Else
                            windDir.CrestHeight_Z = .CrestHt(i)
                            windDir.SiteLocation_X = .CrestX(i)
                            windDir.UpwindLength_LU = .UpwLen(i)
                            windDir.DownwindLength_LD = .DnwLen(i)

                            windDir.BaseAltitude = .BaseAlt(i)
                            windDir.ObstructionHeight_Ho = .ObsHt(i)
                            windDir.ObstructionSpacing_Xo = .ObsSep(i)

                            windDir.FetchesToSea = .ToSea(i)
                            windDir.FetchesInTown = .InTown(i)
                        End If
                    Next
                End If
            End If

            ' The flag makes the setter record the control's SiteID and raise its events without
            ' writing the ID back or re-analysing. If the ID is unchanged, no grid-reference
            ' events fire.
            Me._skipBreSiteUpdate = True
            Me.GridReference = .SiteID
            Me._skipBreSiteUpdate = False
            Me.SiteSelected = True
        End With
    End Sub
#End Region

End Class

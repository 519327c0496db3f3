Imports System.ComponentModel
Imports System.Collections
Imports Evriria.Drawing

Imports Evriria.Solrorel.Sections

''' <summary>
''' Holds the roof zones of one frame and face, each with its external pressure and suction
''' coefficients, and fills them through Calculate by driving the cp control of the shared
''' BreApps object. Zone objects persist across recalculations. AddZone finds an existing zone
''' by its original zone string and overwrites it, and a purge flag removes zones a new
''' calculation no longer produces. The list is also exposed to data binding through
''' IBindingList and ITypedList, which let bound controls edit rows but not add or remove them.
''' </summary>
Public Class ExternalPressureCoefficientZones
    Inherits CollectionBase
    Implements IBindingList, ITypedList

#Region " Member Vars "
    ''' <summary>
    ''' Set once, in the parameterless constructor, to BreApps.SharedInstance. Its BreCpControl
    ''' is mutable state that Calculate and AddZone share. They write TypeIndex, Theta,
    ''' Roof_Pitch, ZoneIndex and Suction to it, and they read ZoneString, Valid and Cpe back.
    ''' Every read therefore depends on whatever was written last, including settings left from
    ''' a previous call.
    ''' </summary>
    Dim _breApps As BreApps
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Back-reference to the owner, typed Object. XmlIgnore keeps it out of XML serialization,
    ''' so after deserialization it stays Nothing until something assigns it.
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
    ''' Binds _breApps before anything else runs. Calculate and AddZone dereference it with no
    ''' null check, so every construction path must pass through here.
    ''' </summary>
    Public Sub New()
        _breApps = BreApps.SharedInstance
    End Sub
    ''' <summary>
    ''' MyClass.New runs the parameterless constructor first, so _breApps is bound before Parent
    ''' is assigned.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        MyClass.New()
        Me.Parent = parent
    End Sub
#End Region

#Region " Collection "
    ''' <summary>
    ''' Positional access. The cast fails if the underlying list holds something other than a
    ''' zone, and an index outside 0 to Count - 1 throws from the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ExternalPressureCoefficientZone
        Get
            Return CType(List(index), ExternalPressureCoefficientZone)
        End Get
    End Property

    ''' <summary>
    ''' Linear search on ZoneString_Original, not on the displayed ZoneString. A zone therefore
    ''' stays findable under its first letter after Calculate relabels it, for example zone "E"
    ''' shown as "A-ve". Returns the first match, or Nothing when none matches. AddZone treats
    ''' Nothing as a new zone. The With Me(letter) blocks in Calculate use the result at once,
    ''' so they need the partner zone to exist.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal originalZoneString As String) As ExternalPressureCoefficientZone
        Get
            Dim foundZone As ExternalPressureCoefficientZone = Nothing
            For Each zone As ExternalPressureCoefficientZone In Me
                If zone.ZoneString_Original = originalZoneString Then
                    foundZone = zone
                    Exit For
                End If
            Next
            Return foundZone
        End Get
    End Property

    ''' <summary>
    ''' Sets the zone's Parent to this collection before storing it, then returns the position
    ''' the zone was stored at.
    ''' </summary>
    Public Function Add(ByVal value As ExternalPressureCoefficientZone) As Integer
        value.Parent = Me
        Return List.Add(value)
    End Function

    ''' <summary>
    ''' Called by the purge pass in Calculate. The removed zone keeps its Parent reference to
    ''' this collection.
    ''' </summary>
    Public Sub Remove(ByVal value As ExternalPressureCoefficientZone)
        List.Remove(value)
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Rebuilds the zone list for one frame and face in a fixed order. It loads the roof
    ''' geometry into the shared control, finds the worst-case dynamic pressure and size effect
    ''' factor, marks every zone for purge and sets the wind angle. It then runs AddZone for
    ''' zone indexes 0 to 25 and drops the zones still marked. Next it remaps coefficients
    ''' between zones by roof type, face and frame position, scales them by frame position, and
    ''' finally stamps the worst-case values on every zone. frameNumber is 1-based, and frames 1
    ''' and numberOfFrames are the end frames.
    ''' </summary>
    Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer, ByVal face As Project.Faces)
        Dim BuildingDims As BuildingDimensions = parentProject.BuildingDimensions
        ' Subtracting one turns the 1-based frame number into a collection index, so frame 1
        ' reads the first entry. A frame number of 0, or one above the frame count, fails
        ' here.
        Dim FrameDims As BuildingDimensionsFrame = BuildingDims.BuildingDimensionsFrames(frameNumber - 1)

        ' Used to recognise the last frame, which several branches below treat like a mirror
        ' of frame 1.
        Dim numberOfFrames As Integer = parentProject.BuildingDimensions.NumberOfFrames

        ' Filled ByRef by GetWorstCaseDynamicPressureValues. Both stay 0 if no wind direction
        ' gives a positive q times Ca product, and they are written to the zones only in the
        ' final loop.
        Dim maxDynamicPressure_q As Double
        Dim maxSizeEffectFactor_Ca As Double
        ' Holds a zone letter shifted four places, such as "E" for zone "A". It is used both
        ' to build display names and to look up the partner zone.
        Dim letter As String

        With _breApps.BreCpControl
            'Before calculating anything initialise these values...
            .Solidity = 0
            .Dim_gap = 0
            .Barrel_r = 0
            ' The four flat variants all select FlatRoof and differ only in which of
            ' Eaves_Pitch, Eaves_Radius and Parapet_H is nonzero; they take length and width
            ' from the whole building. A roof type that is not listed falls to Case Else,
            ' which leaves TypeIndex and the dimensions as the shared control last held them.
            Select Case FrameDims.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    .TypeIndex = BreApps.BreCpBuildingTypes.FlatRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = 0
                    .Parapet_H = 0
                    .Dim_L = BuildingDims.OverallLength_m
                    .Dim_W = BuildingDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                Case BuildingDimensions.RoofTypes.FlatWithParapets
                    .TypeIndex = BreApps.BreCpBuildingTypes.FlatRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = 0
                    .Parapet_H = FrameDims.ParapetHeight_m
                    .Dim_L = BuildingDims.OverallLength_m
                    .Dim_W = BuildingDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                ' The curved and mansard variants describe the eaves shape instead of a
                ' parapet: curved eaves set Eaves_Radius from the frame, and mansard eaves set
                ' Eaves_Pitch from the mansard slope.
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    .TypeIndex = BreApps.BreCpBuildingTypes.FlatRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = FrameDims.EavesRadius_m
                    .Parapet_H = 0
                    .Dim_L = BuildingDims.OverallLength_m
                    .Dim_W = BuildingDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                    .TypeIndex = BreApps.BreCpBuildingTypes.FlatRoof
                    .Eaves_Pitch = FrameDims.MansardSlope_degrees
                    .Eaves_Radius = 0
                    .Parapet_H = 0
                    .Dim_L = BuildingDims.OverallLength_m
                    .Dim_W = BuildingDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                ' From here on, length and width come from the frame's own OverallLength_m and
                ' OverallWidth_m, so pitched roofs are modelled per frame rather than from the
                ' building's overall size.
                Case BuildingDimensions.RoofTypes.MonoPitched
                    .TypeIndex = BreApps.BreCpBuildingTypes.MonoPitchedRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = 0
                    .Parapet_H = 0
                    .Dim_L = FrameDims.OverallLength_m
                    .Dim_W = FrameDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                Case BuildingDimensions.RoofTypes.DuoPitched
                    .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = 0
                    .Parapet_H = 0
                    .Dim_L = FrameDims.OverallLength_m
                    .Dim_W = FrameDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                Case BuildingDimensions.RoofTypes.Hipped
                    .TypeIndex = BreApps.BreCpBuildingTypes.HippedRoof
                    .Eaves_Pitch = 0
                    .Eaves_Radius = 0
                    .Parapet_H = 0
                    .Dim_L = FrameDims.OverallLength_m
                    .Dim_W = FrameDims.OverallWidth_m
                    .Dim_H = FrameDims.ApexHeight_m
                Case Else
            End Select

            ' When the orientation is unknown the angle is still read, but the worst-case
            ' search ignores it and scans every wind direction.
            Dim buildingOrientationUnknown As Boolean = parentProject.Site.BuildingOrientationUnknown
            Dim angle_degrees As Double = parentProject.Site.OrientationAngle_degrees

            ' Runs before any zone work and does not touch the control. Its two results sit in
            ' locals until the last loop of this method copies them onto each surviving zone.
            GetWorstCaseDynamicPressureValues(parentProject, buildingOrientationUnknown, angle_degrees, face, maxDynamicPressure_q, maxSizeEffectFactor_Ca)

            'first of all, set all zones to purge
            For Each ExternalPressureZone As ExternalPressureCoefficientZone In Me
                ' AddZone clears this flag on every zone it finds or creates. After the index
                ' loop the flag is therefore still set only on zones from an earlier call that
                ' the control no longer produced, and the backward loop below removes them.
                ' Zones that survive keep their object identity across recalculations.
                ExternalPressureZone.PurgeZone = True
            Next

            ' Sets the wind angle for the face: faces 1 to 4 give Theta 0, 90, 180 and 270.
            ' Monopitched roofs on faces 2 and 4 also calculate zone 0 once at the exact side
            ' angle before the main loop.
            Select Case .TypeIndex

                Case BreApps.BreCpBuildingTypes.MonoPitchedRoof

                    Select Case face
                        Case Project.Faces.Face1
                            .Theta = 0
                        Case Project.Faces.Face2
                            .Theta = 90
                            .ZoneIndex = 0
                            ' Zone index 0 is calculated at exactly 90 degrees, then the angle
                            ' moves to 89.9 for the main loop. If the control names zone 0 the
                            ' same at both angles, the loop's AddZone call finds this zone by
                            ' name and overwrites it with the 89.9 values. If the names
                            ' differ, both zones are kept.
                            AddZone(_breApps.BreCpControl, .ZoneIndex, face, FrameDims, BuildingDims)
                            .Theta = 89.9 'same as 0
                        Case Project.Faces.Face3
                            .Theta = 180
                        Case Project.Faces.Face4
                            .Theta = 270
                            .ZoneIndex = 0
                            ' Same two-step sequence as face 2: zone 0 at exactly 270 degrees,
                            ' then the main loop at 270.1.
                            AddZone(_breApps.BreCpControl, .ZoneIndex, face, FrameDims, BuildingDims)
                            .Theta = 270.1 'same as 0
                    End Select

                ' Every other roof type uses the plain face angle, with no extra zone added
                ' before the loop.
                Case Else
                    Select Case face
                        Case Project.Faces.Face1
                            .Theta = 0
                        Case Project.Faces.Face2
                            .Theta = 90
                        Case Project.Faces.Face3
                            .Theta = 180
                        Case Project.Faces.Face4
                            .Theta = 270
                    End Select
            End Select
        End With

        'add all zones first because all definitions lie on the main palette.
        For i As Integer = 0 To 25
            With _breApps.BreCpControl
                .ZoneIndex = i
                ' AddZone adds nothing for an index the control reports as not Valid, or whose
                ' zone dimensions are not Valid. Looping over the full 0 to 25 range for every
                ' roof type therefore adds only the indexes that pass both checks.
                AddZone(_breApps.BreCpControl, .ZoneIndex, face, FrameDims, BuildingDims)
            End With
        Next
        'remove all the zones that are not relevant first.
        For i As Integer = Me.Count - 1 To 0 Step -1
            ' The loop counts down, so removing item i shifts only items already visited.
            ' Counting up would skip the item that follows each removal.
            With Me(i)
                If .PurgeZone Then
                    Me.Remove(Me(i))
                End If
            End With
        Next
        With _breApps.BreCpControl
            ' This second pass remaps the calculated coefficients by roof type. It writes only
            ' the _Calculated fields and ZoneString, never the Original fields set by AddZone.
            ' A zone can therefore read another zone's original values at any point in a loop
            ' without depending on iteration order.
            Select Case .TypeIndex
                Case BreApps.BreCpBuildingTypes.FlatRoof 'probably not needed because we shouldn't have any internal zones for a flat roof
                Case BreApps.BreCpBuildingTypes.MonoPitchedRoof
                    ' For monopitched roofs the clamp runs on face 1 for every frame except
                    ' the first, and on face 3 for every frame except the last. Faces 2 and 4
                    ' leave it False. With a single frame, frame 1 is both first and last, so
                    ' neither face clamps.
                    Dim calculateNegativePressure As Boolean = False
                    Select Case face
                        Case Project.Faces.Face1
                            calculateNegativePressure = frameNumber <> 1
                        Case Project.Faces.Face2 'not relevant
                        Case Project.Faces.Face3
                            calculateNegativePressure = frameNumber <> numberOfFrames
                        Case Project.Faces.Face4 'not relevant
                    End Select

                    'We always need both suction and pressure but in some instances, cpe will result in a positive cpe, greater than zero, and that should not be the case...
                    If calculateNegativePressure Then
                        'this is to stop cpe on windward side of a monopitched building to become positive due to sheltering affect... usually cpe results in 0 to -0.4, but there is one case, norm sheltered building, that results in -0.01, basically a 0.
                        For Each extPressureZone As ExternalPressureCoefficientZone In Me
                            With extPressureZone
                                ' A zone with positive pressure gets pressure 0 and suction
                                ' raised to at least 0.4. Suction is stored as a positive
                                ' magnitude, so Max keeps the stronger value. Example:
                                ' pressure 0.2 with suction 0.1 becomes pressure 0 and suction
                                ' 0.4, while a suction of 0.6 stays 0.6. The frame reductions
                                ' further down still apply, so 0.4 on face 1, frame 3 of 5,
                                ' ends as 0.24.
                                If .ExternalCoefficientFactor_Cpe_Pressure_Calculated > 0 Then
                                    .ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                                    .ExternalCoefficientFactor_Cpe_Suction_calculated = Math.Max(.ExternalCoefficientFactor_Cpe_Suction_calculated, 0.4)
                                End If
                            End With
                        Next
                    End If
                ' Duopitched roofs are remapped by face. Faces 1 and 3 go by slope count and
                ' frame position. Faces 2 and 4 take the larger of the two slopes' results.
                Case BreApps.BreCpBuildingTypes.DuoPitchedRoof
                    Select Case face
                        Case Project.Faces.Face1
                            ' Frame position and slope count decide how each zone's calculated
                            ' values are replaced. Only zones A, B, C and E, F, G are
                            ' rewritten, except in the one-slope first-frame branch, which
                            ' renames every zone. Any other zone keeps its AddZone values.
                            For Each extPressureZone As ExternalPressureCoefficientZone In Me
                                'rebuild the duopitch model for the windward side external pressure coefficients because there is no way to get the correct values without it.
                                If (FrameDims.Face1RoofPitch_degrees > 0 And Math.Abs(FrameDims.Face1RoofPitch_degrees - FrameDims.Face3RoofPitch_degrees) > 10) Then '2 sloped duo pitch building
                                    ' Select Case takes the first matching Case. With a single
                                    ' frame, frame 1 lands in Case 1 and the numberOfFrames
                                    ' branch is not reached.
                                    Select Case frameNumber
                                        Case 1
                                            'End Frame - rebuild normal model
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    'End Frame - rebuild normal model
                                                    'Calculates pressure coefficients as if windward model was exactly the same as the leeward model.
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.MonoPitchedRoof
                                                    ' Switches the shared control to the monopitched
                                                    ' model and replays this zone's own pitch, index and
                                                    ' angle, as saved by AddZone, to get fresh
                                                    ' coefficients. TypeIndex is set back to
                                                    ' DuoPitchedRoof afterwards because the reduction
                                                    ' pass tests it and would skip its duopitch factors
                                                    ' otherwise. Roof_Pitch, ZoneIndex, Theta and
                                                    ' Suction are left as set here.
                                                    .Roof_Pitch = extPressureZone.Roof_Pitch
                                                    .ZoneIndex = extPressureZone.ZoneIndex
                                                    .Theta = extPressureZone.Theta_degrees
                                                    'End of two sloped roof building...
                                                    .Suction = False
                                                    ' Same sign split as in AddZone. A negative Cpe
                                                    ' counts as no pressure, a positive Cpe counts as no
                                                    ' suction, and suction is stored negated as a
                                                    ' positive number.
                                                    If .Cpe < 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .Cpe
                                                    End If
                                                    .Suction = True
                                                    If .Cpe > 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = ReverseSign(.Cpe)
                                                    End If
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof
                                                ' On the first frame of a two-slope roof, zones E, F
                                                ' and G are renamed four letters back with a fixed
                                                ' "-ve" suffix: "E" becomes "A-ve", "F" becomes
                                                ' "B-ve" and "G" becomes "C-ve". Their coefficients
                                                ' come from their own reversed leeward run, which
                                                ' used the other slope's pitch negated.
                                                Case "E", "F", "G"
                                                    'The rules have changed... duopitch buildings can have a maximum
                                                    'Eaves_Pitch of 5% so there is no need trap the following.
                                                    extPressureZone.ZoneString = Chr(Asc(extPressureZone.ZoneString_Original) - 4) & "-ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward
                                            End Select
                                        ' Last frame of a two-slope roof on face 1. Zones A, B
                                        ' and C borrow the reversed windward results of the
                                        ' zone four letters on, while E, F and G are rebuilt
                                        ' from the monopitched model.
                                        Case numberOfFrames
                                            'end frame of a two sloped duopitch building on the windward side: build four slope leeward slope (use ABC zones that are calculated as per normal... one slope, quot it backwards and add 4)
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    ' Adding 4 to the character code maps "A" to "E",
                                                    ' "B" to "F" and "C" to "G". The suffix is "-ve"
                                                    ' when this zone's Roof_Pitch is zero or positive
                                                    ' and "+ve" when it is negative; IIf returns Object,
                                                    ' hence ToString. Example: zone "B" with pitch 12 is
                                                    ' shown as "F-ve" and takes zone F's reversed
                                                    ' windward values.
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    ' Replays zone E, F or G through the monopitched
                                                    ' model with the other slope's pitch and a zone
                                                    ' index four lower, matching the four-letter shift
                                                    ' used for the names. DuoPitchedRoof is then
                                                    ' restored for the reduction pass.
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.MonoPitchedRoof
                                                    .Roof_Pitch = extPressureZone.RoofPitch_Original_NormalLeeward
                                                    .ZoneIndex = (extPressureZone.ZoneIndex - 4)
                                                    .Theta = extPressureZone.Theta_degrees
                                                    .Suction = False
                                                    If .Cpe < 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .Cpe
                                                    End If
                                                    .Suction = True
                                                    If .Cpe > 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = ReverseSign(.Cpe)
                                                    End If
                                                    'reset the building type to duopitch roof
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof
                                            End Select
                                        ' Interior frames of a two-slope roof. A, B and C take
                                        ' the partner zone's reversed windward values, as on
                                        ' the last frame. E, F and G keep their letter and
                                        ' take their own reversed leeward values, with the
                                        ' opposite suffix rule: "-ve" when the pitch is
                                        ' negative and "+ve" otherwise.
                                        Case Else
                                            'internal section 
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward
                                            End Select
                                    End Select
                                Else 'one sloped roof building
                                    ' One-slope roof, first frame. Every zone is renamed with
                                    ' its own letter plus a suffix: "-ve" for a negative
                                    ' pitch, "+ve" otherwise. E, F and G switch to their
                                    ' normal leeward values, while A, B and C keep the normal
                                    ' windward values that AddZone left in the calculated
                                    ' fields.
                                    Select Case frameNumber
                                        Case 1
                                            'although there is probably no model for the shortest frame of a single sloped duopitch building, we use positive +ve for the leeward side.
                                            extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "E", "F", "G"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward
                                            End Select
                                        Case Else
                                            'for anything else we use -ve zones for end frame windward and ABC zones for internal frame windward walls variables. They mimic normal zones ABCD at 90 degrees.
                                            Select Case extPressureZone.ZoneString_Original
                                                ' Any other frame of a one-slope roof. A, B and C
                                                ' are renamed and filled exactly as in the two-slope
                                                ' interior case, from the partner zone's reversed
                                                ' windward results; E, F and G keep their letter and
                                                ' use normal leeward values.
                                                Case "A", "B", "C"
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    'no point in supressing positive - suction pressure coefficients for a monopitched building... only higher pitch buildings have enough pitch to make a difference.
                                                    extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward
                                            End Select
                                    End Select
                                End If
                            Next

                        Case Project.Faces.Face2

                            ' When both slopes have the same pitch, the normal windward and
                            ' leeward runs used the same pitch, so the values AddZone stored
                            ' are kept. Otherwise each zone takes the larger of its normal
                            ' windward and normal leeward results, separately for pressure and
                            ' suction; because suction is a positive magnitude, Max picks the
                            ' stronger suction. Example: pressures 0 and 0.2 give 0.2, and
                            ' suctions 0.9 and 1.1 give 1.1.
                            If FrameDims.Face1RoofPitch_degrees = FrameDims.Face3RoofPitch_degrees Then
                                'no need for any transform
                            Else
                                For Each extPressureZone As ExternalPressureCoefficientZone In Me
                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = Math.Max(extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalWindward, extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward)
                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = Math.Max(extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalWindward, extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward)
                                Next
                            End If

                        Case Project.Faces.Face3
                            'same as face one - leeward is windward, windward is leeward...
                            For Each extPressureZone As ExternalPressureCoefficientZone In Me
                                'rebuild the duopitch model for the windward side external pressure coefficients because there is no way to get the correct values without it.
                                If (FrameDims.Face1RoofPitch_degrees > 0 And Math.Abs(FrameDims.Face1RoofPitch_degrees - FrameDims.Face3RoofPitch_degrees) > 10) Then '2 sloped duo pitch building
                                    ' Mirrors face 1 with the end frames swapped. The last
                                    ' frame gets the rebuild that frame 1 gets on face 1, and
                                    ' frame 1 gets the last-frame treatment. Because Case
                                    ' numberOfFrames is listed first, a single-frame building
                                    ' takes the rebuild branch here. The two-slope test still
                                    ' checks the face 1 pitch for being positive, as on face
                                    ' 1.
                                    Select Case frameNumber
                                        Case numberOfFrames
                                            'End Frame - rebuild normal model
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    'End Frame - rebuild normal model
                                                    'Calculates pressure coefficients as if windward model was exactly the same as the leeward model.
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.MonoPitchedRoof
                                                    .Roof_Pitch = extPressureZone.Roof_Pitch
                                                    .ZoneIndex = extPressureZone.ZoneIndex
                                                    .Theta = extPressureZone.Theta_degrees
                                                    .Suction = False
                                                    If .Cpe < 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .Cpe
                                                    End If
                                                    .Suction = True
                                                    If .Cpe > 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = ReverseSign(.Cpe)
                                                    End If
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof
                                                Case "E", "F", "G"
                                                    'The rules have changed... duopitch buildings can have a maximum
                                                    'Eaves_Pitch of 5% so there is no need trap the following.
                                                    extPressureZone.ZoneString = Chr(Asc(extPressureZone.ZoneString_Original) - 4) & "-ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward
                                            End Select
                                        ' On face 3, frame 1 is the far end frame. A, B and C
                                        ' borrow the partner zone's reversed windward values,
                                        ' and E, F and G are replayed through the monopitched
                                        ' model with the other slope's pitch and an index four
                                        ' lower, as for the last frame on face 1.
                                        Case 1
                                            'end frame of a two sloped duopitch building on the windward side: build four slope leeward slope (use ABC zones that are calculated as per normal... one slope, quot it backwards and add 4)
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.MonoPitchedRoof
                                                    .Roof_Pitch = extPressureZone.RoofPitch_Original_NormalLeeward
                                                    .ZoneIndex = (extPressureZone.ZoneIndex - 4)
                                                    .Theta = extPressureZone.Theta_degrees
                                                    .Suction = False
                                                    If .Cpe < 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .Cpe
                                                    End If
                                                    .Suction = True
                                                    If .Cpe > 0 Then
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = 0
                                                    Else
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = ReverseSign(.Cpe)
                                                    End If
                                                    'reset the building type to duopitch roof
                                                    .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof
                                            End Select
                                        ' Interior frames on face 3 follow the same rules as
                                        ' interior frames on face 1: A, B and C borrow from
                                        ' the partner zone, and E, F and G keep their letter
                                        ' with reversed leeward values.
                                        Case Else
                                            'internal section 
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward
                                            End Select
                                    End Select
                                Else
                                    Select Case frameNumber
                                        ' One-slope roof on face 3, last frame. Every zone is
                                        ' renamed with its letter and a pitch-sign suffix, and
                                        ' E, F and G take normal leeward values, mirroring the
                                        ' first frame on face 1.
                                        Case numberOfFrames
                                            'although there is probably no model for the shortest frame of a single sloped duopitch building, we use positive +ve for the leeward side.
                                            extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "E", "F", "G"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward
                                            End Select
                                        ' Other frames of a one-slope roof on face 3. A, B and
                                        ' C borrow the partner zone's reversed windward
                                        ' values, while E, F and G keep their letter and take
                                        ' their own reversed leeward values.
                                        Case Else
                                            'for anything else we use -ve zones for end frame windward and ABC zones for internal frame windward walls variables. They mimic normal zones ABCD at 90 degrees.
                                            Select Case extPressureZone.ZoneString_Original
                                                Case "A", "B", "C"
                                                    letter = Chr(Asc(extPressureZone.ZoneString_Original) + 4)
                                                    extPressureZone.ZoneString = letter & IIf(extPressureZone.Roof_Pitch < 0, "+", "-").ToString & "ve"
                                                    With Me(letter)
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = .ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward
                                                    End With
                                                Case "E", "F", "G"
                                                    'no point in supressing positive - suction pressure coefficients for a monopitched building... only higher pitch buildings have enough pitch to make a difference.
                                                    extPressureZone.ZoneString = extPressureZone.ZoneString_Original & IIf(extPressureZone.Roof_Pitch < 0, "-", "+").ToString & "ve"
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward
                                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward
                                            End Select
                                    End Select
                                End If
                            Next

                        ' Same rule as face 2, comparing the face 1 and face 3 pitches.
                        ' AddZone also took face 1's pitch as the normal face for face 4, so
                        ' windward and leeward here mean the face 1 and face 3 slopes.
                        Case Project.Faces.Face4
                            'same as face two - leeward (pitch) is windward, windward is pitch...
                            If FrameDims.Face1RoofPitch_degrees = FrameDims.Face3RoofPitch_degrees Then
                                'no need for any transform
                            Else
                                For Each extPressureZone As ExternalPressureCoefficientZone In Me
                                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = Math.Max(extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalWindward, extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward)
                                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = Math.Max(extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalWindward, extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward)
                                Next
                            End If
                        Case Else
                    End Select
                ' Hipped roofs, and any type not listed, keep the coefficients exactly as
                ' AddZone calculated them.
                Case BreApps.BreCpBuildingTypes.HippedRoof
                Case Else
            End Select
        End With

        With _breApps.BreCpControl
            ' Flat roofs skip the frame-position reductions entirely. For other types the
            ' reductions apply on faces 1 and 3, scaling the calculated pressure and suction
            ' of each zone by the same factor.
            If .TypeIndex = BreApps.BreCpBuildingTypes.FlatRoof Then
                'nothing to do here, just make sure that the code doesn't reach the END IF statement below.
            Else
                'for all types that are not flat, bring back the coefficients to every zone.
                If face = Project.Faces.Face1 Or face = Project.Faces.Face3 Then
                    For Each extPressureZone As ExternalPressureCoefficientZone In Me
                        'EXTERNAL COEFFICIENTS MODIFICATION
                        Select Case face
                            Case Project.Faces.Face1
                                ' Face 1 factors by frame. Frame 1 keeps its values, except E,
                                ' F and G on a two-slope duopitch roof, which are multiplied
                                ' by 0.8. Frame 2 is multiplied by 0.8, or 0.6 for those
                                ' zones. The last two frames are multiplied by 0.6, or 1.0 for
                                ' those zones, and every other frame by 0.6. Select Case takes
                                ' the first match, so with three frames frame 2 falls under
                                ' Case 2, not numberOfFrames - 1.
                                Select Case frameNumber
                                    Case 1
                                        If .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof Then
                                            If (FrameDims.Face1RoofPitch_degrees > 0 And Math.Abs(FrameDims.Face1RoofPitch_degrees - FrameDims.Face3RoofPitch_degrees) > 10) Then '2 sloped duo pitch building
                                                Select Case extPressureZone.ZoneString_Original
                                                    Case "E", "F", "G"
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= 0.8
                                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= 0.8
                                                End Select
                                            End If
                                        End If
                                    Case 2
                                        ' Example for a five-frame two-slope duopitch roof: at
                                        ' frame 2, zone F with suction 1.0 ends at 0.6, while
                                        ' zone B with the same suction ends at 0.8.
                                        Dim cfe As Double = 0.8
                                        If .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof Then
                                            If (FrameDims.Face1RoofPitch_degrees > 0 And Math.Abs(FrameDims.Face1RoofPitch_degrees - FrameDims.Face3RoofPitch_degrees) > 10) Then '2 sloped duo pitch building
                                                Select Case extPressureZone.ZoneString_Original
                                                    Case "E", "F", "G"
                                                        cfe = 0.6
                                                End Select
                                            End If
                                        End If
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= cfe
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= cfe
                                    Case numberOfFrames, numberOfFrames - 1
                                        ' A factor of 1.0 leaves E, F and G of a two-slope
                                        ' duopitch roof unreduced on the last two frames,
                                        ' while every other zone there is cut to 0.6 of its
                                        ' value.
                                        Dim cfe As Double = 0.6
                                        If .TypeIndex = BreApps.BreCpBuildingTypes.DuoPitchedRoof Then
                                            If (FrameDims.Face1RoofPitch_degrees > 0 And Math.Abs(FrameDims.Face1RoofPitch_degrees - FrameDims.Face3RoofPitch_degrees) > 10) Then '2 sloped duo pitch building
                                                Select Case extPressureZone.ZoneString_Original
                                                    Case "E", "F", "G"
                                                        cfe = 1.0
                                                End Select
                                            End If
                                        End If
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= cfe
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= cfe
                                    Case Else '-40% reduction
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= 0.6
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= 0.6
                                End Select
                            Case Project.Faces.Face2 'this condition is the same for all faces apart from the windward-leeward faces.
                            Case Project.Faces.Face3
                                ' Face 3 factors by frame, with no special case for roof type
                                ' or zone. The last frame is unchanged, the frame before it is
                                ' multiplied by 0.8, and all others by 0.6. Example with five
                                ' frames: a suction of 1.2 becomes 0.72 on frames 1 to 3 and
                                ' 0.96 on frame 4, and stays 1.2 on frame 5. With one frame,
                                ' frame 1 is the last frame and stays unchanged.
                                Select Case frameNumber
                                    Case numberOfFrames
                                        'colaterals... do nothing as there is no room for adjustments...
                                    Case numberOfFrames - 1
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= 0.8
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= 0.8
                                    Case Else
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated *= 0.6
                                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated *= 0.6
                                End Select
                            Case Project.Faces.Face4
                        End Select
                    Next
                End If
            End If
        End With

        ' Every zone gets the same worst-case q and Ca for this face, whatever its position on
        ' the roof; the values are found per face, not per zone.
        For Each extPressureZone As ExternalPressureCoefficientZone In Me
            extPressureZone.WorstCase_DynamicPressure_q = maxDynamicPressure_q
            extPressureZone.WorstCase_SizeEffectFactor_Ca = maxSizeEffectFactor_Ca
        Next

    End Sub

    ''' <summary>
    ''' Asks the shared control for the zone at the current index and writes it into this
    ''' collection, reusing an existing zone with the same name or creating one. Each zone is
    ''' evaluated at four pitches, each as pressure and suction: the face's own pitch (normal
    ''' windward), the other slope's pitch (normal leeward), and both negated (reversed windward
    ''' and reversed leeward). Example for face 1 with slopes of 15 and 5: pitches 15, 5, -15
    ''' and -5. breCpControl is typed Object, so its members are resolved at run time.
    ''' </summary>
    Private Sub AddZone(ByVal breCpControl As Object, ByVal zoneIndex As Integer, ByVal face As Project.Faces, ByVal frame As BuildingDimensionsFrame, ByVal buildingDims As BuildingDimensions)
        Dim pitchNormalFace As Single = 0
        Dim theOtherPitchNormalFace As Single = 0
        Dim pitchReversedNormalFaceLeeward As Single = 0
        Dim theOtherPitchReversedNormalFaceLeeward As Single = 0
        With breCpControl
            Select Case .TypeIndex
                Case BreApps.BreCpBuildingTypes.FlatRoof
                    pitchNormalFace = 0
                    theOtherPitchNormalFace = 0
                Case BreApps.BreCpBuildingTypes.MonoPitchedRoof
                    pitchNormalFace = frame.RoofPitch_degrees
                    theOtherPitchNormalFace = frame.RoofPitch_degrees
                Case BreApps.BreCpBuildingTypes.DuoPitchedRoof
                    ' Face 3 treats its own slope as the normal face. Faces 1, 2 and 4 all
                    ' treat the face 1 slope as normal and the face 3 slope as the other.
                    Select Case face
                        Case Project.Faces.Face1
                            pitchNormalFace = frame.Face1RoofPitch_degrees
                            theOtherPitchNormalFace = frame.Face3RoofPitch_degrees
                        Case Project.Faces.Face2
                            pitchNormalFace = frame.Face1RoofPitch_degrees
                            theOtherPitchNormalFace = frame.Face3RoofPitch_degrees
                        Case Project.Faces.Face3
                            pitchNormalFace = frame.Face3RoofPitch_degrees
                            theOtherPitchNormalFace = frame.Face1RoofPitch_degrees
                        Case Project.Faces.Face4
                            pitchNormalFace = frame.Face1RoofPitch_degrees
                            theOtherPitchNormalFace = frame.Face3RoofPitch_degrees
                    End Select
                ' Flat, monopitched and hipped roofs have a single pitch, so the other pitch
                ' equals the normal one and the leeward runs repeat the windward pitch.
                Case BreApps.BreCpBuildingTypes.HippedRoof
                    pitchNormalFace = frame.HippedRoofPitch_degrees
                    theOtherPitchNormalFace = frame.HippedRoofPitch_degrees
                Case Else
            End Select

            ' Reversal is plain negation: a pitch of 15 degrees becomes -15, and 0 stays 0, so
            ' flat roofs get four runs at the same pitch.
            pitchReversedNormalFaceLeeward = -pitchNormalFace
            theOtherPitchReversedNormalFaceLeeward = -theOtherPitchNormalFace

            ' Set before Valid and ZoneString are read, so the zone is checked and named with
            ' the normal face's pitch in place. The later runs change only Roof_Pitch and
            ' Suction.
            .Roof_Pitch = pitchNormalFace

            If .Valid Then
                'this is just adding zones, add the windward zone and add the leeward one too - it is just modifying pressures, not adding or removing zones.
                Dim isNewZone As Boolean = False
                ' Looks the zone up by the control's zone string, which matches the
                ' ZoneString_Original stored by an earlier call, so recalculation reuses the
                ' same object. A new zone is built with this collection as its owner but is
                ' added only at the end, and only if its dimensions are valid; otherwise it is
                ' dropped.
                Dim extPressureZone As ExternalPressureCoefficientZone = Me(.ZoneString)
                If extPressureZone Is Nothing Then
                    isNewZone = True
                    extPressureZone = New ExternalPressureCoefficientZone(Me)
                End If
                ' Cleared only once the dimensions are Valid, so an existing zone whose new
                ' ZoneDimensions are not Valid is purged, as a new one is dropped.
                Dim zoneDims As New ZoneDimensions(extPressureZone, breCpControl, frame, buildingDims)
                If zoneDims.Valid Then
                    extPressureZone.PurgeZone = False
                    extPressureZone.ZoneIndex = zoneIndex
                    ' ZoneString and ZoneString_Original start equal. Calculate may later
                    ' rewrite ZoneString for display but keeps matching on the original.
                    extPressureZone.ZoneString = .ZoneString
                    extPressureZone.ZoneString_Original = .ZoneString
                    extPressureZone.ZoneDimensions = zoneDims

                    ' The angle, plan dimensions and pitch are copied onto the zone so that
                    ' Calculate can later replay this zone through the control with its own
                    ' settings.
                    extPressureZone.Theta_degrees = .Theta
                    extPressureZone.Dim_L = .Dim_L
                    extPressureZone.Dim_W = .Dim_W
                    extPressureZone.Dim_H = .Dim_H
                    extPressureZone.Dim_gap = .Dim_gap

                    extPressureZone.Roof_Pitch = .Roof_Pitch
                    extPressureZone.RoofPitch_Original_NormalWindward = .Roof_Pitch

                    ' Each run reads Cpe with Suction False for pressure and with Suction True
                    ' for suction, and splits the result by sign. Pressure keeps a
                    ' non-negative value and zeroes a negative one; suction negates a
                    ' non-positive value and zeroes a positive one. Examples: Cpe 0.3 gives
                    ' pressure 0.3 and suction 0, Cpe -0.8 gives pressure 0 and suction 0.8,
                    ' and Cpe 0 gives 0 for both.
                    .Suction = False
                    If .Cpe < 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated = .Cpe
                    End If
                    ' The windward result is stored twice: in the _Calculated fields, which
                    ' Calculate rewrites, and in the Original fields, which stay as the
                    ' reference for remapping.
                    extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalWindward = extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Calculated

                    .Suction = True
                    If .Cpe > 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated = ReverseSign(.Cpe)
                    End If
                    extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalWindward = extPressureZone.ExternalCoefficientFactor_Cpe_Suction_calculated

                    '-------------------------------------------
                    .Roof_Pitch = theOtherPitchNormalFace
                    ' Leeward run with the other slope's pitch. Its results go only to
                    ' Original fields, so the calculated values remain the windward ones until
                    ' Calculate remaps them.
                    extPressureZone.RoofPitch_Original_NormalLeeward = .Roof_Pitch
                    .Suction = False
                    If .Cpe < 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward = .Cpe
                    End If
                    .Suction = True
                    If .Cpe > 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward = ReverseSign(.Cpe)
                    End If

                    '-------------------------------------------
                    .Roof_Pitch = pitchReversedNormalFaceLeeward
                    ' Reversed windward run with the face's own pitch negated. Calculate
                    ' borrows these values for zones A, B and C from the zone four letters on.
                    extPressureZone.RoofPitch_Original_ReversedWindward = .Roof_Pitch
                    .Suction = False
                    If .Cpe < 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward = .Cpe
                    End If
                    .Suction = True
                    If .Cpe > 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward = ReverseSign(.Cpe)
                    End If

                    '-------------------------------------------
                    .Roof_Pitch = theOtherPitchReversedNormalFaceLeeward
                    ' Reversed leeward run with the other pitch negated. Roof_Pitch is left at
                    ' this value on the shared control; the next AddZone call sets it again
                    ' before reading anything.
                    extPressureZone.RoofPitch_Original_ReversedLeeward = .Roof_Pitch
                    .Suction = False
                    If .Cpe < 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward = .Cpe
                    End If
                    .Suction = True
                    If .Cpe > 0 Then
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward = 0
                    Else
                        extPressureZone.ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward = ReverseSign(.Cpe)
                    End If


                    ' Adding at the end keeps a new zone that fails its dimension check out of
                    ' the list. Existing zones are already in the list and are updated in
                    ' place.
                    If isNewZone Then
                        Me.Add(extPressureZone)
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Turns a negative suction Cpe into the positive magnitude stored on zones.
    ''' </summary>
    Private Function ReverseSign(ByVal value As Double) As Double
        Return -value
    End Function

    ''' <summary>
    ''' Parameterised read-only property. It runs the same wind-direction search as
    ''' GetWorstCaseDynamicPressureValues but returns only the dynamic pressure q of the
    ''' direction with the largest q times Ca product, or 0 if no product is positive.
    ''' </summary>
    Private ReadOnly Property WorstCase_DynamicPressure_q _
        (ByVal parentProject As Project, _
        ByVal orientationUnknown As Boolean, _
        ByVal orientationAngle_degrees As Double, _
        ByVal face As Project.Faces) _
        As Double
        Get
            Dim maxProduct As Double = 0
            Dim maxDynamicPressure_q As Double = 0
            Dim dynamicPressure_q As Double
            Dim sizeEffectFactor_Ca As Double
            Dim product As Double
            Dim adjacentToLowerWindDirectionAngle_degrees As Integer
            Dim highestDynamicPressureWindDirection As DynamicPressureWindDirection
            Dim lowerWindDirectionAngle As Double
            Dim ligherWindDirectionAngle As Double
            Dim higherWindDirectionAngle As Integer
            Dim windDirectionHigherThanNormalFace As Double
            Dim projectPressures As DynamicPressures
            Dim indexOfDynamicPressureLowerThanWindDirection As Integer
            Dim indexOfDynamicPressureHigherThanWindDirection As Integer
            Dim angleBetweenLowerDynamicPressureAndLargerWindDirection As Integer
            Dim angleBetweenLargerDynamicPressureAndLowerWindDirection As Integer
            Dim angle_degrees As Integer
            If orientationUnknown Then
                projectPressures = parentProject.DynamicPressures
                For Each highestDynamicPressureWindDirection In projectPressures.RoofDynamicPressureWindDirections
                    With highestDynamicPressureWindDirection
                        dynamicPressure_q = .DynamicPressure_q
                        product = dynamicPressure_q * .SizeEffectFactor_Ca
                    End With
                    If product > maxProduct Then
                        maxProduct = product
                        maxDynamicPressure_q = dynamicPressure_q
                    End If
                Next
                projectPressures = Nothing
            Else

                windDirectionHigherThanNormalFace = AngleNormalToFace_degrees(orientationAngle_degrees, face)

                'lower wind direction from face normal
                lowerWindDirectionAngle = windDirectionHigherThanNormalFace - 45
                If lowerWindDirectionAngle Mod 30 = 0 Then
                    adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle
                Else
                    adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle + (30 - AngleToPositive_degrees(lowerWindDirectionAngle) Mod 30)
                End If
                indexOfDynamicPressureLowerThanWindDirection = AngleToIndex(adjacentToLowerWindDirectionAngle_degrees)
                'higher wind direction from face normal
                ligherWindDirectionAngle = windDirectionHigherThanNormalFace + 45
                higherWindDirectionAngle = ligherWindDirectionAngle + (30 - AngleToPositive_degrees(ligherWindDirectionAngle) Mod 30) - 30 Mod 360
                indexOfDynamicPressureHigherThanWindDirection = AngleToIndex(higherWindDirectionAngle)

                projectPressures = parentProject.DynamicPressures

                For windDirection_degrees As Integer = adjacentToLowerWindDirectionAngle_degrees To higherWindDirectionAngle Step 30
                    highestDynamicPressureWindDirection = projectPressures.RoofDynamicPressureWindDirections(AngleToIndex(windDirection_degrees))
                    With highestDynamicPressureWindDirection
                        dynamicPressure_q = .DynamicPressure_q
                        product = dynamicPressure_q * .SizeEffectFactor_Ca
                    End With
                    If product > maxProduct Then
                        maxProduct = product
                        maxDynamicPressure_q = dynamicPressure_q
                    End If
                Next

                'intermediate wind direction from face normal

                If lowerWindDirectionAngle Mod 30 <> 0 Then
                    angleBetweenLowerDynamicPressureAndLargerWindDirection = (12 + (indexOfDynamicPressureLowerThanWindDirection - 1)) Mod 12
                    angleBetweenLargerDynamicPressureAndLowerWindDirection = indexOfDynamicPressureLowerThanWindDirection

                    angle_degrees = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                    Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                    dynamicPressure_q = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                            lowerWindDirectionAngle)

                    sizeEffectFactor_Ca = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                            lowerWindDirectionAngle)


                    product = dynamicPressure_q * sizeEffectFactor_Ca
                    If product > maxProduct Then
                        maxProduct = product
                        maxDynamicPressure_q = dynamicPressure_q
                    End If

                End If
                If lowerWindDirectionAngle Mod 30 <> 0 Then

                    angleBetweenLowerDynamicPressureAndLargerWindDirection = indexOfDynamicPressureHigherThanWindDirection
                    angleBetweenLargerDynamicPressureAndLowerWindDirection = (12 + (indexOfDynamicPressureHigherThanWindDirection + 1)) Mod 12

                    angle_degrees = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                    Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                    dynamicPressure_q = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                                projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                                projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                                    ligherWindDirectionAngle)
                    sizeEffectFactor_Ca = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                                ligherWindDirectionAngle)

                    product = dynamicPressure_q * sizeEffectFactor_Ca
                    If product > maxProduct Then
                        maxProduct = product
                        maxDynamicPressure_q = dynamicPressure_q
                    End If
                End If
                projectPressures = Nothing
            End If
            Return maxDynamicPressure_q
        End Get
    End Property

    ''' <summary>
    ''' Counterpart of the property above. It returns the size effect factor Ca of the direction
    ''' with the largest q times Ca product, or 0 if no product is positive.
    ''' </summary>
    Private ReadOnly Property WorstCase_SizeEffectFactor_Ca _
        (ByVal parentProject As Project, _
        ByVal orientationUnknown As Boolean, _
        ByVal orientationAngle_degrees As Double, _
        ByVal face As Project.Faces) _
        As Double
        Get
            Dim maxProduct As Double = 0
            Dim maxSizeEffectFactor_Ca As Double = 0
            Dim dynamicPressure_q As Double
            Dim sizeEffectFactor_Ca As Double
            Dim product As Double
            Dim adjacentToLowerWindDirectionAngle_degrees As Integer
            Dim highestDynamicPressureWindDirection As DynamicPressureWindDirection
            Dim lowerWindDirectionAngle As Double
            Dim ligherWindDirectionAngle As Double
            Dim higherWindDirectionAngle As Integer
            Dim windDirectionHigherThanNormalFace As Double
            Dim projectPressures As DynamicPressures
            Dim indexOfDynamicPressureLowerThanWindDirection As Integer
            Dim indexOfDynamicPressureHigherThanWindDirection As Integer
            Dim angleBetweenLowerDynamicPressureAndLargerWindDirection As Integer
            Dim angleBetweenLargerDynamicPressureAndLowerWindDirection As Integer
            If orientationUnknown Then
                projectPressures = parentProject.DynamicPressures
                For Each highestDynamicPressureWindDirection In projectPressures.RoofDynamicPressureWindDirections
                    With highestDynamicPressureWindDirection
                        sizeEffectFactor_Ca = .SizeEffectFactor_Ca
                        product = .DynamicPressure_q * sizeEffectFactor_Ca
                    End With
                    If product > maxProduct Then
                        maxProduct = product
                        maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                    End If
                Next
                projectPressures = Nothing
            Else

                windDirectionHigherThanNormalFace = AngleNormalToFace_degrees(orientationAngle_degrees, face)

                'lower wind direction from face normal
                lowerWindDirectionAngle = windDirectionHigherThanNormalFace - 45
                If lowerWindDirectionAngle Mod 30 = 0 Then
                    adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle
                Else
                    adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle + (30 - AngleToPositive_degrees(lowerWindDirectionAngle) Mod 30)
                End If
                indexOfDynamicPressureLowerThanWindDirection = AngleToIndex(adjacentToLowerWindDirectionAngle_degrees)
                'higher wind direction from face normal
                ligherWindDirectionAngle = windDirectionHigherThanNormalFace + 45
                higherWindDirectionAngle = ligherWindDirectionAngle + (30 - AngleToPositive_degrees(ligherWindDirectionAngle) Mod 30) - 30 Mod 360
                indexOfDynamicPressureHigherThanWindDirection = AngleToIndex(higherWindDirectionAngle)

                projectPressures = parentProject.DynamicPressures

                For windDirection_degrees As Integer = adjacentToLowerWindDirectionAngle_degrees To higherWindDirectionAngle Step 30
                    highestDynamicPressureWindDirection = projectPressures.RoofDynamicPressureWindDirections(AngleToIndex(windDirection_degrees))
                    With highestDynamicPressureWindDirection
                        sizeEffectFactor_Ca = .SizeEffectFactor_Ca
                        product = .DynamicPressure_q * sizeEffectFactor_Ca
                    End With
                    If product > maxProduct Then
                        maxProduct = product
                        maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                    End If
                Next

                'intermediate wind direction from face normal

                If lowerWindDirectionAngle Mod 30 <> 0 Then
                    angleBetweenLowerDynamicPressureAndLargerWindDirection = (12 + (indexOfDynamicPressureLowerThanWindDirection - 1)) Mod 12
                    angleBetweenLargerDynamicPressureAndLowerWindDirection = indexOfDynamicPressureLowerThanWindDirection

                    Dim angle1_degrees As Integer = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                    Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                    dynamicPressure_q = ValueForIntermediateAngle(angle1_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                        lowerWindDirectionAngle)
                    sizeEffectFactor_Ca = ValueForIntermediateAngle(angle1_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                        lowerWindDirectionAngle)
                    product = dynamicPressure_q * sizeEffectFactor_Ca
                    If product > maxProduct Then
                        maxProduct = product
                        maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                    End If
                End If
                If lowerWindDirectionAngle Mod 30 <> 0 Then
                    angleBetweenLowerDynamicPressureAndLargerWindDirection = indexOfDynamicPressureHigherThanWindDirection
                    angleBetweenLargerDynamicPressureAndLowerWindDirection = (12 + (indexOfDynamicPressureHigherThanWindDirection + 1)) Mod 12

                    Dim angle1_degrees As Integer = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                    Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                    dynamicPressure_q = ValueForIntermediateAngle(angle1_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                            ligherWindDirectionAngle)
                    sizeEffectFactor_Ca = ValueForIntermediateAngle(angle1_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                            ligherWindDirectionAngle)
                    product = dynamicPressure_q * sizeEffectFactor_Ca
                    If product > maxProduct Then
                        maxProduct = product
                        maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                    End If
                End If
                projectPressures = Nothing
            End If
            Return maxSizeEffectFactor_Ca
        End Get
    End Property
    ''' <summary>
    ''' Finds, for one face, the wind direction with the largest product of dynamic pressure q
    ''' and size effect factor Ca, and returns that direction's q and Ca together through the
    ''' ByRef arguments. Both are written only when a product beats the running maximum, which
    ''' starts at 0, so when no product is positive the caller's values are left as they were.
    ''' With the orientation unknown, every listed direction is scanned. Otherwise the search
    ''' covers the 30-degree grid directions within 45 degrees of the face normal, plus
    ''' interpolated values at the two window edges.
    ''' </summary>
    Private Sub GetWorstCaseDynamicPressureValues(ByVal parentProject As Project, _
        ByVal orientationUnknown As Boolean, _
        ByVal orientationAngle_degrees As Double, _
        ByVal face As Project.Faces, _
        ByRef maxDynamicPressure_q As Double, _
        ByRef maxSizeEffectFactor_Ca As Double)
        Dim maxProduct As Double = 0
        Dim dynamicPressure_q As Double = 0
        Dim sizeEffectFactor_Ca As Double = 0
        Dim product As Double
        Dim adjacentToLowerWindDirectionAngle_degrees As Integer
        Dim highestDynamicPressureWindDirection As DynamicPressureWindDirection
        Dim lowerWindDirectionAngle As Double
        Dim ligherWindDirectionAngle As Double
        Dim higherWindDirectionAngle As Integer
        Dim windDirectionHigherThanNormalFace As Double
        Dim projectPressures As DynamicPressures
        Dim indexOfDynamicPressureLowerThanWindDirection As Integer
        Dim indexOfDynamicPressureHigherThanWindDirection As Integer
        Dim angleBetweenLowerDynamicPressureAndLargerWindDirection As Integer
        Dim angleBetweenLargerDynamicPressureAndLowerWindDirection As Integer
        Dim angle_degrees As Integer
        ' With the orientation unknown, the face plays no part, so every face of every frame
        ' gets the same worst case drawn from all directions.
        If orientationUnknown Then
            projectPressures = parentProject.DynamicPressures
            For Each highestDynamicPressureWindDirection In projectPressures.RoofDynamicPressureWindDirections
                With highestDynamicPressureWindDirection
                    dynamicPressure_q = .DynamicPressure_q
                    sizeEffectFactor_Ca = .SizeEffectFactor_Ca
                    product = dynamicPressure_q * sizeEffectFactor_Ca
                End With
                If product > maxProduct Then
                    maxProduct = product
                    maxDynamicPressure_q = dynamicPressure_q
                    maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                End If
            Next
            projectPressures = Nothing
        Else

            ' Example: an orientation of 10 on face 2 gives a normal of 10 degrees and a
            ' window from -35 to 55.
            windDirectionHigherThanNormalFace = AngleNormalToFace_degrees(orientationAngle_degrees, face)

            'lower wind direction from face normal
            lowerWindDirectionAngle = windDirectionHigherThanNormalFace - 45
            ' Snaps the lower edge up to the next multiple of 30. Example: -35 Mod 30 is -5,
            ' so it is off the grid; AngleToPositive(-35) is 325, 325 Mod 30 is 25, and -35 +
            ' (30 - 25) gives -30. An edge already on the grid is kept as it is.
            If lowerWindDirectionAngle Mod 30 = 0 Then
                adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle
            Else
                adjacentToLowerWindDirectionAngle_degrees = lowerWindDirectionAngle + (30 - AngleToPositive_degrees(lowerWindDirectionAngle) Mod 30)
            End If
            ' AngleToIndex(-30) is 11, the slot for 330 degrees. This index also anchors the
            ' interpolation at the lower edge.
            indexOfDynamicPressureLowerThanWindDirection = AngleToIndex(adjacentToLowerWindDirectionAngle_degrees)
            'higher wind direction from face normal
            ligherWindDirectionAngle = windDirectionHigherThanNormalFace + 45
            ' Snaps the upper edge down to the grid. Mod binds tighter than + and -, so the
            ' trailing term is 30 Mod 360, which is 30. Example: 55 gives AngleToPositive 415,
            ' 415 Mod 30 is 25, and 55 + 5 - 30 is 30. An edge of 60 gives 60 + 30 - 30, so it
            ' stays 60.
            higherWindDirectionAngle = ligherWindDirectionAngle + (30 - AngleToPositive_degrees(ligherWindDirectionAngle) Mod 30) - 30 Mod 360
            indexOfDynamicPressureHigherThanWindDirection = AngleToIndex(higherWindDirectionAngle)

            projectPressures = parentProject.DynamicPressures

            ' Steps through the grid directions in the window, with AngleToIndex mapping
            ' negative angles to their slots. The example window from -30 to 30 reads slots
            ' 11, 0 and 1. When both edges land on the grid, as for a normal of 15 (window -30
            ' to 60), four slots are read and no interpolation follows.
            For windDirection_degrees As Integer = adjacentToLowerWindDirectionAngle_degrees To higherWindDirectionAngle Step 30
                highestDynamicPressureWindDirection = projectPressures.RoofDynamicPressureWindDirections(AngleToIndex(windDirection_degrees))
                With highestDynamicPressureWindDirection
                    dynamicPressure_q = .DynamicPressure_q
                    sizeEffectFactor_Ca = .SizeEffectFactor_Ca
                    product = dynamicPressure_q * sizeEffectFactor_Ca
                End With
                If product > maxProduct Then
                    maxProduct = product
                    maxDynamicPressure_q = dynamicPressure_q
                    maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                End If
            Next

            'intermediate wind direction from face normal

            If lowerWindDirectionAngle Mod 30 <> 0 Then
                ' Interpolates at the lower edge between the slot below the snapped index and
                ' the snapped slot itself. With index 11 these are slot 10 (300 degrees) and
                ' slot 11 (330 degrees). Adding 12 before Mod 12 makes index 0 pair with 11.
                ' Both q and Ca are interpolated, and their product competes with the grid
                ' maximum.
                angleBetweenLowerDynamicPressureAndLargerWindDirection = (12 + (indexOfDynamicPressureLowerThanWindDirection - 1)) Mod 12
                angleBetweenLargerDynamicPressureAndLowerWindDirection = indexOfDynamicPressureLowerThanWindDirection

                angle_degrees = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                ' Example: q of 900 at 300 degrees and 960 at 330 degrees, with a target of
                ' -35 (treated as 325), gives 900 + 60 x 25 / 30 = 950.
                dynamicPressure_q = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                    projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                    projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                        lowerWindDirectionAngle)

                sizeEffectFactor_Ca = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                        lowerWindDirectionAngle)


                product = dynamicPressure_q * sizeEffectFactor_Ca
                If product > maxProduct Then
                    maxProduct = product
                    maxDynamicPressure_q = dynamicPressure_q
                    maxSizeEffectFactor_Ca = sizeEffectFactor_Ca
                End If

            End If
            ' Tests the lower edge again. The upper edge is the lower one plus 90, a multiple
            ' of 30, so both edges are off the grid together and one test serves for both.
            If lowerWindDirectionAngle Mod 30 <> 0 Then

                ' Interpolates at the upper edge between the snapped upper slot and the next
                ' one up. For 30 degrees these are slots 1 and 2 (30 and 60 degrees), with a
                ' target of 55; slot 11 pairs with slot 0.
                angleBetweenLowerDynamicPressureAndLargerWindDirection = indexOfDynamicPressureHigherThanWindDirection
                angleBetweenLargerDynamicPressureAndLowerWindDirection = (12 + (indexOfDynamicPressureHigherThanWindDirection + 1)) Mod 12

                angle_degrees = IndexToAngle_degrees(angleBetweenLowerDynamicPressureAndLargerWindDirection)
                Dim angle2_degrees As Integer = IndexToAngle_degrees(angleBetweenLargerDynamicPressureAndLowerWindDirection)

                dynamicPressure_q = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).DynamicPressure_q, _
                            projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).DynamicPressure_q, _
                                ligherWindDirectionAngle)
                sizeEffectFactor_Ca = ValueForIntermediateAngle(angle_degrees, angle2_degrees, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLowerDynamicPressureAndLargerWindDirection).SizeEffectFactor_Ca, _
                        projectPressures.RoofDynamicPressureWindDirections(angleBetweenLargerDynamicPressureAndLowerWindDirection).SizeEffectFactor_Ca, _
                            ligherWindDirectionAngle)

                product = dynamicPressure_q * sizeEffectFactor_Ca
                If product > maxProduct Then
                    maxProduct = product
                    maxDynamicPressure_q = dynamicPressure_q
                    maxSizeEffectFactor_Ca = sizeEffectFactor_Ca

                End If
            End If
            projectPressures = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Linear interpolation between two angle-value pairs that copes with the 0/360 wrap. The
    ''' upper angle is raised by 360 if it is below the lower one, and the target is shifted by
    ''' 360 into that span. Example: angles 330 and 0 become 330 and 360, and a target of 345
    ''' gives the midpoint of the two values. Equal angles make the divisor zero, which for
    ''' Double gives Infinity or NaN rather than an exception.
    ''' </summary>
    Public Function ValueForIntermediateAngle( _
        ByVal angleLowerThanTarget_degrees As Double, _
        ByVal angleHigherThanTarget_degrees As Double, _
        ByVal valueLowerThanTarget As Double, _
        ByVal valueHigherThanTarget As Double, _
        ByVal targetAngle_degrees As Double) _
        As Double
        If (angleHigherThanTarget_degrees < angleLowerThanTarget_degrees) Then
            angleHigherThanTarget_degrees += 360
        End If
        If (targetAngle_degrees > angleHigherThanTarget_degrees) Then
            targetAngle_degrees -= 360
        End If
        If (targetAngle_degrees < angleLowerThanTarget_degrees) Then
            targetAngle_degrees += 360
        End If
        Return ((valueLowerThanTarget - valueHigherThanTarget) / (angleLowerThanTarget_degrees - angleHigherThanTarget_degrees)) * (targetAngle_degrees - angleLowerThanTarget_degrees) + valueLowerThanTarget
    End Function

    ''' <summary>
    ''' Rounds to the nearest of twelve 30-degree slots, with halves going up. 44 gives (404 +
    ''' 15) / 30 = 13.97, truncated to 13, and Mod 12 gives slot 1 (30 degrees). 45 gives 14,
    ''' which is slot 2 (60 degrees). -30 gives (330 + 15) / 30 = 11.5, so slot 11.
    ''' </summary>
    Private Function AngleToIndex(ByVal angle_degrees As Double) As Integer
        Return CInt(Int((AngleToPositive_degrees(angle_degrees) + 15) / 30)) Mod 12
    End Function

    ''' <summary>
    ''' Inverse of AngleToIndex on the grid: slot 11 gives 330 degrees, and the Mod maps index
    ''' 12 back to 0.
    ''' </summary>
    Public Function IndexToAngle_degrees(ByVal index As Integer) As Double
        Return (index * 30) Mod 360
    End Function

    ''' <summary>
    ''' Adds 360 to the angle's remainder, so the result lies between 0 and 720 rather than 0
    ''' and 360: -35 gives 325, 55 gives 415 and 0 gives 360. Callers only take Mod 30 of the
    ''' result or Mod 12 of a slot count, where the extra 360 (twelve 30-degree slots) makes no
    ''' difference.
    ''' </summary>
    Private Function AngleToPositive_degrees(ByVal angle_degrees As Double) As Double
        Return 360 + (angle_degrees Mod 360)
    End Function

    ''' <summary>
    ''' Face normals are the orientation plus 270, 0, 90 and 180 degrees for faces 1 to 4.
    ''' Example: an orientation of 100 on face 1 gives 370 Mod 360 = 10. An unlisted face
    ''' returns 0. A negative orientation can give a negative result, which the snapping code
    ''' maps through AngleToPositive_degrees.
    ''' </summary>
    Private Function AngleNormalToFace_degrees(ByVal orientationAngle_degrees As Double, ByVal face As Project.Faces) As Double
        Dim normalAngle_degrees As Double
        Select Case face
            Case Project.Faces.Face1
                normalAngle_degrees = orientationAngle_degrees + 270
            Case Project.Faces.Face2
                normalAngle_degrees = orientationAngle_degrees + 0
            Case Project.Faces.Face3
                normalAngle_degrees = orientationAngle_degrees + 90
            Case Project.Faces.Face4
                normalAngle_degrees = orientationAngle_degrees + 180
        End Select
        Return normalAngle_degrees Mod 360
    End Function

#Region " IBindingList implementation "

    Public Sub AddIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.AddIndex

    End Sub

    Public Function AddNew() As System.Object Implements System.ComponentModel.IBindingList.AddNew

    End Function

    ''' <summary>
    ''' Bound controls may edit existing zones but cannot add or remove rows, because AllowNew
    ''' and AllowRemove are False. The rows come from Calculate.
    ''' </summary>
    Public ReadOnly Property AllowEdit() As Boolean Implements System.ComponentModel.IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements System.ComponentModel.IBindingList.AllowNew
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements System.ComponentModel.IBindingList.AllowRemove
        Get
            Return False
        End Get
    End Property

    Public Sub ApplySort(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal direction As System.ComponentModel.ListSortDirection) Implements System.ComponentModel.IBindingList.ApplySort

    End Sub

    Public Function Find(ByVal [property] As System.ComponentModel.PropertyDescriptor, ByVal key As Object) As Integer Implements System.ComponentModel.IBindingList.Find

    End Function

    Public ReadOnly Property IsSorted() As Boolean Implements System.ComponentModel.IBindingList.IsSorted
        Get

        End Get
    End Property

    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler Implements System.ComponentModel.IBindingList.ListChanged

    Public Sub RemoveIndex(ByVal [property] As System.ComponentModel.PropertyDescriptor) Implements System.ComponentModel.IBindingList.RemoveIndex

    End Sub

    Public Sub RemoveSort() Implements System.ComponentModel.IBindingList.RemoveSort

    End Sub

    Public ReadOnly Property SortDirection() As System.ComponentModel.ListSortDirection Implements System.ComponentModel.IBindingList.SortDirection
        Get

        End Get
    End Property

    Public ReadOnly Property SortProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.IBindingList.SortProperty
        Get

        End Get
    End Property

    ''' <summary>
    ''' False tells bound controls not to rely on ListChanged, so they need refreshing after
    ''' Calculate changes the list.
    ''' </summary>
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements System.ComponentModel.IBindingList.SupportsChangeNotification
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' With SupportsSearching and SupportsSorting False, binding clients are told not to use
    ''' Find or ApplySort.
    ''' </summary>
    Public ReadOnly Property SupportsSearching() As Boolean Implements System.ComponentModel.IBindingList.SupportsSearching
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements System.ComponentModel.IBindingList.SupportsSorting
        Get
            Return False
        End Get
    End Property

#End Region

#Region " ITypedList implementation "
    ''' <summary>
    ''' Exposes exactly seven zone properties to data binding, in the fixed order they are added
    ''' below, whatever listAccessors holds. The alphabetical Sort changes only the scan order,
    ''' which the Select Case makes irrelevant. Each name must exist on
    ''' ExternalPressureCoefficientZone; a missing one leaves its variable as Nothing, and
    ''' Nothing is then added to the collection.
    ''' </summary>
    Public Function GetItemProperties(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ITypedList.GetItemProperties
        ' Create a collection to hold only the browsable properties
        ' that you wish end users to see.
        Dim pdc As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        Dim PropertyDescriptorCollection As System.ComponentModel.PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(ExternalPressureCoefficientZone))
        PropertyDescriptorCollection = PropertyDescriptorCollection.Sort()

        Dim pd As PropertyDescriptor
        Dim pdZoneCoefficients As PropertyDescriptor = Nothing
        Dim pdZoneCoefficientsSuction As PropertyDescriptor = Nothing
        Dim pdZoneString As PropertyDescriptor = Nothing
        Dim pdZoneDimensionsString As PropertyDescriptor = Nothing
        Dim pdZoneDynamicPressure As PropertyDescriptor = Nothing
        Dim pdSizeEffectFactor As PropertyDescriptor = Nothing
        Dim pdZoneAppliedLoads As PropertyDescriptor = Nothing
        For Each pd In PropertyDescriptorCollection
            Select Case pd.Name
                Case "ZoneString"
                    pdZoneString = pd
                Case "ZoneDimensionsString"
                    pdZoneDimensionsString = pd
                Case "WorstCase_DynamicPressure_q"
                    pdZoneDynamicPressure = pd
                Case "WorstCase_SizeEffectFactor_Ca"
                    pdSizeEffectFactor = pd
                Case "ExternalCoefficientFactor_Cpe_Pressure"
                    pdZoneCoefficients = pd
                Case "ExternalCoefficientFactor_Cpe_Suction"
                    pdZoneCoefficientsSuction = pd
                Case "ExternalAppliedLoads"
                    pdZoneAppliedLoads = pd
            End Select
        Next
        ' The adding order is the column order a bound grid shows: zone, dimensions, dynamic
        ' pressure, size effect factor, pressure coefficient, suction coefficient and applied
        ' loads.
        pdc.Add(pdZoneString)
        pdc.Add(pdZoneDimensionsString)
        pdc.Add(pdZoneDynamicPressure)
        pdc.Add(pdSizeEffectFactor)
        pdc.Add(pdZoneCoefficients)
        pdc.Add(pdZoneCoefficientsSuction)
        pdc.Add(pdZoneAppliedLoads)


        Return pdc
    End Function

    ''' <summary>
    ''' Fixed list name reported to binding clients, regardless of listAccessors.
    ''' </summary>
    Public Function GetListName(ByVal listAccessors() As System.ComponentModel.PropertyDescriptor) As String Implements System.ComponentModel.ITypedList.GetListName
        Return "ExternalPressureCoefficientZones"
    End Function

#End Region

#End Region

End Class

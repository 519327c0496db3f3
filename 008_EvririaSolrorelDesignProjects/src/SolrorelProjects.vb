Imports System.IO, System.Xml
Imports System.Xml.Serialization
Imports Evriria.Solrorel.Sections
Imports Evriria.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Each delegate follows the sender plus event-args pattern, and the event-args type it names
''' carries the changed value for one project setting.
''' </summary>
Public Delegate Sub SiteSelectedChangedEventHandler(ByVal sender As Object, ByVal e As SiteSelectedChangedEventArgs)
Public Delegate Sub GridReferenceChangedEventHandler(ByVal sender As Object, ByVal e As GridReferenceChangedEventArgs)
Public Delegate Sub PostCodeChangedEventHandler(ByVal sender As Object, ByVal e As PostCodeChangedEventArgs)
Public Delegate Sub DurationChangedEventHandler(ByVal sender As Object, ByVal e As DurationChangedEventArgs)
Public Delegate Sub StartMonthChangedEventHandler(ByVal sender As Object, ByVal e As StartMonthChangedEventArgs)
Public Delegate Sub BuildingLifetimeChangedEventHandler(ByVal sender As Object, ByVal e As BuildingLifetimeChangedEventArgs)
Public Delegate Sub BuildingOrientationUnknownChangedEventHandler(ByVal sender As Object, ByVal e As BuildingOrientationUnknownChangedEventArgs)
Public Delegate Sub AnnualRiskChangedEventHandler(ByVal sender As Object, ByVal e As AnnualRiskChangedEventArgs)

#Region "BuildingDimension"
''' <summary>
''' Holds the X and Y extent of one roof pressure zone, a display flag, a validity flag and the
''' derived areas. The four-argument constructor fills them from a control object, while the other
''' constructors leave them at their defaults.
''' </summary>
Public Class ZoneDimensions

#Region "Member Variables"
    Private _parent As Object = Nothing
    ''' <summary>
    ''' Zone extents are in the units of the control's inputs, and DimensionString labels them "m".
    ''' Zero means not computed, and DimensionString treats a zero Y as a zone with one dimension.
    ''' </summary>
    Private _dimensionX As Double = 0.0
    Private _dimensionY As Double = 0.0
    ''' <summary>
    ''' When True, DimensionString returns an empty string whatever extents are stored.
    ''' </summary>
    Private _displayAsBlank As Boolean = False
    ''' <summary>
    ''' The calculating constructor sets this to True only when both extents are strictly positive.
    ''' The public setter lets callers or deserialization change it afterwards.
    ''' </summary>
    Private _valid As Boolean = False
    ''' <summary>
    ''' Stays Nothing until the calculating constructor builds it, so an instance made with the
    ''' parameterless or parent-only constructor has no areas.
    ''' </summary>
    Private _zoneAreas As ZoneAreas
#End Region

    ''' <summary>
    ''' Excluded from XML serialization, so a deserialized instance has Parent = Nothing until the
    ''' owner sets it again.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get

        Set(ByVal Parent_ As Object)
            _parent = Parent_
        End Set
    End Property

    Public Property DimensionX() As Double
        Get
            Return _dimensionX
        End Get

        Set(ByVal value As Double)
            _dimensionX = value
        End Set
    End Property

    Public Property DimensionY() As Double
        Get
            Return _dimensionY
        End Get

        Set(ByVal value As Double)
            _dimensionY = value
        End Set
    End Property

    Public Property DisplayAsBlank() As Boolean
        Get
            Return _displayAsBlank
        End Get
        Set(ByVal value As Boolean)
            _displayAsBlank = value
        End Set
    End Property

    Public Property Valid() As Boolean
        Get
            Return _valid
        End Get
        Set(ByVal value As Boolean)
            _valid = value
        End Set
    End Property

    Public Property ZoneAreas() As ZoneAreas
        Get
            Return _zoneAreas
        End Get
        Set(ByVal value As ZoneAreas)
            _zoneAreas = value
        End Set
    End Property
    ''' <summary>
    ''' Formats each extent with three decimals and a metre suffix. For example, X 2.5 and Y 1 give
    ''' "2.500 m, 1.000 m", and X 2.5 with Y 0 gives "2.500 m". The property is read-only, so
    ''' XmlSerializer does not write it.
    ''' </summary>
    Public ReadOnly Property DimensionString() As String
        Get
            If _displayAsBlank Then Return ""
            ' A zero Y selects the single-value form, but a zero X is still printed, giving "0.000
            ' m".
            If _dimensionY = 0 Then
                Return Format(_dimensionX, "0.000") & " " & "m"
            Else
                Return Format(_dimensionX, "0.000") & " " & "m" & ", " & Format(_dimensionY, "0.000") & " " & "m"
            End If
        End Get
    End Property

#Region "Constructor"

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor, and all fields keep their defaults.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Stores the owner only, so the extents stay zero and Valid stays False.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        MyBase.New()
        _parent = parent
    End Sub
    ''' <summary>
    ''' Chooses the zone extents from the control's TypeIndex, Theta and ZoneString, then sets Valid
    ''' and builds ZoneAreas. Because breCpControl is typed As Object, Scale_b, Breadth, Depth,
    ''' TypeIndex, Theta and ZoneString are resolved at run time, and a member the object lacks
    ''' throws at that point.
    ''' </summary>
    Public Sub New(ByVal parent As Object, ByVal breCpControl As Object, ByVal frame As BuildingDimensionsFrame, ByVal buildingDimensions As BuildingDimensions)

        ' Chains to the parent-only constructor so that _parent is stored before any calculation.
        Call Me.New(parent)

        ' Assignment narrows the inputs to Single, so every later division runs on Single values
        ' before they are widened into the Double fields.
        Dim CprHeightHausa As Single
        Dim CprWidthHausa As Single
        Dim CprDepthHausa As Single

        ' Scale_b drives the edge strips, and most zones use a tenth, a quarter or a half of it.
        CprHeightHausa = breCpControl.Scale_b
        CprWidthHausa = breCpControl.Breadth
        CprDepthHausa = breCpControl.Depth

        ' Any building type, Theta or zone letter without a matching Case leaves both extents at
        ' zero, which makes Valid False below.
        Select Case breCpControl.TypeIndex
            Case BreApps.BreCpBuildingTypes.FlatRoof
                ' Theta is matched by exact equality, so a value such as 45 falls through to Case
                ' Else.
                Select Case breCpControl.Theta
                    ' Worked example for a flat roof with Scale_b 10, Breadth 30 and Depth 20: A
                    ' is 2.5 by 1, B is 30 - 5 = 25 by 1, C is 30 by 5 - 1 = 4, and D is 30 by 20
                    ' - 5 = 15. Across the breadth 2.5 + 25 + 2.5 = 30, and down the depth 1 + 4 +
                    ' 15 = 20.
                    Case 0, 180
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 4 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else
                        End Select
                    ' Uses the same formulas as the 0 and 180 branch, and the 270 branch below
                    ' repeats them too. A change to one flat-roof formula must therefore be made
                    ' in all three places.
                    Case 90
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 4 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else
                        End Select
                    Case 270
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 4 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else
                        End Select
                    Case Else

                End Select
            ' Monopitch zones at 0 and 180 use half of Scale_b for the corner width instead of a
            ' quarter, and zone C takes the whole remaining depth.
            Case BreApps.BreCpBuildingTypes.MonoPitchedRoof
                Select Case breCpControl.Theta
                    ' With Scale_b 10, Breadth 30 and Depth 20: A is 5 by 1, B is 30 - 10 = 20 by
                    ' 1, and C is 30 by 20 - 1 = 19.
                    Case 0, 180
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprHeightHausa / 2
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 2 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 10
                            Case Else

                        End Select
                    ' The values 89.9 and 90 share this branch, as 270 and 270.1 share the one
                    ' below. AU and AL get identical extents, and the remaining zones follow the
                    ' flat-roof formulas.
                    Case 89.9, 90
                        Select Case breCpControl.ZoneString
                            Case "AU"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "AL"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 4 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else

                        End Select
                    Case 270, 270.1
                        Select Case breCpControl.ZoneString
                            Case "AU"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "AL"
                                _dimensionX = CprHeightHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 4 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else

                        End Select
                    Case Else

                End Select

            ' Duopitch has no Case Else at the Theta level, so an unmatched Theta leaves the
            ' extents at zero just as the other types do.
            Case BreApps.BreCpBuildingTypes.DuoPitchedRoof

                Select Case breCpControl.Theta
                    ' E, F and G mirror A, B and C on the other slope. With Scale_b 10 and Depth
                    ' 20, C and G are each 9 deep, so 1 + 9 + 9 + 1 = 20 covers the depth.
                    Case 0, 180
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprHeightHausa / 2
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 2 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa
                                ' Division binds tighter than subtraction, so this is (Depth - 2 ×
                                ' Scale_b / 10) / 2, which gives (20 - 2) / 2 = 9 for the example
                                ' above.
                                _dimensionY = (CprDepthHausa - CprHeightHausa / 10 * 2) / 2

                            Case "E"
                                _dimensionX = CprHeightHausa / 2
                                _dimensionY = CprHeightHausa / 10
                            Case "F"
                                _dimensionX = CprWidthHausa - (CprHeightHausa / 2 * 2)
                                _dimensionY = CprHeightHausa / 10
                            Case "G"
                                _dimensionX = CprWidthHausa
                                _dimensionY = (CprDepthHausa - CprHeightHausa / 10 * 2) / 2
                            Case Else

                        End Select
                    ' At 90 and 270 the breadth, not Scale_b, sets the widths. With Breadth 30,
                    ' Scale_b 10 and Depth 20, A and B are 7.5 by 1, C is 15 by 4, and D is 15 by
                    ' 15.
                    Case 90
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprWidthHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa / 2
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa / 2
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else
                        End Select

                    Case 270
                        Select Case breCpControl.ZoneString
                            Case "A"
                                _dimensionX = CprWidthHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "B"
                                _dimensionX = CprWidthHausa / 4
                                _dimensionY = CprHeightHausa / 10
                            Case "C"
                                _dimensionX = CprWidthHausa / 2
                                _dimensionY = CprHeightHausa / 2 - CprHeightHausa / 10
                            Case "D"
                                _dimensionX = CprWidthHausa / 2
                                _dimensionY = CprDepthHausa - CprHeightHausa / 2
                            Case Else
                        End Select
                End Select
            ' Hipped roofs ignore Theta and ZoneString, so every zone gets Scale_b / 10 by Scale_b
            ' / 2, for example 1 by 5 for Scale_b 10.
            Case BreApps.BreCpBuildingTypes.HippedRoof
                _dimensionX = CprHeightHausa / 10
                _dimensionY = CprHeightHausa / 2
            Case Else

        End Select 'breCpControl.TypeIndex

        ' Negative results also fail this test. A flat-roof B with Breadth 4 and Scale_b 10 gives
        ' 4 - 5 = -1, so Valid is False.
        If _dimensionX > 0 And _dimensionY > 0 Then
            _valid = True
        Else
            _valid = False
        End If

        ' Built last, after the extents and Valid are final. It receives this instance together
        ' with the same control, frame and building dimensions.
        _zoneAreas = New ZoneAreas(Me, breCpControl, frame, buildingDimensions)

    End Sub

#End Region


End Class
#End Region

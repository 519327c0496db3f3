Option Explicit On
Imports System.Math
Imports Evriria.Solrorel.Sections
Imports Evriria.Drawing

Public Class Bay
    ''' <summary>
    ''' One-based position of the bay, as the code reads it. RunningDimension sums parent items
    ''' 0 through _bayNumber − 1, which includes this bay. The across hip routine reads the
    ''' previous across bay at index _bayNumber − 2. With sizes 6000 and 7500 and _bayNumber 2,
    ''' RunningDimension gives 13500.
    ''' </summary>
    Private _bayNumber As Integer = 0
    ''' <summary>
    ''' Plan start of the bay in millimetres. Along bays start at this X and run in +X. Across
    ''' bays start at this Y and run in +Y. The other coordinate is the base that outline points
    ''' and member coordinates are offset from.
    ''' </summary>
    Private _bayOrigin_mm As Point3DF
    ''' <summary>
    ''' Length of the bay in its running direction, in millimetres. It is added to X for along
    ''' bays and to Y for across bays. It also places the extra members at the far end when a
    ''' bay is the last one.
    ''' </summary>
    Private _baySize_mm As Single = 0
    ''' <summary>
    ''' Members built by the Update methods. The plain UpdateBaySupports overloads clear this
    ''' collection first. The hipped routines only append to it. The along hipped routine also
    ''' adds its hip rakers into the collections of across bays.
    ''' </summary>
    Private _baySupports As BaySupports
    Private _bayPurlins As BayPurlins
    ''' <summary>
    ''' References to rafter objects held inside _baySupports and recorded by UpdateBaySupports.
    ''' The non-hipped apex and eaves Y properties read their coordinates, so one of those
    ''' update calls must run before those properties are used.
    ''' </summary>
    Private _alongLeftHandRafter, _alongRightHandRafter As BaySupport
    ''' <summary>
    ''' Written and read only through their public properties; no other member of this class
    ''' uses them.
    ''' </summary>
    Private _acrossLeftHandRafter, _acrossRightHandRafter As BaySupport

    ''' <summary>
    ''' Stored as Object and converted to Bays by UpdateParentDependentProperties. A parent of
    ''' any other type fails there with an invalid cast.
    ''' </summary>
    Private _parent As Object = Nothing
    ''' <summary>
    ''' Cached ancestors, filled top-down from _parent by UpdateParentDependentProperties: Bays,
    ''' then BuildingBays, then the frame, frames and building dimensions. Most geometry members
    ''' read _parentFrame and _parentBuildingDimensions directly. They throw
    ''' NullReferenceException while these are still Nothing.
    ''' </summary>
    Private _parentBays As Bays
    Private _parentBuildingBays As BuildingBays
    Private _parentFrame As BuildingDimensionsFrame
    Private _parentFrames As BuildingDimensionsFrames
    Private _parentBuildingDimensions As BuildingDimensions
    ''' <summary>
    ''' Copied from the parent Bays when the chain is refreshed, not read live. Later changes on
    ''' the parent are seen only after another refresh.
    ''' </summary>
    Private _isAlongTheBuildingBays As Boolean
    Private _isAcrossTheBuildingBays As Boolean
    ''' <summary>
    ''' Cached pitches, recomputed only when the whole parent chain up to BuildingDimensions
    ''' resolves. A change of roof type or pitch needs another UpdateParentDependentProperties
    ''' call before these values follow it.
    ''' </summary>
    Private _leftSlope_degrees As Double
    Private _rightSlope_degrees As Double

    ''' <summary>
    ''' Excluded from XML serialization, so a deserialized bay has no parent. Assigning Parent
    ''' afterwards rebuilds the cached ancestors and slopes.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            ' This is a reference comparison, so assigning the same parent again does nothing.
            ' To pick up changes in the parent's data, call UpdateParentDependentProperties
            ' directly.
            If Value IsNot _parent Then
                _parent = Value
                UpdateParentDependentProperties()
            End If
        End Set
    End Property

#Region "CalculatedProperties"
    ''' <summary>
    ''' Refreshes every cached ancestor and then the two slopes. Each level is taken from the
    ''' previous level's Parent, and the walk stops at the first Nothing. Deeper fields and the
    ''' slopes keep whatever values they held before, because nothing is cleared.
    ''' </summary>
    Public Sub UpdateParentDependentProperties()
        If _parent IsNot Nothing Then
            ' Implicit conversion from Object: if the parent is not a Bays this line throws,
            ' and the remaining fields stay unchanged.
            _parentBays = _parent
            _isAlongTheBuildingBays = _parentBays.IsAlongTheBuildingBays
            _isAcrossTheBuildingBays = _parentBays.IsAcrossTheBuildingBays
            If _parentBays.Parent IsNot Nothing Then
                _parentBuildingBays = _parentBays.Parent
                If _parentBuildingBays.Parent IsNot Nothing Then
                    _parentFrame = _parentBuildingBays.Parent
                    If _parentFrame.Parent IsNot Nothing Then
                        _parentFrames = _parentFrame.Parent
                        If _parentFrames.Parent IsNot Nothing Then
                            _parentBuildingDimensions = _parentFrames.Parent
                            ' The slope functions read _parentFrame.RoofType and the building
                            ' pitches. That is why they run only inside the innermost check,
                            ' where both are known to be set.
                            _leftSlope_degrees = GetLeftSlope_degrees()
                            _rightSlope_degrees = GetRightSlope_degrees()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region
#Region "Properties"
    Public Property BayNumber() As Integer
        Get
            Return _bayNumber
        End Get
        Set(ByVal Value As Integer)
            _bayNumber = Value
        End Set
    End Property
    Public Property BayOrigin_mm() As Point3DF
        Get
            Return _bayOrigin_mm
        End Get
        Set(ByVal Value As Point3DF)
            _bayOrigin_mm = Value
        End Set
    End Property
    Public Property BaySize_mm() As Single
        Get
            Return _baySize_mm
        End Get
        Set(ByVal Value As Single)
            _baySize_mm = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter points the incoming collection's Parent at this bay before storing it.
    ''' Passing Nothing throws a NullReferenceException. The constructor goes through this
    ''' setter as well.
    ''' </summary>
    Public Property BaySupports() As BaySupports
        Get
            Return _baySupports
        End Get
        Set(ByVal Value As BaySupports)
            Value.Parent = Me
            _baySupports = Value
        End Set
    End Property
    Public Property BayPurlins() As BayPurlins
        Get
            Return _bayPurlins
        End Get
        Set(ByVal Value As BayPurlins)
            Value.Parent = Me
            _bayPurlins = Value
        End Set
    End Property
    ''' <summary>
    ''' The left-hand rafter object that UpdateBaySupports placed in _baySupports for the bay's
    ''' start frame. The shifted copy added for a last bay is not recorded here.
    ''' </summary>
    Public Property AlongLeftHandRafter() As BaySupport
        Get
            Return _alongLeftHandRafter
        End Get
        Set(ByVal Value As BaySupport)
            _alongLeftHandRafter = Value
        End Set
    End Property
    Public Property AlongRightHandRafter() As BaySupport
        Get
            Return _alongRightHandRafter
        End Get
        Set(ByVal Value As BaySupport)
            _alongRightHandRafter = Value
        End Set
    End Property
    Public Property AcrossLeftHandRafter() As BaySupport
        Get
            Return _acrossLeftHandRafter
        End Get
        Set(ByVal Value As BaySupport)
            _acrossLeftHandRafter = Value
        End Set
    End Property
    Public Property AcrossRightHandRafter() As BaySupport
        Get
            Return _acrossRightHandRafter
        End Get
        Set(ByVal Value As BaySupport)
            _acrossRightHandRafter = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Position of this bay in its parent Bays list, found by a search on every call. It needs
    ''' the parent chain to have been set.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Return _parentBays.IndexOf(Me)
        End Get
    End Property
    ''' <summary>
    ''' Converts millimetres to metres by dividing each coordinate by 1000. (12000, 3000, 0) mm
    ''' becomes (12, 3, 0).
    ''' </summary>
    Public ReadOnly Property BayOrigin_m() As Point3DF
        Get
            Dim returnPoint As New Point3DF(_bayOrigin_mm.X / 1000, _bayOrigin_mm.Y / 1000, _bayOrigin_mm.Z / 1000)
            Return returnPoint
        End Get
    End Property
    ''' <summary>
    ''' Formats the millimetre total from RunningDimension with three decimal places, so 13500
    ''' becomes "13500.000". The decimal separator follows the current culture.
    ''' </summary>
    Public ReadOnly Property RunningDimensionFormattedText() As String
        Get
            Return RunningDimension.ToString("0.000")
        End Get
    End Property
    ''' <summary>
    ''' Adds the sizes of parent items 0 through _bayNumber − 1 on every call. With _bayNumber 0
    ''' the loop does not run and the result is 0. An index past the parent's count throws.
    ''' </summary>
    Public ReadOnly Property RunningDimension() As Single
        Get
            Dim i As Integer
            Dim returnValue As Single
            For i = 0 To _bayNumber - 1
                returnValue += _parentBays.Bay(i).BaySize_mm
            Next
            Return returnValue
        End Get
    End Property
    Public ReadOnly Property IsAlongTheBuildingBay() As Boolean
        Get
            Return _isAlongTheBuildingBays
        End Get
    End Property
    Public ReadOnly Property IsAcrossTheBuildingBay() As Boolean
        Get
            Return _isAcrossTheBuildingBays
        End Get
    End Property
    Public ReadOnly Property LeftSlope_degrees() As Double
        Get
            Return _leftSlope_degrees
        End Get
    End Property
    ''' <summary>
    ''' Picks the left slope pitch from the frame's roof type. Flat and mono types take the
    ''' single building pitch, duo-pitched roofs take the face 3 pitch, and hipped roofs take
    ''' the hipped pitch. Any roof type not listed drops out of the Select, and the function
    ''' returns 0, the default Double.
    ''' </summary>
    Private Function GetLeftSlope_degrees() As Double
        Select Case _parentFrame.RoofType
            Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                BuildingDimensions.RoofTypes.MonoPitched, _
                BuildingDimensions.RoofTypes.FlatWithParapets, _
                BuildingDimensions.RoofTypes.FlatWithSharpEaves
                Return _parentBuildingDimensions.RoofPitch_degrees
            Case BuildingDimensions.RoofTypes.DuoPitched
                Return _parentBuildingDimensions.Face3RoofPitch_degrees
            Case BuildingDimensions.RoofTypes.Hipped
                Return _parentBuildingDimensions.HippedRoofPitch_degrees
        End Select
    End Function
    Public ReadOnly Property RightSlope_degrees() As Double
        Get
            Return _rightSlope_degrees
        End Get
    End Property
    ''' <summary>
    ''' Mirror of GetLeftSlope_degrees. The only difference is that a duo-pitched roof takes the
    ''' face 1 pitch for the right slope.
    ''' </summary>
    Private Function GetRightSlope_degrees() As Double
        Select Case _parentFrame.RoofType
            Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                BuildingDimensions.RoofTypes.MonoPitched, _
                BuildingDimensions.RoofTypes.FlatWithParapets, _
                BuildingDimensions.RoofTypes.FlatWithSharpEaves
                Return _parentBuildingDimensions.RoofPitch_degrees
            Case BuildingDimensions.RoofTypes.DuoPitched
                Return _parentBuildingDimensions.Face1RoofPitch_degrees
            Case BuildingDimensions.RoofTypes.Hipped
                Return _parentBuildingDimensions.HippedRoofPitch_degrees
        End Select
    End Function
    ''' <summary>
    ''' For the listed non-hipped types, the left apex Y is where the recorded left-hand rafter
    ''' ends, so UpdateBaySupports must have run. For hipped roofs it is the frame origin Y plus
    ''' the across slope distance on plan; origin Y 0 and distance 8000 give 8000. Roof types
    ''' not listed return 0.
    ''' </summary>
    Public ReadOnly Property LeftHandApexY_mm() As Double
        Get
            Select Case _parentFrame.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                    BuildingDimensions.RoofTypes.DuoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                    BuildingDimensions.RoofTypes.MonoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithParapets, _
                    BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    Return _alongLeftHandRafter.EndCoordinates_mm.Y
                Case BuildingDimensions.RoofTypes.Hipped
                    Return _parentFrame.Origin_mm.Y + _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
            End Select
        End Get
    End Property
    ''' <summary>
    ''' The along slope distance on plan, taken from the frame for every roof type. It is the X
    ''' where the left hip meets the ridge, measured from X = 0 rather than from the bay origin.
    ''' </summary>
    Public ReadOnly Property LeftHandApexX_mm() As Double
        Get
            Return _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
        End Get
    End Property
    ''' <summary>
    ''' For the listed types, the right apex Y is the end of the recorded right-hand rafter. For
    ''' hipped roofs it is origin Y + (width − across distance); width 20000 and distance 8000
    ''' give 12000 with origin Y 0. Roof types not listed return 0.
    ''' </summary>
    Public ReadOnly Property RightHandApexY_mm() As Double
        Get
            Select Case _parentFrame.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                    BuildingDimensions.RoofTypes.DuoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                    BuildingDimensions.RoofTypes.FlatWithParapets, _
                    BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    Return _alongRightHandRafter.EndCoordinates_mm.Y
                Case BuildingDimensions.RoofTypes.Hipped
                    Return _parentFrame.Origin_mm.Y + (_parentFrame.Width_mm - _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm)
            End Select
        End Get
    End Property
    ''' <summary>
    ''' X where the right hip meets the ridge: frame length minus the along distance. With
    ''' length 30000 and distance 8000 this is 22000.
    ''' </summary>
    Public ReadOnly Property RightHandApexX_mm() As Double
        Get
            Return _parentFrame.Length_mm - _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
        End Get
    End Property
    ''' <summary>
    ''' Left eaves line Y. With low eaves on the left, the rafter start Y moves outward by half
    ''' the left wall column depth plus the face 3 sheeting, then the face 3 eaves beam offset
    ''' is added. Start Y 0, depth 400, sheeting 100 and offset 50 give 0 − 300 + 50 = −250.
    ''' Without low eaves, only the internal eaves beam offset is added. Hipped roofs apply the
    ''' low-eaves formula to the frame origin Y.
    ''' </summary>
    Public ReadOnly Property LeftHandEavesY_mm() As Double
        Get
            Select Case _parentFrame.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                    BuildingDimensions.RoofTypes.DuoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                    BuildingDimensions.RoofTypes.MonoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithParapets, _
                    BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    If _parentFrame.LeftHandLowEaves Then
                        Return _alongLeftHandRafter.StartCoordinates_mm.Y - (_parentFrame.LeftHandWallColumnSectionDepth / 2 + _parentBuildingDimensions.WallFace3SheetingDimension_mm) + _parentBuildingDimensions.WallFace3EavesBeamOffset_mm
                    Else
                        Return _alongLeftHandRafter.StartCoordinates_mm.Y + _parentBuildingDimensions.InternalEavesBeamOffset_mm
                    End If
                Case BuildingDimensions.RoofTypes.Hipped
                    Return _parentFrame.Origin_mm.Y - (_parentFrame.LeftHandWallColumnSectionDepth / 2 + _parentBuildingDimensions.WallFace3SheetingDimension_mm) + _parentBuildingDimensions.WallFace3EavesBeamOffset_mm
            End Select
        End Get
    End Property
    ''' <summary>
    ''' The eaves lie outside X = 0 by the face 4 wall sheeting dimension, so the result is that
    ''' dimension negated for every roof type.
    ''' </summary>
    Public ReadOnly Property LeftHandEavesX_mm() As Double
        Get
            Return -_parentBuildingDimensions.WallFace4SheetingDimension_mm
        End Get
    End Property
    ''' <summary>
    ''' Mirror of LeftHandEavesY_mm on the right side. The outward shift is added rather than
    ''' subtracted, and face 1 values are used. Start Y 20000 with depth 400, sheeting 100 and
    ''' offset 50 gives 20350. Hipped roofs start from origin Y plus frame width. Roof types not
    ''' listed return 0.
    ''' </summary>
    Public ReadOnly Property RightHandEavesY_mm() As Double
        Get
            Select Case _parentFrame.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                    BuildingDimensions.RoofTypes.DuoPitched, _
                    BuildingDimensions.RoofTypes.FlatWithMansardEaves, _
                    BuildingDimensions.RoofTypes.FlatWithParapets, _
                    BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    If _parentFrame.RightHandLowEaves Then
                        Return _alongRightHandRafter.StartCoordinates_mm.Y + (_parentFrame.RightHandWallColumnSectionDepth / 2 + _parentBuildingDimensions.WallFace1SheetingDimension_mm) + _parentBuildingDimensions.WallFace1EavesBeamOffset_mm
                    Else
                        Return _alongRightHandRafter.StartCoordinates_mm.Y + _parentBuildingDimensions.InternalEavesBeamOffset_mm
                    End If
                Case BuildingDimensions.RoofTypes.Hipped
                    Return _parentFrame.Origin_mm.Y + _parentFrame.Width_mm + (_parentFrame.RightHandWallColumnSectionDepth / 2 + _parentBuildingDimensions.WallFace1SheetingDimension_mm) + _parentBuildingDimensions.WallFace1EavesBeamOffset_mm
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Beyond the far end of the frame by the face 2 wall sheeting dimension. With length 30000
    ''' and sheeting 100 this is 30100.
    ''' </summary>
    Public ReadOnly Property RightHandEavesX_mm() As Double
        Get
            Return _parentFrame.Length_mm + _parentBuildingDimensions.WallFace2SheetingDimension_mm
        End Get
    End Property
    ''' <summary>
    ''' Plan outline of the bay as a 2D polygon. Along bays span X from origin X to origin X +
    ''' size, across the full frame width. Across bays span Y over their own size, across the
    ''' full frame length. Non-hipped roofs give four rectangle corners. Hipped roofs trace the
    ''' near (low Y) slope as one loop, then the far slope as a second loop, adding each
    ''' hip-to-ridge corner that falls strictly inside the bay.
    ''' </summary>
    Public ReadOnly Property PlanToPolygon2DF() As Polygon2DF
        Get
            Dim returnArraylist As New ArrayList
            Dim x1_mm, x2_mm As Single
            Dim hipPlanOffset_mm As Double
            Dim x1HipPlanOffset_mm, x2HipPlanOffset_mm As Single
            Dim y1HipPlanOffset_mm, y2HipPlanOffset_mm As Single
            Dim y1Ridge_mm, y2Ridge_mm As Single
            Dim yRHS_mm, yLHS_mm As Single
            Dim x1Ridge_mm, x2Ridge_mm As Single

            ' A reference check chooses the direction. Only a bay held in the building's along
            ' collection takes the X-based branch; every other bay is treated as an across
            ' bay. This needs _parentBuildingBays to be set.
            If _parentBays Is _parentBuildingBays.AlongTheBuildingBays Then
                x1_mm = _bayOrigin_mm.X
                x2_mm = x1_mm + _baySize_mm
                Select Case _parentFrame.RoofType
                    Case BuildingDimensions.RoofTypes.Hipped
                        hipPlanOffset_mm = _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
                        x1HipPlanOffset_mm = hipPlanOffset_mm
                        x2HipPlanOffset_mm = _parentFrame.Length_mm - hipPlanOffset_mm
                        ' Near-slope loop: from the ridge-line point at x2, down to the eaves
                        ' at origin Y, back along the eaves to x1, then up to the ridge-line
                        ' point at x1. Take a 45° plan angle, along and across distances of
                        ' 8000, x1 6000 and x2 12000. The ridge Ys are then HipY(6000) = 6000
                        ' and HipY(12000) = 8000.
                        y1Ridge_mm = CSng(HipYIntersectFromX_mm(x1_mm))
                        y2Ridge_mm = CSng(HipYIntersectFromX_mm(x2_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + y2Ridge_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y))
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y))
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm))
                        ' The left hip's ridge corner is added only when it lies strictly
                        ' between x1 and x2. In the example x = 8000 is inside, giving (8000,
                        ' 8000), and the loop then closes back at (x2, 8000). A corner exactly
                        ' on x1 or x2 is already covered by that edge point.
                        If x1HipPlanOffset_mm > x1_mm AndAlso x1HipPlanOffset_mm < x2_mm Then
                            y1HipPlanOffset_mm = CSng(HipYIntersectFromX_mm(x1HipPlanOffset_mm))
                            returnArraylist.Add(New System.Drawing.PointF(x1HipPlanOffset_mm, _bayOrigin_mm.Y + y1HipPlanOffset_mm))
                        End If
                        ' Same test for the right hip's ridge corner at length − along
                        ' distance. It is added after the left one, so a bay spanning both
                        ' corners lists them in increasing X.
                        If x2HipPlanOffset_mm > x1_mm AndAlso x2HipPlanOffset_mm < x2_mm Then
                            y2HipPlanOffset_mm = CSng(HipYIntersectFromX_mm(x2HipPlanOffset_mm))
                            returnArraylist.Add(New System.Drawing.PointF(x2HipPlanOffset_mm, _bayOrigin_mm.Y + y2HipPlanOffset_mm))
                        End If
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + y2Ridge_mm))


                        ' The far slope uses the same hip distances measured back from the
                        ' frame width. With width 20000, the example's ridge Ys become 14000
                        ' at x1 and 12000 at x2. The corners are added in reverse X order, so
                        ' this loop runs the other way round, ending at the far ridge point at
                        ' x2.
                        y1Ridge_mm = CSng(_parentFrame.Width_mm - HipYIntersectFromX_mm(x1_mm))
                        y2Ridge_mm = CSng(_parentFrame.Width_mm - HipYIntersectFromX_mm(x2_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + y2Ridge_mm))
                        If x2HipPlanOffset_mm > x1_mm AndAlso x2HipPlanOffset_mm < x2_mm Then
                            y2HipPlanOffset_mm = CSng(_parentFrame.Width_mm - HipYIntersectFromX_mm(x2HipPlanOffset_mm))
                            returnArraylist.Add(New System.Drawing.PointF(x2HipPlanOffset_mm, _bayOrigin_mm.Y + y2HipPlanOffset_mm))
                        End If
                        If x1HipPlanOffset_mm > x1_mm AndAlso x1HipPlanOffset_mm < x2_mm Then
                            y1HipPlanOffset_mm = CSng(_parentFrame.Width_mm - HipYIntersectFromX_mm(x1HipPlanOffset_mm))
                            returnArraylist.Add(New System.Drawing.PointF(x1HipPlanOffset_mm, _bayOrigin_mm.Y + y1HipPlanOffset_mm))
                        End If
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y + _parentFrame.Width_mm))

                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + _parentFrame.Width_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + y2Ridge_mm))
                    ' Plain rectangle, visited as (x1, low Y), (x1, high Y), (x2, high Y),
                    ' (x2, low Y).
                    Case Else
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y))
                        returnArraylist.Add(New System.Drawing.PointF(x1_mm, _bayOrigin_mm.Y + _parentFrame.Width_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y + _parentFrame.Width_mm))
                        returnArraylist.Add(New System.Drawing.PointF(x2_mm, _bayOrigin_mm.Y))
                End Select
            Else
                ' Across bays use their own Y range. Hip X values come from
                ' HipXIntersectFromY_mm with Y first made relative to the frame origin,
                ' whereas the along branch passes bay X unchanged.
                yLHS_mm = _bayOrigin_mm.Y
                yRHS_mm = yLHS_mm + _baySize_mm
                Select Case _parentFrame.RoofType
                    Case BuildingDimensions.RoofTypes.Hipped
                        hipPlanOffset_mm = _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
                        y1HipPlanOffset_mm = CSng(hipPlanOffset_mm)
                        x1Ridge_mm = CSng(Me.HipXIntersectFromY_mm(yLHS_mm - _parentFrame.Origin_mm.Y))
                        x2Ridge_mm = CSng(Me.HipXIntersectFromY_mm(yRHS_mm - _parentFrame.Origin_mm.Y))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x2Ridge_mm, yRHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X, yRHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X, yLHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x1Ridge_mm, yLHS_mm))

                        ' The across distance is frame-relative, so the frame origin Y is
                        ' added back before testing whether the hip-to-ridge corner lies
                        ' strictly inside this bay's Y range.
                        If y1HipPlanOffset_mm + _parentFrame.Origin_mm.Y > yLHS_mm Then
                            If y1HipPlanOffset_mm + _parentFrame.Origin_mm.Y < yRHS_mm Then
                                x1HipPlanOffset_mm = CSng(HipXIntersectFromY_mm(y1HipPlanOffset_mm))
                                returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x1HipPlanOffset_mm, (_parentFrame.Origin_mm.Y + y1HipPlanOffset_mm)))
                            End If
                        End If

                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x2Ridge_mm, yRHS_mm))
                        ' Far end of the building: the same hip X values, measured back from
                        ' the frame length.
                        x1Ridge_mm = CSng(_parentFrame.Length_mm - HipXIntersectFromY_mm(yLHS_mm - _parentFrame.Origin_mm.Y))
                        x2Ridge_mm = CSng(_parentFrame.Length_mm - HipXIntersectFromY_mm(yRHS_mm - _parentFrame.Origin_mm.Y))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x2Ridge_mm, yRHS_mm))
                        If y1HipPlanOffset_mm + _parentFrame.Origin_mm.Y > yLHS_mm Then
                            If y1HipPlanOffset_mm + _parentFrame.Origin_mm.Y < yRHS_mm Then
                                x1HipPlanOffset_mm = CSng(_parentFrame.Length_mm - HipXIntersectFromY_mm(y1HipPlanOffset_mm))
                                returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x1HipPlanOffset_mm, (_parentFrame.Origin_mm.Y + y1HipPlanOffset_mm)))
                            End If
                        End If
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x1Ridge_mm, yLHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + _parentFrame.Length_mm, yLHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + _parentFrame.Length_mm, yRHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + x2Ridge_mm, yRHS_mm))
                    ' Plain rectangle, visited as (start X, low Y), (start X, high Y), (start
                    ' X + length, high Y), (start X + length, low Y).
                    Case Else
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X, yLHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X, yRHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + _parentFrame.Length_mm, yRHS_mm))
                        returnArraylist.Add(New System.Drawing.PointF(_bayOrigin_mm.X + _parentFrame.Length_mm, yLHS_mm))
                End Select

            End If

            ' The ArrayList is converted to a typed PointF array. The polygon keeps the order
            ' in which the points were added.
            Return New Polygon2DF(CType(returnArraylist.ToArray(GetType(System.Drawing.PointF)), System.Drawing.PointF()))
        End Get
    End Property
    ''' <summary>
    ''' Elevation of an along bay: a rectangle from (0, 0) to frame width by apex height, in
    ''' local coordinates that ignore the bay origin. Across bays get Nothing, so callers must
    ''' test for it.
    ''' </summary>
    Public ReadOnly Property AlongToPolygon2DF() As Polygon2DF
        Get
            If _parentBays Is _parentBuildingBays.AlongTheBuildingBays Then
                Dim pointArray(3) As System.Drawing.PointF
                pointArray(0) = New System.Drawing.PointF(0, 0)
                pointArray(1) = New System.Drawing.PointF(0, 0 + _parentFrame.ApexHeight_mm)
                pointArray(2) = New System.Drawing.PointF(0 + _parentFrame.Width_mm, 0 + _parentFrame.ApexHeight_mm)
                pointArray(3) = New System.Drawing.PointF(0 + _parentFrame.Width_mm, 0)

                Return New Polygon2DF(pointArray)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Creates empty member and purlin collections through the property setters, so both point
    ''' back to this bay.
    ''' </summary>
    Public Sub New()
        Me.BaySupports = New BaySupports
        Me.BayPurlins = New BayPurlins
    End Sub
    ''' <summary>
    ''' Writes the field directly instead of going through Parent, so the ancestor cache and
    ''' slopes are not built here. Call UpdateParentDependentProperties, or assign Parent,
    ''' before using members that read them.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub
    ''' <summary>
    ''' Rebuilds the bay's members for a portal frame with separate left and right rafters. The
    ''' collection is cleared, then the left column, right column, left rafter and right rafter
    ''' of the start frame are added in that order. When lastBay is set, each is followed by a
    ''' copy shifted +_baySize_mm in X and flagged out of the along view, which closes the last
    ''' bay with its far frame.
    ''' </summary>
    Public Sub UpdateBaySupports(ByVal lastFrame As Boolean, ByVal lastBay As Boolean, ByVal leftHandColumnReference As String, ByVal rightHandColumnReference As String, ByVal leftHandColumnCoordinates_mm As Line3DR, ByVal rightHandColumnCoordinates_mm As Line3DR, ByVal rafterReference As String, ByVal alongLeftHandRafterCoordinates_mm As Line3DR, ByVal alongRightHandRafterCoordinates_mm As Line3DR)
        _baySupports.Clear()
        Dim PortalFrameBaySupport As New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            .MemberID = _baySupports.NextUniqueColumnID
            .SectionName = leftHandColumnReference
            .Orientation_Degrees = 0
            .StartCoordinates_mm = leftHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = leftHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueColumnID
                .SectionName = leftHandColumnReference
                .Orientation_Degrees = 0
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = leftHandColumnCoordinates_mm.StartPoint
            ' Shifted copy. A column from (6000, 0, 5000) to (6000, 0, 0) with a bay size of
            ' 6000 becomes (12000, 0, 5000) to (12000, 0, 0); Y and Z are kept.
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = leftHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If

        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            ' The right-hand column gets an ID only on the last frame. On other frames it has
            ' an empty MemberID and is flagged out of plan view and out of transfer.
            If lastFrame Then
                .MemberID = _baySupports.NextUniqueColumnID
            Else
                .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView
                .MemberID = ""
            End If
            .SectionName = rightHandColumnReference
            .Orientation_Degrees = 180
            .StartCoordinates_mm = rightHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = rightHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                ' The last bay's shifted right column follows the same rule. On an inner frame
                ' it carries all three exclusion flags and an empty ID.
                If lastFrame Then
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = _baySupports.NextUniqueColumnID
                Else
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView Or BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = ""
                End If
                .SectionName = rightHandColumnReference
                .Orientation_Degrees = 180
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = rightHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = rightHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Rafter
            .MemberID = _baySupports.NextUniqueRafterID
            .SectionName = rafterReference
            .RafterMemberType = BaySupport.RafterMemberTypes.LHRafter
            .StartCoordinates_mm = alongLeftHandRafterCoordinates_mm.StartPoint
            .EndCoordinates_mm = alongLeftHandRafterCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        ' Only the start-frame rafter is recorded. LeftHandApexY_mm and LeftHandEavesY_mm read
        ' its end and start coordinates.
        _alongLeftHandRafter = PortalFrameBaySupport
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .RafterMemberType = BaySupport.RafterMemberTypes.LHRafter
                .StartCoordinates_mm = alongLeftHandRafterCoordinates_mm.StartPoint
                .EndCoordinates_mm = alongLeftHandRafterCoordinates_mm.EndPoint
            End With
            ' The copy's final coordinates are the rafter's points shifted +_baySize_mm in X,
            ' as for the columns.
            Dim portalFrameBaySupportTopCoordinates As Point3DR = alongLeftHandRafterCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = alongLeftHandRafterCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Rafter
            .MemberID = _baySupports.NextUniqueRafterID
            .SectionName = rafterReference
            .RafterMemberType = BaySupport.RafterMemberTypes.RHRafter
            .StartCoordinates_mm = alongRightHandRafterCoordinates_mm.StartPoint
            .EndCoordinates_mm = alongRightHandRafterCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        ' Recorded for RightHandApexY_mm and RightHandEavesY_mm, in the same way as the left
        ' rafter.
        _alongRightHandRafter = PortalFrameBaySupport
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .RafterMemberType = BaySupport.RafterMemberTypes.RHRafter
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = alongRightHandRafterCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = alongRightHandRafterCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
    End Sub
    ''' <summary>
    ''' Overload for a single rafter across the whole frame; columns follow the same pattern as
    ''' the two-rafter version. The one rafter is typed LHRafter and recorded as
    ''' _alongLeftHandRafter. _alongRightHandRafter is not touched and keeps its earlier value,
    ''' which the right apex and eaves properties then read.
    ''' </summary>
    Public Sub UpdateBaySupports(ByVal lastFrame As Boolean, ByVal lastBay As Boolean, ByVal leftHandColumnReference As String, ByVal rightHandColumnReference As String, ByVal leftHandColumnCoordinates_mm As Line3DR, ByVal rightHandColumnCoordinates_mm As Line3DR, ByVal rafterReference As String, ByVal rafterCoordinates_mm As Line3DR)
        _baySupports.Clear()
        Dim PortalFrameBaySupport As New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            .MemberID = _baySupports.NextUniqueColumnID
            .SectionName = leftHandColumnReference
            .Orientation_Degrees = 0
            .StartCoordinates_mm = leftHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = leftHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueColumnID
                .SectionName = leftHandColumnReference
                .Orientation_Degrees = 0
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = leftHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = leftHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If

        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            If lastFrame Then
                .MemberID = _baySupports.NextUniqueColumnID
            Else
                .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView
                .MemberID = ""
            End If
            .SectionName = rightHandColumnReference
            .Orientation_Degrees = 180
            .StartCoordinates_mm = rightHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = rightHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                If lastFrame Then
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = _baySupports.NextUniqueColumnID
                Else
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView Or BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = ""
                End If
                .SectionName = rightHandColumnReference
                .Orientation_Degrees = 180
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = rightHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = rightHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Rafter
            .MemberID = _baySupports.NextUniqueRafterID
            .SectionName = rafterReference
            .RafterMemberType = BaySupport.RafterMemberTypes.LHRafter
            .StartCoordinates_mm = rafterCoordinates_mm.StartPoint
            .EndCoordinates_mm = rafterCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        _alongLeftHandRafter = PortalFrameBaySupport
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .RafterMemberType = BaySupport.RafterMemberTypes.LHRafter
                .StartCoordinates_mm = rafterCoordinates_mm.StartPoint
                .EndCoordinates_mm = rafterCoordinates_mm.EndPoint
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = rafterCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = rafterCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
    End Sub
    ''' <summary>
    ''' Adds hipped-roof members for an along bay, appending to _baySupports without clearing
    ''' it. Columns follow the portal pattern. Rafters then run at x1 from each eaves to the
    ''' ridge line, and in the hip end zones a flat central rafter joins the two ridge points.
    ''' Hip rakers are built piece by piece for any hip end the bay overlaps. Each piece is also
    ''' added to every across bay whose Y range holds both of its ends.
    ''' </summary>
    Public Sub UpdateHippedRoofBaySupportsAlong(ByVal lastFrame As Boolean, ByVal lastBay As Boolean, ByVal southFaceColumnReference As String, ByVal northFaceColumnReference As String, ByVal leftHandColumnCoordinates_mm As Line3DR, ByVal rightHandColumnCoordinates_mm As Line3DR, ByVal rafterReference As String, ByVal rafterSlopeTop_mm As Double, ByVal rafterSlopeBottom_mm As Double)
        Dim PortalFrameBaySupport As New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            .MemberID = _baySupports.NextUniqueColumnID
            .SectionName = southFaceColumnReference
            .Orientation_Degrees = 0
            .StartCoordinates_mm = leftHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = leftHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueColumnID
                .SectionName = southFaceColumnReference
                .Orientation_Degrees = 0
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = leftHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = leftHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If

        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            .SupportType = BaySupport.SupportTypes.Column
            If lastFrame Then
                .MemberID = _baySupports.NextUniqueColumnID
            Else
                .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView
                .MemberID = ""
            End If
            .SectionName = northFaceColumnReference
            .Orientation_Degrees = 180
            .StartCoordinates_mm = rightHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = rightHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                If lastFrame Then
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = _baySupports.NextUniqueColumnID
                Else
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView Or BaySupport.ExcludeFromTypes.AlongView
                    .MemberID = ""
                End If
                .SectionName = northFaceColumnReference
                .Orientation_Degrees = 180
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = rightHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X + _baySize_mm, portalFrameBaySupportTopCoordinates.Y, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = rightHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X + _baySize_mm, portalFrameBaySupportBottomCoordinates.Y, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If


        ' x1/y1HipPlanOffset is where the left hip meets the ridge, and x2/y2HipPlanOffset is
        ' where the right hip does. y1Ridge and y2Ridge are the ridge-line distances in from
        ' the near eaves at the bay's two X edges.
        Dim hipPlanOffset_mm As Double = _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
        Dim x1HipPlanOffset_mm As Double = hipPlanOffset_mm
        Dim y1HipPlanOffset_mm As Double = HipYIntersectFromX_mm(x1HipPlanOffset_mm)
        Dim x2HipPlanOffset_mm As Double = _parentFrame.Length_mm - hipPlanOffset_mm
        Dim y2HipPlanOffset_mm As Double = HipYIntersectFromX_mm(x2HipPlanOffset_mm)
        Dim x1_mm, x2_mm As Single
        x1_mm = _bayOrigin_mm.X
        x2_mm = x1_mm + _baySize_mm
        Dim y1Ridge_mm As Double = HipYIntersectFromX_mm(x1_mm)
        Dim y2Ridge_mm As Double = HipYIntersectFromX_mm(x2_mm)
        Dim x1Jack_mm, y1Jack_mm As Double
        Dim xHip_mm, yHip_mm As Double
        Dim bayIndex As Integer
        ' A near-slope rafter is added only when the ridge line is away from the eaves at x1;
        ' at x1 = 0, HipY is 0 and no rafter is made. With a 45° plan angle, pitch p and x1
        ' 6000, it runs from (6000, originY, bottom) to (6000, originY + 6000, bottom +
        ' tan(p)·6000).
        If y1Ridge_mm > 0 Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                ' The rafter type looks only at the bay origin X. A bay starting inside either
                ' hip end zone gets the Flat variant, even if it runs on into the central
                ' zone.
                If _bayOrigin_mm.X < hipPlanOffset_mm OrElse BayOrigin_mm.X > _parentFrame.Length_mm - hipPlanOffset_mm Then
                    .RafterMemberType = BaySupport.RafterMemberTypes.FlatLHRafter
                Else
                    .RafterMemberType = BaySupport.RafterMemberTypes.LHRafter
                End If
                .StartCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y, rafterSlopeBottom_mm)
                .EndCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Ridge_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
        End If
        y1Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x1_mm)
        y2Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x2_mm)
        ' Far-slope rafter from the far eaves at origin Y + width back to the far ridge line.
        ' The test is the far-side form of y1Ridge > 0.
        If y1Ridge_mm < _parentFrame.Width_mm Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                If _bayOrigin_mm.X < hipPlanOffset_mm OrElse BayOrigin_mm.X > _parentFrame.Length_mm - hipPlanOffset_mm Then
                    .RafterMemberType = BaySupport.RafterMemberTypes.FlatRHRafter
                Else
                    .RafterMemberType = BaySupport.RafterMemberTypes.RHRafter
                End If
                .StartCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y + _parentFrame.Width_mm, rafterSlopeBottom_mm)
                .EndCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Ridge_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
        End If
        ' In the hip end zones the two slopes' ridge points at x1 are apart, so a flat central
        ' rafter spans between them, flagged out of the along view. y1Ridge is recomputed for
        ' each end because it was overwritten with the far-side value above.
        If _bayOrigin_mm.X < hipPlanOffset_mm OrElse BayOrigin_mm.X > _parentFrame.Length_mm - hipPlanOffset_mm Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Rafter
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .RafterMemberType = BaySupport.RafterMemberTypes.FlatCentralRafter
                y1Ridge_mm = HipYIntersectFromX_mm(x1_mm)
                .StartCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Ridge_mm))
                y1Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x1_mm)
                .EndCoordinates_mm = New Point3DR(x1_mm, _bayOrigin_mm.Y + y1Ridge_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Ridge_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
        End If

        ' Left hip, near slope. On plan the hip runs from the eaves corner toward
        ' (x1HipPlanOffset, y1HipPlanOffset) and is split where it crosses the top edge of
        ' each across bay. The walk starts at across bay 0 and goes on while that bay's top
        ' edge, relative to the frame origin, is below the apex Y. A crossing at X = yHip /
        ' tan(plan angle) that lies strictly inside this along bay and before the apex ends
        ' one raker piece and starts the next.
        If _bayOrigin_mm.X < hipPlanOffset_mm Then
            y1Ridge_mm = HipYIntersectFromX_mm(x1_mm)
            y2Ridge_mm = HipYIntersectFromX_mm(x2_mm)
            x1Jack_mm = x1_mm
            y1Jack_mm = y1Ridge_mm
            bayIndex = 0
            Do While Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y + Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BaySize_mm < y1HipPlanOffset_mm
                yHip_mm = Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y + Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BaySize_mm
                xHip_mm = yHip_mm / Tan(_parentFrame.HippedRoofPlanAngle_radians)
                If xHip_mm > x1_mm AndAlso xHip_mm < x2_mm AndAlso xHip_mm < x1HipPlanOffset_mm Then
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.HipRaker
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                        x1Jack_mm = xHip_mm
                        y1Jack_mm = yHip_mm
                        .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                    ' A raker piece goes to each across bay whose Y range holds both ends,
                    ' inclusive, so a piece on a shared boundary can be added to two bays.
                    ' Absolute Y values are compared with the across bay origins.
                    For Each northBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                        If PortalFrameBaySupport.StartCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                        PortalFrameBaySupport.StartCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                            If PortalFrameBaySupport.EndCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                            PortalFrameBaySupport.EndCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                                northBay.BaySupports.Add(PortalFrameBaySupport)
                            End If
                        End If
                    Next
                End If
                bayIndex += 1
            Loop

            ' Closing piece from the last crossing to the ridge point at x2 if the bay ends
            ' before the apex, otherwise to the apex. Take 45°, across bays 0–4000 and
            ' 4000–8000, apex (8000, 8000) and along bay 0–6000. The walk emits (0, 0)→(4000,
            ' 4000) and stops at the bay whose top is 8000; this piece runs (4000,
            ' 4000)→(6000, 6000).
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.HipRaker
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                If x2_mm < x1HipPlanOffset_mm Then
                    x1Jack_mm = x2_mm
                    y1Jack_mm = y2Ridge_mm
                Else
                    x1Jack_mm = x1HipPlanOffset_mm
                    y1Jack_mm = y1HipPlanOffset_mm
                End If
                .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
            For Each southBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                If PortalFrameBaySupport.StartCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                PortalFrameBaySupport.StartCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                    If PortalFrameBaySupport.EndCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                    PortalFrameBaySupport.EndCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                        southBay.BaySupports.Add(PortalFrameBaySupport)
                    End If
                End If
            Next
        End If

        'end of left hand hip slope
        If _bayOrigin_mm.X + _baySize_mm > _parentFrame.Length_mm - hipPlanOffset_mm Then
            ' Right hip, near slope, for a bay reaching past the right hip zone start. The
            ' chain begins at the hip apex when that lies beyond x1, otherwise at the ridge
            ' point at x1, and moves toward the far gable. End is set from the current point
            ' before Start from the new crossing, so Start is the end nearer the eaves corner,
            ' as on the left hip. The crossing X is length − yHip / tan(plan angle).
            y1Ridge_mm = HipYIntersectFromX_mm(x1_mm)
            y2Ridge_mm = HipYIntersectFromX_mm(x2_mm)
            If x2HipPlanOffset_mm > x1_mm Then
                x1Jack_mm = x2HipPlanOffset_mm
                y1Jack_mm = y2HipPlanOffset_mm
            Else
                x1Jack_mm = x1_mm
                y1Jack_mm = y1Ridge_mm
            End If
            bayIndex = 0
            Do While Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y + Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BaySize_mm < y2HipPlanOffset_mm
                yHip_mm = Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y + Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BaySize_mm
                xHip_mm = yHip_mm / Tan(_parentFrame.HippedRoofPlanAngle_radians)
                xHip_mm = _parentFrame.Length_mm - xHip_mm
                If xHip_mm > x1_mm AndAlso xHip_mm < x2_mm AndAlso xHip_mm > x2HipPlanOffset_mm Then
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.HipRaker
                        .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                        x1Jack_mm = xHip_mm
                        y1Jack_mm = yHip_mm
                        .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                    For Each northBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                        If PortalFrameBaySupport.StartCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                        PortalFrameBaySupport.StartCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                            If PortalFrameBaySupport.EndCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                            PortalFrameBaySupport.EndCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                                northBay.BaySupports.Add(PortalFrameBaySupport)
                            End If
                        End If
                    Next
                End If
                bayIndex += 1
            Loop

            ' Closing right-hip piece from the last crossing out to the ridge point at x2,
            ' flagged out of the along view like the pieces before it.
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.HipRaker
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                x1Jack_mm = x2_mm
                y1Jack_mm = y2Ridge_mm
                .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
            For Each southBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                If PortalFrameBaySupport.StartCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                PortalFrameBaySupport.StartCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                    If PortalFrameBaySupport.EndCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                    PortalFrameBaySupport.EndCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                        southBay.BaySupports.Add(PortalFrameBaySupport)
                    End If
                End If
            Next
        End If
        'start of right hand hip slope
        If _bayOrigin_mm.X < hipPlanOffset_mm Then
            ' Left hip, far slope. Ridge distances are measured back from the frame width. The
            ' walk runs from the last across bay downward while that bay's lower edge,
            ' relative to the frame origin, is above the apex Y. The crossing X is (width −
            ' yHip) / tan(plan angle); a lower edge at 16000 with width 20000 and 45° gives X
            ' 4000. These pieces are flagged out of the across view.
            y1Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x1_mm)
            y2Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x2_mm)
            x1Jack_mm = x1_mm
            y1Jack_mm = y1Ridge_mm
            bayIndex = Me._parentBuildingBays.AcrossTheBuildingBays.Count - 1
            Do While Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y > y1HipPlanOffset_mm
                yHip_mm = Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y
                xHip_mm = (_parentFrame.Width_mm - yHip_mm) / Tan(_parentFrame.HippedRoofPlanAngle_radians)
                If xHip_mm > x1_mm AndAlso xHip_mm < x2_mm AndAlso xHip_mm < x1HipPlanOffset_mm Then
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.HipRaker
                        .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                        x1Jack_mm = xHip_mm
                        y1Jack_mm = yHip_mm
                        .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                    For Each northBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                        If PortalFrameBaySupport.StartCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                        PortalFrameBaySupport.StartCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                            If PortalFrameBaySupport.EndCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                             PortalFrameBaySupport.EndCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                                northBay.BaySupports.Add(PortalFrameBaySupport)
                            End If
                        End If
                    Next
                End If
                bayIndex -= 1
            Loop

            ' Closing far-slope piece, ending at the ridge point at x2 if the bay ends before
            ' x1HipPlanOffset, otherwise at (x1HipPlanOffset, width − y1HipPlanOffset).
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.HipRaker
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                If x2_mm < x1HipPlanOffset_mm Then
                    x1Jack_mm = x2_mm
                    y1Jack_mm = y2Ridge_mm
                Else
                    x1Jack_mm = x1HipPlanOffset_mm
                    y1Jack_mm = _parentFrame.Width_mm - y1HipPlanOffset_mm
                End If
                .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
            For Each southBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                If PortalFrameBaySupport.StartCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                PortalFrameBaySupport.StartCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                    If PortalFrameBaySupport.EndCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                     PortalFrameBaySupport.EndCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                        southBay.BaySupports.Add(PortalFrameBaySupport)
                    End If
                End If
            Next
        End If
        ' Right hip, far slope. The walk matches the left far slope, with X mirrored from the
        ' frame length. The chain starts at (x2HipPlanOffset, width − y2HipPlanOffset) when
        ' that lies beyond x1. These pieces carry both the along-view and across-view
        ' exclusions.
        If _bayOrigin_mm.X + _baySize_mm > _parentFrame.Length_mm - hipPlanOffset_mm Then
            y1Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x1_mm)
            y2Ridge_mm = _parentFrame.Width_mm - HipYIntersectFromX_mm(x2_mm)
            If x2HipPlanOffset_mm > x1_mm Then
                x1Jack_mm = x2HipPlanOffset_mm
                y1Jack_mm = _parentFrame.Width_mm - y2HipPlanOffset_mm
            Else
                x1Jack_mm = x1_mm
                y1Jack_mm = y1Ridge_mm
            End If
            bayIndex = Me._parentBuildingBays.AcrossTheBuildingBays.Count - 1
            Do While Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y > y2HipPlanOffset_mm
                yHip_mm = Me._parentBuildingBays.AcrossTheBuildingBays(bayIndex).BayOrigin_mm.Y - _parentFrame.Origin_mm.Y
                xHip_mm = (_parentFrame.Width_mm - yHip_mm) / Tan(_parentFrame.HippedRoofPlanAngle_radians)
                xHip_mm = _parentFrame.Length_mm - xHip_mm
                If xHip_mm > x1_mm AndAlso xHip_mm < x2_mm AndAlso xHip_mm > x2HipPlanOffset_mm Then
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.HipRaker
                        .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView Or BaySupport.ExcludeFromTypes.AcrossView
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                        x1Jack_mm = xHip_mm
                        y1Jack_mm = yHip_mm
                        .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                    For Each northBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                        If PortalFrameBaySupport.StartCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                         PortalFrameBaySupport.StartCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                            If PortalFrameBaySupport.EndCoordinates_mm.Y >= northBay.BayOrigin_mm.Y AndAlso _
                             PortalFrameBaySupport.EndCoordinates_mm.Y <= northBay.BayOrigin_mm.Y + northBay.BaySize_mm Then
                                northBay.BaySupports.Add(PortalFrameBaySupport)
                            End If
                        End If
                    Next
                End If
                bayIndex -= 1
            Loop
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.HipRaker
                .ExcludeFrom = BaySupport.ExcludeFromTypes.AlongView Or BaySupport.ExcludeFromTypes.AcrossView
                .MemberID = _baySupports.NextUniqueRafterID
                .SectionName = rafterReference
                .EndCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
                x1Jack_mm = x2_mm
                y1Jack_mm = y2Ridge_mm
                .StartCoordinates_mm = New Point3DR(x1Jack_mm, _bayOrigin_mm.Y + y1Jack_mm, rafterSlopeBottom_mm + HipZIntersectFromY_mm(y1Jack_mm))
            End With
            _baySupports.Add(PortalFrameBaySupport)
            For Each southBay As Bay In Me._parentBuildingBays.AcrossTheBuildingBays
                If PortalFrameBaySupport.StartCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                PortalFrameBaySupport.StartCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                    If PortalFrameBaySupport.EndCoordinates_mm.Y >= southBay.BayOrigin_mm.Y AndAlso _
                     PortalFrameBaySupport.EndCoordinates_mm.Y <= southBay.BayOrigin_mm.Y + southBay.BaySize_mm Then
                        southBay.BaySupports.Add(PortalFrameBaySupport)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds members for an across bay of a hipped roof, appending without clearing. The two end
    ''' columns are Column for the first bay and GablePost otherwise, turned 270° and 90°. A
    ''' last bay also gets copies shifted +_baySize_mm in Y. Jack rafters are then laid along X
    ''' at the bay's lower edge y1, working inward from each gable, and cut at the hip crossing
    ''' and at along bay boundaries.
    ''' </summary>
    Public Sub UpdateHippedRoofBaySupportsAcross(ByVal lastFrame As Boolean, ByVal firstBay As Boolean, ByVal lastBay As Boolean, ByVal westFaceColumnReference As String, ByVal eastFaceColumnReference As String, ByVal leftHandColumnCoordinates_mm As Line3DR, ByVal rightHandColumnCoordinates_mm As Line3DR, ByVal rafterReference As String, ByVal rafterSlopeTop_mm As Double, ByVal rafterSlopeBottom_mm As Double)
        Dim PortalFrameBaySupport As New BaySupport
        With PortalFrameBaySupport
            If firstBay Then .SupportType = BaySupport.SupportTypes.Column Else .SupportType = BaySupport.SupportTypes.GablePost
            .MemberID = _baySupports.NextUniqueColumnID
            .SectionName = westFaceColumnReference
            .Orientation_Degrees = 270
            .StartCoordinates_mm = leftHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = leftHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                If lastFrame Then
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                    .MemberID = _baySupports.NextUniqueColumnID
                Else
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView Or BaySupport.ExcludeFromTypes.AcrossView
                    .MemberID = ""
                End If
                .SectionName = westFaceColumnReference
                .Orientation_Degrees = 270
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = leftHandColumnCoordinates_mm.StartPoint
            ' The shift is in Y rather than X, because across bays run in Y.
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X, portalFrameBaySupportTopCoordinates.Y + _baySize_mm, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = leftHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X, portalFrameBaySupportBottomCoordinates.Y + _baySize_mm, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
        PortalFrameBaySupport = New BaySupport
        With PortalFrameBaySupport
            If firstBay Then .SupportType = BaySupport.SupportTypes.Column Else .SupportType = BaySupport.SupportTypes.GablePost
            .MemberID = _baySupports.NextUniqueColumnID
            .SectionName = eastFaceColumnReference
            .Orientation_Degrees = 90
            .StartCoordinates_mm = rightHandColumnCoordinates_mm.StartPoint
            .EndCoordinates_mm = rightHandColumnCoordinates_mm.EndPoint
        End With
        _baySupports.Add(PortalFrameBaySupport)
        If lastBay Then
            PortalFrameBaySupport = New BaySupport
            With PortalFrameBaySupport
                .SupportType = BaySupport.SupportTypes.Column
                If lastFrame Then
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                    .MemberID = _baySupports.NextUniqueColumnID
                Else
                    .ExcludeFrom = BaySupport.ExcludeFromTypes.FastrakTransfer Or BaySupport.ExcludeFromTypes.PlanView Or BaySupport.ExcludeFromTypes.AcrossView
                    .MemberID = ""
                End If
                .SectionName = eastFaceColumnReference
                .Orientation_Degrees = 90
            End With
            Dim portalFrameBaySupportTopCoordinates As Point3DR = rightHandColumnCoordinates_mm.StartPoint
            PortalFrameBaySupport.StartCoordinates_mm = New Point3DR(portalFrameBaySupportTopCoordinates.X, portalFrameBaySupportTopCoordinates.Y + _baySize_mm, portalFrameBaySupportTopCoordinates.Z)
            Dim portalFrameBaySupportBottomCoordinates As Point3DR = rightHandColumnCoordinates_mm.EndPoint
            PortalFrameBaySupport.EndCoordinates_mm = New Point3DR(portalFrameBaySupportBottomCoordinates.X, portalFrameBaySupportBottomCoordinates.Y + _baySize_mm, portalFrameBaySupportBottomCoordinates.Z)
            _baySupports.Add(PortalFrameBaySupport)
        End If
        ' x1Ridge is the X where the left hip crosses this bay's lower edge, found from the
        ' frame-relative Y. Jack heights come from HipZIntersectFromX_mm, so they rise with
        ' distance from the gable.
        Dim hipPlanOffset_mm As Double = _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
        Dim y1_mm As Single
        Dim y2_mm As Single
        y1_mm = _bayOrigin_mm.Y
        y2_mm = y1_mm + _baySize_mm
        Dim x1Ridge_mm As Double = HipXIntersectFromY_mm(y1_mm - _parentFrame.Origin_mm.Y)
        Dim x2Ridge_mm As Double = HipXIntersectFromY_mm(y2_mm - _parentFrame.Origin_mm.Y)
        Dim x2_mm As Double

        ' Left gable side, handled only when the hip is away from the gable at y1. y1Hip_mm
        ' holds an X value: the hip apex X from HipXIntersectFromY_mm at the across distance.
        ' The walk over along bays stops at the first one starting at or beyond that X.
        If x1Ridge_mm > 0 Then
            Dim x1Hip_mm As Double = _bayOrigin_mm.X
            Dim y1Hip_mm As Double = HipXIntersectFromY_mm(hipPlanOffset_mm)
            Dim alongBay As Bay
            For bayIndex As Integer = 0 To Me._parentBuildingBays.AlongTheBuildingBays.Count - 1
                alongBay = Me._parentBuildingBays.AlongTheBuildingBays(bayIndex)
                If alongBay.BayOrigin_mm.X >= y1Hip_mm Then Exit For
                ' An along bay starting at or after the crossing lies wholly past the hip. A
                ' jack across it is made only if this across bay, or the previous one at index
                ' _bayNumber − 2, holds the across distance strictly inside its Y range;
                ' otherwise the walk ends. Such jacks are flagged out of the across view.
                If alongBay.BayOrigin_mm.X >= x1Ridge_mm Then
                    Dim continueFromPreviousBay As Boolean = False
                    If hipPlanOffset_mm > y1_mm AndAlso hipPlanOffset_mm < y2_mm Then
                        continueFromPreviousBay = True
                    ElseIf _bayNumber > 1 Then
                        Dim previousBay As Bay = _parentBuildingBays.AcrossTheBuildingBays(_bayNumber - 2)
                        If hipPlanOffset_mm > previousBay.BayOrigin_mm.Y AndAlso hipPlanOffset_mm < previousBay.BayOrigin_mm.Y + previousBay.BaySize_mm Then
                            continueFromPreviousBay = True
                        End If
                    End If
                    If continueFromPreviousBay = False Then Exit For
                    x2_mm = alongBay.BayOrigin_mm.X + alongBay.BaySize_mm
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.JackRafter
                        .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    x1Hip_mm = x2_mm
                    With PortalFrameBaySupport
                        .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                Else
                    ' The along bay holding the crossing is split into a jack from the current
                    ' point to x1Ridge and one from x1Ridge to the bay end, the second flagged
                    ' out of the across view. With y1 4000, 45° and along bay 0–6000, x1Ridge
                    ' is 4000, giving jacks 0→4000 and 4000→6000 at Y 4000. A bay ending
                    ' before the crossing gets one unflagged jack.
                    x2_mm = alongBay.BayOrigin_mm.X + alongBay.BaySize_mm
                    If x2_mm > x1Ridge_mm Then
                        PortalFrameBaySupport = New BaySupport
                        With PortalFrameBaySupport
                            .SupportType = BaySupport.SupportTypes.JackRafter
                            .MemberID = _baySupports.NextUniqueRafterID
                            .SectionName = rafterReference
                            .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                        End With
                        x1Hip_mm = x1Ridge_mm
                        With PortalFrameBaySupport
                            .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                        End With
                        _baySupports.Add(PortalFrameBaySupport)
                    End If
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.JackRafter
                        If x2_mm > x1Ridge_mm Then
                            .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                        End If
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    x1Hip_mm = x2_mm
                    With PortalFrameBaySupport
                        .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                End If
            Next
        End If
        ' Right gable side, mirrored. The crossing is measured back from the frame length, and
        ' the chain starts at origin X + length. Along bays are walked from the last one
        ' backward, and each bay's origin X is the far end of its jack. The exit and split
        ' tests mirror the left side with the comparisons reversed.
        x1Ridge_mm = _parentFrame.Length_mm - HipXIntersectFromY_mm(y1_mm - _parentFrame.Origin_mm.Y)
        x2Ridge_mm = _parentFrame.Length_mm - HipXIntersectFromY_mm(y2_mm - _parentFrame.Origin_mm.Y)
        If x1Ridge_mm < _parentFrame.Length_mm Then
            Dim x1Hip_mm As Double = _bayOrigin_mm.X + _parentFrame.Length_mm
            Dim y1Hip_mm As Double = _parentFrame.Length_mm - HipXIntersectFromY_mm(hipPlanOffset_mm)
            Dim alongBay As Bay
            For bayIndex As Integer = Me._parentBuildingBays.AlongTheBuildingBays.Count - 1 To 0 Step -1
                alongBay = Me._parentBuildingBays.AlongTheBuildingBays(bayIndex)
                If alongBay.BayOrigin_mm.X + alongBay.BaySize_mm <= y1Hip_mm Then Exit For
                If alongBay.BayOrigin_mm.X + alongBay.BaySize_mm <= x1Ridge_mm Then
                    Dim continueFromPreviousBay As Boolean = False
                    If hipPlanOffset_mm > y1_mm AndAlso hipPlanOffset_mm < y2_mm Then
                        continueFromPreviousBay = True
                    ElseIf _bayNumber > 1 Then
                        Dim previousBay As Bay = _parentBuildingBays.AcrossTheBuildingBays(_bayNumber - 2)
                        If hipPlanOffset_mm > previousBay.BayOrigin_mm.Y AndAlso hipPlanOffset_mm < previousBay.BayOrigin_mm.Y + previousBay.BaySize_mm Then
                            continueFromPreviousBay = True
                        End If
                    End If
                    If continueFromPreviousBay = False Then Exit For
                    x2_mm = alongBay.BayOrigin_mm.X
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.JackRafter
                        .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    x1Hip_mm = x2_mm
                    With PortalFrameBaySupport
                        .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                Else
                    x2_mm = alongBay.BayOrigin_mm.X
                    If x2_mm < x1Ridge_mm Then
                        PortalFrameBaySupport = New BaySupport
                        With PortalFrameBaySupport
                            .SupportType = BaySupport.SupportTypes.JackRafter
                            .MemberID = _baySupports.NextUniqueRafterID
                            .SectionName = rafterReference
                            .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                        End With
                        x1Hip_mm = x1Ridge_mm
                        With PortalFrameBaySupport
                            .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                        End With
                        _baySupports.Add(PortalFrameBaySupport)
                    End If
                    PortalFrameBaySupport = New BaySupport
                    With PortalFrameBaySupport
                        .SupportType = BaySupport.SupportTypes.JackRafter
                        If x2_mm < x1Ridge_mm Then
                            .ExcludeFrom = BaySupport.ExcludeFromTypes.AcrossView
                        End If
                        .MemberID = _baySupports.NextUniqueRafterID
                        .SectionName = rafterReference
                        .StartCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    x1Hip_mm = x2_mm
                    With PortalFrameBaySupport
                        .EndCoordinates_mm = New Point3DR(x1Hip_mm, y1_mm, rafterSlopeBottom_mm + HipZIntersectFromX_mm(x1Hip_mm))
                    End With
                    _baySupports.Add(PortalFrameBaySupport)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Plan distance of the hip or ridge line in from the near eaves, at an X measured from the
    ''' frame start. In the left zone it is tan(plan angle)·x, in the right zone tan·(length −
    ''' x), and between them the across distance. With 45°, length 30000 and distances 8000: x
    ''' 3000 → 3000, x 27000 → 3000, x 15000 → 8000. The pieces meet only when tan·(along
    ''' distance) equals the across distance.
    ''' </summary>
    Public Function HipYIntersectFromX_mm(ByVal x As Double) As Double
        Dim _hippedRoofSlopeOffsetAlong As Double = _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
        If x < _hippedRoofSlopeOffsetAlong Then
            Return Tan(_parentFrame.HippedRoofPlanAngle_radians) * x
        ElseIf x > _parentFrame.Length_mm - _hippedRoofSlopeOffsetAlong Then
            Dim x2 As Double = _parentFrame.Length_mm - x
            Return Tan(_parentFrame.HippedRoofPlanAngle_radians) * x2
        Else
            Return _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
        End If
    End Function
    ''' <summary>
    ''' X distance of the hip from the nearer gable at a frame-relative Y. It is tan(plan
    ''' angle)·y below the across distance and tan·(width − y) from there up. Unlike the Y
    ''' version there is no constant middle piece. With 45° and width 20000: y 3000 → 3000, y
    ''' 17000 → 3000, y 10000 → 10000.
    ''' </summary>
    Public Function HipXIntersectFromY_mm(ByVal y As Double) As Double
        Dim _hippedRoofSlopeOffsetAcross As Double = _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
        If y < _hippedRoofSlopeOffsetAcross Then
            Return Tan(_parentFrame.HippedRoofPlanAngle_radians) * y
        Else
            Dim y2 As Double = _parentFrame.Width_mm - y
            Return Tan(_parentFrame.HippedRoofPlanAngle_radians) * y2
        End If
    End Function
    ''' <summary>
    ''' Rise of a hipped slope above the eaves at a frame-relative Y: tan(pitch) times the
    ''' distance to the nearer eaves. Callers add rafterSlopeBottom_mm. With a 15° pitch, y 6000
    ''' gives about 1608.
    ''' </summary>
    Public Function HipZIntersectFromY_mm(ByVal y As Double) As Double
        Dim _hippedRoofSlopeOffsetAcross As Double = _parentFrame.HippedRoofSlopeDistanceAcrossOnPlan_mm
        If y < _hippedRoofSlopeOffsetAcross Then
            Return Tan(_parentFrame.HippedRoofPitch_radians) * y
        Else
            Dim y2 As Double = _parentFrame.Width_mm - y
            Return Tan(_parentFrame.HippedRoofPitch_radians) * y2
        End If
    End Function
    ''' <summary>
    ''' The same rise measured along X from the nearer gable. In the central zone it is replaced
    ''' by the frame's hipped height of slope. The across routine uses it for jack rafter ends.
    ''' </summary>
    Public Function HipZIntersectFromX_mm(ByVal x As Double) As Double
        Dim _hippedRoofSlopeOffsetAlong As Double = _parentFrame.HippedRoofSlopeDistanceAlongOnPlan_mm
        If x < _hippedRoofSlopeOffsetAlong Then
            Return Tan(_parentFrame.HippedRoofPitch_radians) * x
        ElseIf x > _parentFrame.Length_mm - _hippedRoofSlopeOffsetAlong Then
            Dim x2 As Double = _parentFrame.Length_mm - x
            Return Tan(_parentFrame.HippedRoofPitch_radians) * x2
        Else
            Return _parentFrame.HippedRoofHeightOfSlope_mm
        End If
    End Function
    ''' <summary>
    ''' Finds the member under a purlin at plan Y. Only rafters and hip rakers not flagged out
    ''' of the along view count, checked in collection order, including rakers added by other
    ''' bays. The first whose shifted Y range holds y_mm, ends inclusive, is returned; otherwise
    ''' Nothing. The shift is sin(slope across) × (roof sheeting + half rafter depth). With 100
    ''' + 200 at 10°, that is about 52.1, so a rafter from Y 0 to 10000 covers −52.1 to 9947.9.
    ''' </summary>
    Public Function PurlinBaySupportAtPointAlong(ByVal y_mm As Double) As BaySupport
        Dim sheetingOffset_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
        Dim y1_mm, y2_mm, yDistPurlinBayRafterToPoint_mm As Double
        For Each bs As BaySupport In _baySupports
            With bs
                If (.ExcludeFrom And BaySupport.ExcludeFromTypes.AlongView) <> BaySupport.ExcludeFromTypes.AlongView AndAlso _
                 (.SupportType = BaySupport.SupportTypes.Rafter OrElse _
                  .SupportType = BaySupport.SupportTypes.HipRaker) Then
                    yDistPurlinBayRafterToPoint_mm = Sin(.SlopeAcross_radians) * sheetingOffset_mm
                    y1_mm = .StartCoordinates_mm.Y - yDistPurlinBayRafterToPoint_mm
                    y2_mm = .EndCoordinates_mm.Y - yDistPurlinBayRafterToPoint_mm
                    If Math.Min(y1_mm, y2_mm) <= y_mm AndAlso Math.Max(y1_mm, y2_mm) >= y_mm Then
                        Return bs
                    End If
                End If
            End With
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Counterpart for members flagged out of the along view, such as last-bay copies and
    ''' right-hip rakers. Flat central rafters carry that flag but are skipped here.
    ''' </summary>
    Public Function ExcludedPurlinBaySupportAtPointAlong(ByVal y_mm As Double) As BaySupport
        Dim sheetingOffset_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
        Dim y1_mm, y2_mm, yDistPurlinBayRafterToPoint_mm As Double
        For Each bs As BaySupport In _baySupports
            With bs
                If (.ExcludeFrom And BaySupport.ExcludeFromTypes.AlongView) = BaySupport.ExcludeFromTypes.AlongView AndAlso _
                 ((.SupportType = BaySupport.SupportTypes.Rafter AndAlso .RafterMemberType <> BaySupport.RafterMemberTypes.FlatCentralRafter) OrElse _
                  .SupportType = BaySupport.SupportTypes.HipRaker) Then
                    yDistPurlinBayRafterToPoint_mm = Sin(.SlopeAcross_radians) * sheetingOffset_mm
                    y1_mm = .StartCoordinates_mm.Y - yDistPurlinBayRafterToPoint_mm
                    y2_mm = .EndCoordinates_mm.Y - yDistPurlinBayRafterToPoint_mm
                    If Math.Min(y1_mm, y2_mm) <= y_mm AndAlso Math.Max(y1_mm, y2_mm) >= y_mm Then
                        Return bs
                    End If
                End If
            End With
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Across counterpart, matched on X. It considers jack rafters and hip rakers not flagged
    ''' out of the across view. Their X range is shifted by sin(slope along) times the same
    ''' sheeting offset; the variable named with y holds this X shift.
    ''' </summary>
    Public Function PurlinBaySupportAtPointAcross(ByVal x_mm As Double) As BaySupport
        Dim sheetingOffset_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
        Dim yDistPurlinBayRafterToPoint_mm As Double
        Dim x1_mm, x2_mm As Double
        For Each bs As BaySupport In _baySupports
            With bs
                If (.ExcludeFrom And BaySupport.ExcludeFromTypes.AcrossView) <> BaySupport.ExcludeFromTypes.AcrossView AndAlso _
                 (.SupportType = BaySupport.SupportTypes.JackRafter OrElse _
                  .SupportType = BaySupport.SupportTypes.HipRaker) Then
                    yDistPurlinBayRafterToPoint_mm = Sin(.SlopeAlong_radians) * sheetingOffset_mm
                    x1_mm = .StartCoordinates_mm.X - yDistPurlinBayRafterToPoint_mm
                    x2_mm = .EndCoordinates_mm.X - yDistPurlinBayRafterToPoint_mm
                    If Math.Min(x1_mm, x2_mm) <= x_mm AndAlso Math.Max(x1_mm, x2_mm) >= x_mm Then
                        Return bs
                    End If
                End If
            End With
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Counterpart for members flagged out of the across view, such as the jack pieces past the
    ''' hip crossing and the far-slope hip rakers. Matching is the same: first shifted X range
    ''' that holds x_mm, otherwise Nothing.
    ''' </summary>
    Public Function ExcludedPurlinBaySupportAtPointAcross(ByVal x_mm As Double) As BaySupport
        Dim sheetingOffset_mm As Double = _parentBuildingDimensions.RoofSheetingDimension_mm + _parentBuildingDimensions.RoofRafterSectionDepth / 2
        Dim yDistPurlinBayRafterToPoint_mm As Double
        Dim x1_mm, x2_mm As Double
        For Each bs As BaySupport In _baySupports
            With bs
                If (.ExcludeFrom And BaySupport.ExcludeFromTypes.AcrossView) = BaySupport.ExcludeFromTypes.AcrossView AndAlso _
                 (.SupportType = BaySupport.SupportTypes.JackRafter OrElse _
                  .SupportType = BaySupport.SupportTypes.HipRaker) Then
                    yDistPurlinBayRafterToPoint_mm = Sin(.SlopeAlong_radians) * sheetingOffset_mm
                    x1_mm = .StartCoordinates_mm.X - yDistPurlinBayRafterToPoint_mm
                    x2_mm = .EndCoordinates_mm.X - yDistPurlinBayRafterToPoint_mm
                    If Math.Min(x1_mm, x2_mm) <= x_mm AndAlso Math.Max(x1_mm, x2_mm) >= x_mm Then
                        Return bs
                    End If
                End If
            End With
        Next
        Return Nothing
    End Function
End Class

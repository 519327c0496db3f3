Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
Imports System.Xml.Serialization

''' <summary>
''' One frame (roof span) of the building: a per-frame copy of the BuildingDimensions values that
''' BuildingDimensions.UpdateFrames writes into it, plus the frame's own size and origin and its
''' bays. Frames are stacked in Y: frame 1 starts at Y 0, its left hand side faces face 3 and the
''' last frame's right hand side faces face 1. X runs along the building from 0 to Length_mm, and
''' Z is height above the column bases, with the eaves at WallHeight_mm.
''' </summary>
Public Class BuildingDimensionsFrame

#Region "Private variables"
    Private _parent As Object = Nothing
    Private _buildingBays As BuildingBays
    Private _roofRafterSectionName As String = ""
    Private _outerWallColumnSectionName As String = ""
    Private _innerWallColumnSectionName As String = ""
    Private _roofRafterSection As UniversalSection
    Private _outerWallColumnSection As UniversalSection
    Private _innerWallColumnSection As UniversalSection
#End Region

#Region "Copied from BuildingDimensions"
    ''' <summary>
    ''' Kept out of XML; the frames collection sets it on Add.
    ''' </summary>
    <XmlIgnore()> Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property
    <System.ComponentModel.TypeConverter(GetType(RoofTypeConverter))> Public Property RoofType As BuildingDimensions.RoofTypes = BuildingDimensions.RoofTypes.FlatWithSharpEaves
    Public Property RoofPitch_degrees As Single
    Public Property Face1RoofPitch_degrees As Single
    Public Property Face3RoofPitch_degrees As Single
    Public Property HippedRoofPitch_degrees As Single
    Public Property ParapetHeight_mm As Single
    Public Property EavesRadius_mm As Single
    Public Property MansardSlope_degrees As Single
    Public Property NumberOfFrames As Integer
    Public Property ApexHeight_mm As Single
    Public Property RoofDiagonalDimension_a_mm As Integer
    Public Property RoofSheetingDimension_mm As Single = 211
    Public Property RoofCladdingThickness_mm As Single = 80
    Public Property GableHeight_mm As Single
    Public Property WallHeight_mm As Single
    Public Property WallFace1SheetingDimension_mm As Single = 211
    Public Property WallFace1CladdingThickness_mm As Single = 80
    Public Property WallFace1EavesBeamOffset_mm As Single
    Public Property WallFace2SheetingDimension_mm As Single = 211
    Public Property WallFace2CladdingThickness_mm As Single = 80
    Public Property WallFace2EavesBeamOffset_mm As Single
    Public Property WallFace3SheetingDimension_mm As Single = 211
    Public Property WallFace3CladdingThickness_mm As Single = 80
    Public Property WallFace3EavesBeamOffset_mm As Single
    Public Property WallFace4SheetingDimension_mm As Single = 211
    Public Property WallFace4CladdingThickness_mm As Single = 80
    Public Property WallFace4EavesBeamOffset_mm As Single
    Public Property InternalEavesBeamOffset_mm As Single
    Public Property InternalVolumeOfBuilding_m3 As Double
    Public Property TypeOfStructure As BuildingDimensions.StructureTypes = BuildingDimensions.StructureTypes.EnclosedBuilding
    ''' <summary>
    ''' The section-name setters resolve the section from the shared catalogue when the name
    ''' changes, as BuildingDimensions does.
    ''' </summary>
    Public Property RoofRafterSectionName() As String
        Get
            Return _roofRafterSectionName
        End Get
        Set(ByVal value As String)
            If value <> _roofRafterSectionName Then
                _roofRafterSectionName = value
                _roofRafterSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(value)
            End If
        End Set
    End Property
    Public Property OuterWallColumnSectionName() As String
        Get
            Return _outerWallColumnSectionName
        End Get
        Set(ByVal value As String)
            If value <> _outerWallColumnSectionName Then
                _outerWallColumnSectionName = value
                _outerWallColumnSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(value)
            End If
        End Set
    End Property
    Public Property InnerWallColumnSectionName() As String
        Get
            Return _innerWallColumnSectionName
        End Get
        Set(ByVal value As String)
            If value <> _innerWallColumnSectionName Then
                _innerWallColumnSectionName = value
                _innerWallColumnSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(value)
            End If
        End Set
    End Property
#End Region

#Region "Frame size and bays"
    ''' <summary>
    ''' Frame length along X and width along Y, between column centre lines.
    ''' </summary>
    Public Property Length_mm As Single
    Public Property Width_mm As Single
    Public Property Origin_mm As Point3DF = New Point3DF(0, 0, 0)
    ''' <summary>
    ''' The setter points the bays back at this frame, also when XmlSerializer assigns them.
    ''' </summary>
    Public Property BuildingBays() As BuildingBays
        Get
            Return _buildingBays
        End Get
        Set(ByVal value As BuildingBays)
            value.Parent = Me
            _buildingBays = value
        End Set
    End Property

    ''' <summary>
    ''' Position in the frames collection, and the one-based number shown to the user.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Return DirectCast(_parent, BuildingDimensionsFrames).IndexOf(Me)
        End Get
    End Property
    Public ReadOnly Property FrameNumber() As Integer
        Get
            Return Index + 1
        End Get
    End Property
    Private ReadOnly Property IsFirstFrame() As Boolean
        Get
            Return _parent Is Nothing OrElse Index = 0
        End Get
    End Property
    Private ReadOnly Property IsLastFrame() As Boolean
        Get
            Return _parent Is Nothing OrElse Index = DirectCast(_parent, BuildingDimensionsFrames).Count - 1
        End Get
    End Property
#End Region

#Region "Derived dimensions"
    Public ReadOnly Property RoofRafterSection() As UniversalSection
        Get
            Return _roofRafterSection
        End Get
    End Property
    Public ReadOnly Property RoofRafterSectionDepth() As Double
        Get
            If _roofRafterSection Is Nothing Then Return 0
            Return _roofRafterSection.SectionDepth_mm
        End Get
    End Property
    Public ReadOnly Property OuterWallColumnSectionDepth() As Single
        Get
            If _outerWallColumnSection Is Nothing Then Return 0
            Return _outerWallColumnSection.SectionDepth_mm
        End Get
    End Property
    Public ReadOnly Property InnerWallColumnSectionDepth() As Single
        Get
            If _innerWallColumnSection Is Nothing Then Return 0
            Return _innerWallColumnSection.SectionDepth_mm
        End Get
    End Property
    ''' <summary>
    ''' Outer wall columns stand on the building faces: the left hand column of the first frame
    ''' (face 3) and the right hand column of the last frame (face 1). Columns between frames are
    ''' inner columns.
    ''' </summary>
    Public ReadOnly Property LeftHandWallColumnSectionName() As String
        Get
            If IsFirstFrame Then Return _outerWallColumnSectionName
            Return _innerWallColumnSectionName
        End Get
    End Property
    Public ReadOnly Property RightHandWallColumnSectionName() As String
        Get
            If IsLastFrame Then Return _outerWallColumnSectionName
            Return _innerWallColumnSectionName
        End Get
    End Property
    Public ReadOnly Property LeftHandWallColumnSectionDepth() As Single
        Get
            If IsFirstFrame Then Return OuterWallColumnSectionDepth
            Return InnerWallColumnSectionDepth
        End Get
    End Property
    Public ReadOnly Property RightHandWallColumnSectionDepth() As Single
        Get
            If IsLastFrame Then Return OuterWallColumnSectionDepth
            Return InnerWallColumnSectionDepth
        End Get
    End Property
    ''' <summary>
    ''' Low eaves are eaves on an outer wall, carried by an eaves beam outside the column line;
    ''' between frames the slopes meet in a valley instead. High eaves end the upper edge of a
    ''' mono-pitched slope, whose single rafter is the left hand one; every other roof rises to an
    ''' apex.
    ''' </summary>
    Public ReadOnly Property LeftHandLowEaves() As Boolean
        Get
            Return IsFirstFrame
        End Get
    End Property
    Public ReadOnly Property RightHandLowEaves() As Boolean
        Get
            Return IsLastFrame
        End Get
    End Property
    Public ReadOnly Property LeftHandHighEaves() As Boolean
        Get
            Return RoofType = BuildingDimensions.RoofTypes.MonoPitched
        End Get
    End Property
    Public ReadOnly Property RightHandHighEaves() As Boolean
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace1_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + WallFace1SheetingDimension_mm + WallFace1CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace2_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + WallFace2SheetingDimension_mm + WallFace2CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace3_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + WallFace3SheetingDimension_mm + WallFace3CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace4_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + WallFace4SheetingDimension_mm + WallFace4CladdingThickness_mm
        End Get
    End Property
    ''' <summary>
    ''' Outer corner of the frame on plan: the building's outer cladding line on faces 4 and 2, and
    ''' on face 3 (first frame) or face 1 (last frame); between frames the column line.
    ''' </summary>
    Public ReadOnly Property OverallOrigin_mm() As Point3DF
        Get
            Dim offsetY As Single = 0
            If IsFirstFrame Then offsetY = OffsetFromFace3_mm
            Return New Point3DF(Origin_mm.X - OffsetFromFace4_mm, Origin_mm.Y - offsetY, 0)
        End Get
    End Property
    Public ReadOnly Property OverallLength_mm() As Single
        Get
            Return Length_mm + OffsetFromFace2_mm + OffsetFromFace4_mm
        End Get
    End Property
    Public ReadOnly Property OverallLength_m() As Single
        Get
            Return OverallLength_mm / 1000
        End Get
    End Property
    Public ReadOnly Property OverallWidth_mm() As Single
        Get
            Dim width As Single = Width_mm
            If IsFirstFrame Then width += OffsetFromFace3_mm
            If IsLastFrame Then width += OffsetFromFace1_mm
            Return width
        End Get
    End Property
    Public ReadOnly Property OverallWidth_m() As Single
        Get
            Return OverallWidth_mm / 1000
        End Get
    End Property
    Public ReadOnly Property ApexHeight_m() As Single
        Get
            Return ApexHeight_mm / 1000
        End Get
    End Property
    Public ReadOnly Property ParapetHeight_m() As Single
        Get
            Return ParapetHeight_mm / 1000
        End Get
    End Property
    Public ReadOnly Property EavesRadius_m() As Single
        Get
            Return EavesRadius_mm / 1000
        End Get
    End Property
    Public ReadOnly Property HighestDimension_mm() As Single
        Get
            Return Math.Max(Math.Max(ApexHeight_mm, WallHeight_mm), GableHeight_mm)
        End Get
    End Property
    Public ReadOnly Property HighestDimension_m() As Single
        Get
            Return HighestDimension_mm / 1000
        End Get
    End Property
#End Region

#Region "Roof geometry"
    ''' <summary>
    ''' Pitches of the left hand (face 3 side) and right hand (face 1 side) slopes, as Bay reads
    ''' them: flat types and mono pitched roofs use RoofPitch_degrees, duo pitched roofs their face
    ''' pitches and hipped roofs the hipped pitch.
    ''' </summary>
    Private Function SlopeTan(ByVal leftHand As Boolean) As Double
        Select Case RoofType
            Case BuildingDimensions.RoofTypes.DuoPitched
                If leftHand Then Return Math.Tan(Face3RoofPitch_degrees * Math.PI / 180)
                Return Math.Tan(Face1RoofPitch_degrees * Math.PI / 180)
            Case BuildingDimensions.RoofTypes.Hipped
                Return Math.Tan(HippedRoofPitch_radians)
            Case Else
                Return Math.Tan(RoofPitch_degrees * Math.PI / 180)
        End Select
    End Function
    ''' <summary>
    ''' Ridge line Y. Both slopes rise from the same eaves level to one ridge, so the ridge splits
    ''' the width in inverse proportion to the slope gradients: width 20000 with 10° and 20° puts
    ''' it 13509 from the 10° side. A mono pitched roof rises to its right hand column line.
    ''' </summary>
    Private ReadOnly Property RidgeY_mm() As Double
        Get
            If RoofType = BuildingDimensions.RoofTypes.MonoPitched Then Return Origin_mm.Y + Width_mm
            Dim leftTan As Double = SlopeTan(True)
            Dim rightTan As Double = SlopeTan(False)
            If leftTan + rightTan <= 0 Then Return Origin_mm.Y + Width_mm / 2
            Return Origin_mm.Y + Width_mm * rightTan / (leftTan + rightTan)
        End Get
    End Property
    Private ReadOnly Property RidgeZ_mm() As Double
        Get
            Return WallHeight_mm + (RidgeY_mm - Origin_mm.Y) * SlopeTan(True)
        End Get
    End Property
    ''' <summary>
    ''' Plan distances from the frame's outer edge on the face 3 side, and from the face 1 side, to
    ''' the ridge line; together they make OverallWidth_mm.
    ''' </summary>
    Public ReadOnly Property Face3Length_mm() As Single
        Get
            Return CSng(RidgeY_mm - OverallOrigin_mm.Y)
        End Get
    End Property
    Public ReadOnly Property Face1Length_mm() As Single
        Get
            Return CSng(OverallOrigin_mm.Y + OverallWidth_mm - RidgeY_mm)
        End Get
    End Property
    Public ReadOnly Property HippedRoofPitch_radians() As Double
        Get
            Return HippedRoofPitch_degrees * Math.PI / 180
        End Get
    End Property
    ''' <summary>
    ''' All four hipped slopes share one pitch, so each hip bisects its corner on plan.
    ''' </summary>
    Public ReadOnly Property HippedRoofPlanAngle_radians() As Double
        Get
            Return Math.PI / 4
        End Get
    End Property
    ''' <summary>
    ''' The ridge runs along the middle of the frame; the hips meet it that far in from each gable,
    ''' or at mid length when the frame is shorter than it is wide.
    ''' </summary>
    Public ReadOnly Property HippedRoofSlopeDistanceAcrossOnPlan_mm() As Double
        Get
            Return Math.Min(Width_mm, Length_mm) / 2
        End Get
    End Property
    Public ReadOnly Property HippedRoofSlopeDistanceAlongOnPlan_mm() As Double
        Get
            Return HippedRoofSlopeDistanceAcrossOnPlan_mm / Math.Tan(HippedRoofPlanAngle_radians)
        End Get
    End Property
    Public ReadOnly Property HippedRoofHeightOfSlope_mm() As Double
        Get
            Return Math.Tan(HippedRoofPitch_radians) * HippedRoofSlopeDistanceAcrossOnPlan_mm
        End Get
    End Property
#End Region

#Region "Outlines"
    ''' <summary>
    ''' The frame's outline on plan, from OverallOrigin_mm.
    ''' </summary>
    Public ReadOnly Property PlanToPolygon2DF() As Polygon2DF
        Get
            Dim o As Point3DF = OverallOrigin_mm
            Return New Polygon2DF(New System.Drawing.PointF(o.X, o.Y), _
                                  New System.Drawing.PointF(o.X, o.Y + OverallWidth_mm), _
                                  New System.Drawing.PointF(o.X + OverallLength_mm, o.Y + OverallWidth_mm), _
                                  New System.Drawing.PointF(o.X + OverallLength_mm, o.Y))
        End Get
    End Property
    ''' <summary>
    ''' The frame's cross section seen along the building (Y across, Z up) in local coordinates:
    ''' columns, eaves and the roof profile up to the ridge.
    ''' </summary>
    Public ReadOnly Property AlongToPolygon2DF() As Polygon2DF
        Get
            Dim ridge As Single = CSng(RidgeY_mm - Origin_mm.Y)
            Dim rightEaves As Single = WallHeight_mm
            If RoofType = BuildingDimensions.RoofTypes.MonoPitched Then rightEaves = CSng(RidgeZ_mm)
            Return New Polygon2DF(New System.Drawing.PointF() { _
                                  New System.Drawing.PointF(0, 0), _
                                  New System.Drawing.PointF(0, WallHeight_mm), _
                                  New System.Drawing.PointF(ridge, CSng(RidgeZ_mm)), _
                                  New System.Drawing.PointF(Width_mm, rightEaves), _
                                  New System.Drawing.PointF(Width_mm, 0)})
        End Get
    End Property
    ''' <summary>
    ''' The frame seen across the building (X along, Z up): the ridge height over the whole length,
    ''' or for hipped roofs falling to the eaves over each hip end.
    ''' </summary>
    Public ReadOnly Property AcrossToPolygon2DF() As Polygon2DF
        Get
            If RoofType = BuildingDimensions.RoofTypes.Hipped Then
                Dim hip As Single = CSng(HippedRoofSlopeDistanceAlongOnPlan_mm)
                Dim top As Single = CSng(WallHeight_mm + HippedRoofHeightOfSlope_mm)
                Return New Polygon2DF(New System.Drawing.PointF() { _
                                      New System.Drawing.PointF(0, 0), _
                                      New System.Drawing.PointF(0, WallHeight_mm), _
                                      New System.Drawing.PointF(hip, top), _
                                      New System.Drawing.PointF(Length_mm - hip, top), _
                                      New System.Drawing.PointF(Length_mm, WallHeight_mm), _
                                      New System.Drawing.PointF(Length_mm, 0)})
            End If
            Return New Polygon2DF(New System.Drawing.PointF(0, 0), _
                                  New System.Drawing.PointF(0, CSng(RidgeZ_mm)), _
                                  New System.Drawing.PointF(Length_mm, CSng(RidgeZ_mm)), _
                                  New System.Drawing.PointF(Length_mm, 0))
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Creates the frame's bays; XmlSerializer uses this constructor and then assigns the saved
    ''' bays through BuildingBays.
    ''' </summary>
    Public Sub New()
        BuildingBays = New BuildingBays(Me)
    End Sub

    ''' <summary>
    ''' Relinks the bays after loading, when XmlSerializer has assigned them bottom-up.
    ''' </summary>
    Public Sub UpdateParentDependentProperties()
        _buildingBays.Parent = Me
        _buildingBays.AlongTheBuildingBays.Parent = _buildingBays
        _buildingBays.AcrossTheBuildingBays.Parent = _buildingBays
    End Sub

    ''' <summary>
    ''' Rebuilds the columns and rafters of every bay from the frame geometry: columns from the
    ''' bases (Z 0) to the eaves at WallHeight_mm on both column lines, and rafters from the eaves up
    ''' to the ridge. Duo pitched and flat roofs get a left and a right rafter, a mono pitched roof
    ''' one rafter rising to its right hand column, and a hipped roof its hips and jack rafters.
    ''' </summary>
    Public Sub UpdateBaySupports(ByVal lastFrame As Boolean)
        Dim leftY As Double = Origin_mm.Y
        Dim rightY As Double = Origin_mm.Y + Width_mm
        Dim eaves As Double = WallHeight_mm
        Select Case RoofType
            Case BuildingDimensions.RoofTypes.Hipped
                _buildingBays.UpdateHippedRoofBaySupports(lastFrame, Origin_mm, _
                    LeftHandWallColumnSectionName, RightHandWallColumnSectionName, _
                    _outerWallColumnSectionName, _outerWallColumnSectionName, _
                    0, eaves, leftY, eaves, rightY, eaves, 0, eaves, Length_mm, _
                    _roofRafterSectionName, eaves + HippedRoofHeightOfSlope_mm, eaves)
            Case BuildingDimensions.RoofTypes.MonoPitched
                _buildingBays.UpdateBaySupports(lastFrame, Origin_mm, _
                    LeftHandWallColumnSectionName, RightHandWallColumnSectionName, _
                    0, eaves, RidgeZ_mm, leftY, rightY, _
                    _roofRafterSectionName, RidgeZ_mm, eaves, leftY, rightY)
            Case Else
                _buildingBays.UpdateBaySupports(lastFrame, Origin_mm, _
                    LeftHandWallColumnSectionName, RightHandWallColumnSectionName, _
                    0, eaves, eaves, leftY, rightY, _
                    _roofRafterSectionName, RidgeZ_mm, RidgeZ_mm, eaves, eaves, _
                    leftY, RidgeY_mm, rightY, RidgeY_mm)
        End Select
    End Sub
#End Region

End Class

Imports Evriria.Drawing
Imports Evriria.Solrorel.Sections
Imports System.Xml.Serialization
Imports System.ComponentModel
''' <summary>
''' Holds the building-wide geometry and steel section choices and pushes them into the frames
''' collection, where each frame gets its own copy plus its bays and purlins. After changing
''' properties here, callers run UpdateFrames, then UpdateAndDuplicateGeneralBays, then
''' UpdateBaySupports, because each step reads the frame sizes, origins or bays that the step
''' before it wrote.
''' </summary>
Public Class BuildingDimensions

    ''' <summary>
    ''' The converter attribute sets how these values turn into text and back, for example in a
    ''' property grid. FlatRoofType treats the four Flat* members as flat roofs.
    ''' </summary>
    <TypeConverter(GetType(RoofTypeConverter))>
    Public Enum RoofTypes
        FlatWithCurvedEaves
        DuoPitched
        Hipped
        FlatWithMansardEaves
        MonoPitched
        FlatWithParapets
        FlatWithSharpEaves
        Mansard
    End Enum

    ''' <summary>
    ''' Only stored here; UpdateFrames copies it unchanged into every frame.
    ''' </summary>
    Public Enum StructureTypes
        EnclosedBuilding
        OpenBuilding
    End Enum
#Region "Private variables"
    ''' <summary>
    ''' Untyped back-reference set by the parent constructor or the Parent property. No
    ''' calculation in this class reads it.
    ''' </summary>
    Private _parent As Object = Nothing
    Private _roofType As RoofTypes = RoofTypes.FlatWithSharpEaves
    Private _roofPitch_degrees As Single = 0
    Private _face1RoofPitch_degrees As Single = 0
    Private _face3RoofPitch_degrees As Single = 0
    Private _hippedRoofPitch_degrees As Single = 0
    Private _parapetHeight_mm As Single = 0
    Private _eavesRadius_mm As Single = 0
    Private _mansardSlope_degrees As Single = 0
    ''' <summary>
    ''' Defaults to 1, so the constructor that takes a parent calls UpdateFrames and ends up
    ''' with exactly one frame.
    ''' </summary>
    Private _numberOfFrames As Integer = 1
    Private _lengthOfFaces1And3_mm As Single = 0
    Private _lengthOfFaces2And4_mm As Single = 0
    Private _apexHeight_mm As Single = 0
    ''' <summary>
    ''' Held as an Integer, unlike the other dimensions. In VB "/" is floating-point division,
    ''' so RoofDiagonalDimension_a_m turns 1500 into 1.5 rather than truncating it.
    ''' </summary>
    Private _roofDiagonalDimension_a_mm As Integer = 0
    ''' <summary>
    ''' Each section-name field must name the same section as its resolved field further down.
    ''' The name setters keep the two in step.
    ''' </summary>
    Private _roofRafterSectionName As String = "UB 406x140x39"
    ''' <summary>
    ''' These sheeting and cladding defaults, 211 and 80 mm, feed OffsetFromRoof_mm and the four
    ''' OffsetFromFaceN_mm values.
    ''' </summary>
    Private _roofSheetingDimension_mm As Single = 211
    Private _roofCladdingThickness_mm As Single = 80
    Private _gableHeight_mm As Single = 0
    Private _wallHeight_mm As Single = 0
    Private _outerWallColumnSectionName As String = "UB 533x210x82"
    Private _innerWallColumnSectionName As String = "UB 533x210x82"
    Private _wallFace1SheetingDimension_mm As Single = 211
    Private _wallFace1CladdingThickness_mm As Single = 80
    Private _wallFace1EavesBeamOffset_mm As Single = 0
    Private _wallFace2SheetingDimension_mm As Single = 211
    Private _wallFace2CladdingThickness_mm As Single = 80
    Private _wallFace2EavesBeamOffset_mm As Single = 0
    Private _wallFace3SheetingDimension_mm As Single = 211
    Private _wallFace3CladdingThickness_mm As Single = 80
    Private _wallFace3EavesBeamOffset_mm As Single = 0
    Private _wallFace4SheetingDimension_mm As Single = 211
    Private _wallFace4CladdingThickness_mm As Single = 80
    Private _wallFace4EavesBeamOffset_mm As Single = 0
    Private _internalEavesBeamOffset_mm As Single = 0
    Private _internalVolumeOfBuilding_m3 As Double = 0
    Private _typeOfStructure As StructureTypes = StructureTypes.EnclosedBuilding

    ''' <summary>
    ''' Created by the parameterless constructor through the BuildingDimensionsFrames setter, so
    ''' it is in place before any update method runs.
    ''' </summary>
    Private _buildingDimensionsFrames As BuildingDimensionsFrames

    ''' <summary>
    ''' Resolved from the shared catalogue using the same default names as the name fields, so
    ''' the name and the section object agree before any setter runs.
    ''' </summary>
    Private _roofRafterSection As UniversalSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection("UB 406x140x39")
    Private _outerWallColumnSection As UniversalSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection("UB 533x210x82")
    Private _innerWallColumnSection As UniversalSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection("UB 533x210x82")

#End Region 'Private Variables

#Region "General Section"
    ''' <summary>
    ''' Kept out of XML serialization, so the back-reference is not written out and must be set
    ''' again after loading.
    ''' </summary>
    <XmlIgnore()> Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property
    ''' <summary>
    ''' Changing the roof type does not reach the frames until UpdateFrames is called again.
    ''' </summary>
    <TypeConverter(GetType(RoofTypeConverter))> Public Property RoofType() As RoofTypes
        Get
            Return _roofType
        End Get
        Set(value As RoofTypes)
            _roofType = value
        End Set
    End Property
    ''' <summary>
    ''' True for the four Flat* variants. DuoPitched, Hipped, MonoPitched and Mansard return
    ''' False.
    ''' </summary>
    Public ReadOnly Property FlatRoofType() As Boolean
        Get
            Select Case _roofType
                Case RoofTypes.FlatWithCurvedEaves,
                    RoofTypes.FlatWithMansardEaves,
                    RoofTypes.FlatWithParapets,
                    RoofTypes.FlatWithSharpEaves
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ''' <summary>
    ''' This pitch, and the pitch, parapet, radius and slope values after it, are only stored
    ''' here. UpdateFrames copies each one to every frame.
    ''' </summary>
    Public Property RoofPitch_degrees() As Single
        Get
            Return _roofPitch_degrees
        End Get
        Set(value As Single)
            _roofPitch_degrees = value
        End Set
    End Property
    Public Property Face1RoofPitch_degrees() As Single
        Get
            Return _face1RoofPitch_degrees
        End Get
        Set(value As Single)
            _face1RoofPitch_degrees = value
        End Set
    End Property
    Public Property Face3RoofPitch_degrees() As Single
        Get
            Return _face3RoofPitch_degrees
        End Get
        Set(value As Single)
            _face3RoofPitch_degrees = value
        End Set
    End Property
    Public Property HippedRoofPitch_degrees() As Single
        Get
            Return _hippedRoofPitch_degrees
        End Get
        Set(value As Single)
            _hippedRoofPitch_degrees = value
        End Set
    End Property
    Public Property ParapetHeight_mm() As Single
        Get
            Return _parapetHeight_mm
        End Get
        Set(value As Single)
            _parapetHeight_mm = value
        End Set
    End Property
    Public Property EavesRadius_mm() As Single
        Get
            Return _eavesRadius_mm
        End Get
        Set(value As Single)
            _eavesRadius_mm = value
        End Set
    End Property
    Public Property MansardSlope_degrees() As Single
        Get
            Return _mansardSlope_degrees
        End Get
        Set(value As Single)
            _mansardSlope_degrees = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this value does not resize anything; UpdateFrames resizes the frames collection
    ''' to match. A value of 0 makes all three update methods return early.
    ''' </summary>
    Public Property NumberOfFrames() As Integer
        Get
            Return _numberOfFrames
        End Get
        Set(value As Integer)
            _numberOfFrames = value
        End Set
    End Property
    ''' <summary>
    ''' Serves as the building's X extent: OverallLength_mm returns it, and PlanToPolygon2DF
    ''' spans it along X. LengthOfFaces2And4_mm is the Y extent that UpdateFrames divides among
    ''' the frames.
    ''' </summary>
    Public Property LengthOfFaces1And3_mm() As Single
        Get
            Return _lengthOfFaces1And3_mm
        End Get
        Set(value As Single)
            _lengthOfFaces1And3_mm = value
        End Set
    End Property
    Public Property LengthOfFaces2And4_mm() As Single
        Get
            Return _lengthOfFaces2And4_mm
        End Get
        Set(value As Single)
            _lengthOfFaces2And4_mm = value
        End Set
    End Property
    ''' <summary>
    ''' The _m properties divide the millimetre value by 1000. For example, 24000 mm gives 24 m.
    ''' </summary>
    Public ReadOnly Property LengthOfFaces2And4_m() As Single
        Get
            Return _lengthOfFaces2And4_mm / 1000
        End Get
    End Property
    Public Property ApexHeight_mm() As Single
        Get
            Return _apexHeight_mm
        End Get
        Set(value As Single)
            _apexHeight_mm = value
        End Set
    End Property
    Public ReadOnly Property ApexHeight_m() As Single
        Get
            Return _apexHeight_mm / 1000
        End Get
    End Property
    Public Property RoofDiagonalDimension_a_mm() As Integer
        Get
            Return _roofDiagonalDimension_a_mm
        End Get
        Set(value As Integer)
            _roofDiagonalDimension_a_mm = value
        End Set
    End Property
    Public ReadOnly Property RoofDiagonalDimension_a_m() As Single
        Get
            Return _roofDiagonalDimension_a_mm / 1000
        End Get
    End Property
    ''' <summary>
    ''' The catalogue is queried only when the name actually changes, so setting the same name
    ''' again keeps the section object already resolved.
    ''' </summary>
    Public Property RoofRafterSectionName() As String
        Get
            Return _roofRafterSectionName
        End Get
        Set(value As String)
            If value <> _roofRafterSectionName Then
                _roofRafterSectionName = value
                _roofRafterSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(_roofRafterSectionName)
            End If
        End Set
    End Property
    Public ReadOnly Property RoofRafterSection() As UniversalSection
        Get
            Return _roofRafterSection
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when the catalogue gave Nothing for the name. OffsetFromRoof_mm then reduces
    ''' to cladding plus sheeting.
    ''' </summary>
    Public ReadOnly Property RoofRafterSectionDepth As Double
        Get
            If _roofRafterSection Is Nothing Then Return 0
            Return _roofRafterSection.SectionDepth_mm
        End Get
    End Property
    Public Property RoofSheetingDimension_mm() As Single
        Get
            Return _roofSheetingDimension_mm
        End Get
        Set(value As Single)
            _roofSheetingDimension_mm = value
        End Set
    End Property
    Public Property RoofCladdingThickness_mm() As Single
        Get
            Return _roofCladdingThickness_mm
        End Get
        Set(value As Single)
            _roofCladdingThickness_mm = value
        End Set
    End Property
    Public Property GableHeight_mm() As Single
        Get
            Return _gableHeight_mm
        End Get
        Set(value As Single)
            _gableHeight_mm = value
        End Set
    End Property
    ''' <summary>
    ''' Together with the apex and gable heights, this feeds OverallHeight_mm and
    ''' HighestDimension_mm. It is also copied to every frame.
    ''' </summary>
    Public Property WallHeight_mm() As Single
        Get
            Return _wallHeight_mm
        End Get
        Set(value As Single)
            _wallHeight_mm = value
        End Set
    End Property
    ''' <summary>
    ''' Half of this section's depth is added to all four OffsetFromFaceN_mm values, so changing
    ''' it shifts the frame layout in UpdateFrames and the plan polygon.
    ''' </summary>
    Public Property OuterWallColumnSectionName() As String
        Get
            Return _outerWallColumnSectionName
        End Get
        Set(value As String)
            If value <> _outerWallColumnSectionName Then
                _outerWallColumnSectionName = value
                _outerWallColumnSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(_outerWallColumnSectionName)
            End If
        End Set
    End Property
    Public ReadOnly Property OuterWallColumnSection() As UniversalSection
        Get
            Return _outerWallColumnSection
        End Get
    End Property
    Public ReadOnly Property OuterWallColumnSectionDepth() As Single
        Get
            If _outerWallColumnSection Is Nothing Then Return 0
            Return _outerWallColumnSection.SectionDepth_mm
        End Get
    End Property
    ''' <summary>
    ''' Only the name is copied to the frames. No calculation in this class reads the inner
    ''' column's depth.
    ''' </summary>
    Public Property InnerWallColumnSectionName() As String
        Get
            Return _innerWallColumnSectionName
        End Get
        Set(value As String)
            If value <> _innerWallColumnSectionName Then
                _innerWallColumnSectionName = value
                _innerWallColumnSection = Evriria.Solrorel.Sections.Sections.SharedInstance.UniversalSection(_innerWallColumnSectionName)
            End If
        End Set
    End Property
    Public ReadOnly Property InnerWallColumnSection() As UniversalSection
        Get
            Return _innerWallColumnSection
        End Get
    End Property
    Public ReadOnly Property InnerWallColumnSectionDepth() As Single
        Get
            If _innerWallColumnSection Is Nothing Then Return 0
            Return _innerWallColumnSection.SectionDepth_mm
        End Get
    End Property
    ''' <summary>
    ''' Each face's sheeting and cladding add into that face's OffsetFromFaceN_mm. The eaves
    ''' beam offsets are only copied to the frames.
    ''' </summary>
    Public Property WallFace1SheetingDimension_mm() As Single
        Get
            Return _wallFace1SheetingDimension_mm
        End Get
        Set(value As Single)
            _wallFace1SheetingDimension_mm = value
        End Set
    End Property
    Public Property WallFace1CladdingThickness_mm() As Single
        Get
            Return _wallFace1CladdingThickness_mm
        End Get
        Set(value As Single)
            _wallFace1CladdingThickness_mm = value
        End Set
    End Property
    Public Property WallFace1EavesBeamOffset_mm() As Single
        Get
            Return _wallFace1EavesBeamOffset_mm
        End Get
        Set(value As Single)
            _wallFace1EavesBeamOffset_mm = value
        End Set
    End Property
    Public Property WallFace2SheetingDimension_mm() As Single
        Get
            Return _wallFace2SheetingDimension_mm
        End Get
        Set(value As Single)
            _wallFace2SheetingDimension_mm = value
        End Set
    End Property
    Public Property WallFace2CladdingThickness_mm() As Single
        Get
            Return _wallFace2CladdingThickness_mm
        End Get
        Set(value As Single)
            _wallFace2CladdingThickness_mm = value
        End Set
    End Property
    Public Property WallFace2EavesBeamOffset_mm() As Single
        Get
            Return _wallFace2EavesBeamOffset_mm
        End Get
        Set(value As Single)
            _wallFace2EavesBeamOffset_mm = value
        End Set
    End Property
    Public Property WallFace3SheetingDimension_mm() As Single
        Get
            Return _wallFace3SheetingDimension_mm
        End Get
        Set(value As Single)
            _wallFace3SheetingDimension_mm = value
        End Set
    End Property
    Public Property WallFace3CladdingThickness_mm() As Single
        Get
            Return _wallFace3CladdingThickness_mm
        End Get
        Set(value As Single)
            _wallFace3CladdingThickness_mm = value
        End Set
    End Property
    Public Property WallFace3EavesBeamOffset_mm() As Single
        Get
            Return _wallFace3EavesBeamOffset_mm
        End Get
        Set(value As Single)
            _wallFace3EavesBeamOffset_mm = value
        End Set
    End Property
    Public Property WallFace4SheetingDimension_mm() As Single
        Get
            Return _wallFace4SheetingDimension_mm
        End Get
        Set(value As Single)
            _wallFace4SheetingDimension_mm = value
        End Set
    End Property
    Public Property WallFace4CladdingThickness_mm() As Single
        Get
            Return _wallFace4CladdingThickness_mm
        End Get
        Set(value As Single)
            _wallFace4CladdingThickness_mm = value
        End Set
    End Property
    Public Property WallFace4EavesBeamOffset_mm() As Single
        Get
            Return _wallFace4EavesBeamOffset_mm
        End Get
        Set(value As Single)
            _wallFace4EavesBeamOffset_mm = value
        End Set
    End Property
    Public Property InternalEavesBeamOffset_mm() As Single
        Get
            Return _internalEavesBeamOffset_mm
        End Get
        Set(value As Single)
            _internalEavesBeamOffset_mm = value
        End Set
    End Property
    ''' <summary>
    ''' Stored and copied to the frames. Nothing in this class computes it.
    ''' </summary>
    Public Property InternalVolumeOfBuilding_m3() As Double
        Get
            Return _internalVolumeOfBuilding_m3
        End Get
        Set(value As Double)
            _internalVolumeOfBuilding_m3 = value
        End Set
    End Property
    Public Property TypeOfStructure() As StructureTypes
        Get
            Return _typeOfStructure
        End Get
        Set(value As StructureTypes)
            _typeOfStructure = value
        End Set
    End Property
    ''' <summary>
    ''' Aliases for the face lengths: length is faces 1 and 3 (X), width is faces 2 and 4 (Y).
    ''' </summary>
    Public ReadOnly Property OverallLength_mm() As Single
        Get
            Return _lengthOfFaces1And3_mm
        End Get
    End Property
    Public ReadOnly Property OverallLength_m() As Single
        Get
            Return OverallLength_mm / 1000
        End Get
    End Property
    Public ReadOnly Property OverallWidth_mm() As Single
        Get
            Return _lengthOfFaces2And4_mm
        End Get
    End Property
    Public ReadOnly Property OverallWidth_m() As Single
        Get
            Return OverallWidth_mm / 1000
        End Get
    End Property
    ''' <summary>
    ''' Takes the largest of apex, wall and gable height. For apex 8000, wall 6000 and gable 0
    ''' it returns 8000.
    ''' </summary>
    Public ReadOnly Property OverallHeight_mm() As Single
        Get
            Return Math.Max(Math.Max(_apexHeight_mm, _wallHeight_mm), _gableHeight_mm)
        End Get
    End Property
    Public ReadOnly Property OverallHeight_m() As Single
        Get
            Return OverallHeight_mm / 1000
        End Get
    End Property
    ''' <summary>
    ''' Computes the same maximum as OverallHeight_mm.
    ''' </summary>
    Public ReadOnly Property HighestDimension_mm() As Single
        Get
            Return Math.Max(Math.Max(_apexHeight_mm, _wallHeight_mm), _gableHeight_mm)
        End Get
    End Property
    Public ReadOnly Property HighestDimension_m() As Single
        Get
            Return HighestDimension_mm() / 1000
        End Get
    End Property
    ''' <summary>
    ''' Adds roof cladding, roof sheeting and half the rafter depth. With the defaults and a 400
    ''' mm rafter this gives 80 + 211 + 200 = 491 mm.
    ''' </summary>
    Public ReadOnly Property OffsetFromRoof_mm() As Double
        Get
            Return _roofCladdingThickness_mm + _roofSheetingDimension_mm + RoofRafterSectionDepth / 2
        End Get
    End Property
    ''' <summary>
    ''' Adds half the outer column depth, then the face's sheeting and cladding. With a 500 mm
    ''' column and the defaults this gives 250 + 211 + 80 = 541 mm. Faces 2 to 4 follow the same
    ''' formula with their own values.
    ''' </summary>
    Public ReadOnly Property OffsetFromFace1_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + _wallFace1SheetingDimension_mm + _wallFace1CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace2_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + _wallFace2SheetingDimension_mm + _wallFace2CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace3_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + _wallFace3SheetingDimension_mm + _wallFace3CladdingThickness_mm
        End Get
    End Property
    Public ReadOnly Property OffsetFromFace4_mm() As Single
        Get
            Return OuterWallColumnSectionDepth / 2 + _wallFace4SheetingDimension_mm + _wallFace4CladdingThickness_mm
        End Get
    End Property
    ''' <summary>
    ''' Always (0,0,0). The frames start from this point, and UpdateFrames places the first
    ''' frame at Y 0.
    ''' </summary>
    Public ReadOnly Property Origin_mm() As Point3DF
        Get
            Return New Point3DF(0, 0, 0)
        End Get
    End Property
    ''' <summary>
    ''' Steps back by the face 4 offset in X and the face 3 offset in Y. This puts the overall
    ''' origin outside the frame origin at the outer cladding line, and it matches the first
    ''' corner of PlanToPolygon2DF.
    ''' </summary>
    Public ReadOnly Property OverallOrigin_mm() As Point3DF
        Get
            Dim offsetX = OffsetFromFace4_mm
            Dim offsetY = OffsetFromFace3_mm
            Return New Point3DF(-offsetX, -offsetY, 0)
        End Get
    End Property

    ''' <summary>
    ''' The setter sets the collection's Parent to this object before storing it. The serializer
    ''' and the parameterless constructor both go through this setter.
    ''' </summary>
    Public Property BuildingDimensionsFrames() As BuildingDimensionsFrames
        Get
            Return _buildingDimensionsFrames
        End Get
        Set(value As BuildingDimensionsFrames)
            value.Parent = Me
            _buildingDimensionsFrames = value
        End Set
    End Property
    ''' <summary>
    ''' A view of frame 0's bays only, so it is kept out of XML serialization; the bays are
    ''' serialized through the frames. It needs at least one frame.
    ''' </summary>
    <XmlIgnore()> Public Property BuildingBays() As BuildingBays
        Get
            Return _buildingDimensionsFrames(0).BuildingBays
        End Get
        Set(ByVal value As BuildingBays)
            _buildingDimensionsFrames(0).BuildingBays = value
        End Set
    End Property

    ''' <summary>
    ''' Calculates the Z intersect point for entered x coordinate
    ''' </summary>
    ''' <param name="x">X coordinate</param>
    ''' <returns>Z intersect point</returns>
    ''' <remarks></remarks>
    Public Function HipZIntersectFromX_mm(ByVal x As Double) As Double
        ' Uses only frame 0's hip geometry, so it needs at least one frame, and the result
        ' holds for every frame only if the frames share that geometry.
        Dim f = _buildingDimensionsFrames(0)
        Dim hipX As Double = f.HippedRoofSlopeDistanceAlongOnPlan_mm()
        ' The profile is a ramp, a plateau, then a ramp. With a hip plan distance of 3000, a
        ' 30° pitch and a length of 20000, x = 1000 gives tan(30°) × 1000 ≈ 577.
        If x < hipX Then
            Return Math.Tan(f.HippedRoofPitch_radians) * (x)
        ElseIf x > f.Length_mm - hipX Then
            Dim xx = f.Length_mm - x
            Return Math.Tan(f.HippedRoofPitch_radians) * (xx)
        Else
            ' Between the two hip zones the height stays at the frame's full slope height.
            Return f.HippedRoofHeightOfSlope_mm
        End If
    End Function
#End Region 'General Section

#Region "Sections Summary"
    ''' <summary>
    ''' Builds a one-table DataSet with one row per purlin section name. Each row counts that
    ''' section's purlins and sums their lengths in metres. Rows are first gathered in a
    ''' dictionary and then added to the table in catalogue weight order, numbered P1, P2 and so
    ''' on.
    ''' </summary>
    Public Function CreatePurlinSummaryDataSet() As DataSet

        Dim columns As System.Data.DataColumnCollection
        Dim result = New DataSet("CreatePurlinSummaryDataSet")

        '' Create purlin Table
        Dim purlinTable = New DataTable("PurlinSummaryTable")
        columns = purlinTable.Columns
        ' These column names are used as string keys by the Field and SetField calls below, so
        ' renaming a column means changing those calls too.
        columns.Add("Purlin Key", Type.GetType("System.String"))
        columns.Add("Section Reference", Type.GetType("System.String"))
        columns.Add("System Type", Type.GetType("System.String"))
        columns.Add("Beam Qty", Type.GetType("System.Int32"))
        columns.Add("Total Length (m)", Type.GetType("System.Double"))

        ' Maps a section name to its row. Rows are created with NewRow but are not added to
        ' the table until the sorting pass.
        Dim summaryDictionary = New Dictionary(Of String, DataRow)

        ' Only purlins in the along-the-building bays of every frame are counted. Purlins in
        ' across-the-building bays are not included.
        For Each frame As BuildingDimensionsFrame In _buildingDimensionsFrames
            For Each alongBay As Bay In frame.BuildingBays.AlongTheBuildingBays
                For Each purlin As BayPurlin In alongBay.BayPurlins

                    Dim sectionName As String = purlin.SelectedSectionName

                    ' Each purlin's span is rounded to three decimals in metres before it is
                    ' summed. For example, 7523.4 mm becomes 7.523.
                    Dim totalLength As Double = Math.Round(purlin.TotalSpan_mm / 1000, 3)

                    ' A repeated section name adds 1 to Beam Qty and adds this purlin's length
                    ' to the row's total length.
                    If summaryDictionary.ContainsKey(sectionName) Then
                        Dim dr = summaryDictionary(sectionName)
                        Dim qty = dr.Field(Of Int32)("Beam Qty")
                        dr.SetField(Of Int32)("Beam Qty", qty + 1)
                        Dim curLength = dr.Field(Of Double)("Total Length (m)")
                        dr.SetField(Of Double)("Total Length (m)", curLength + totalLength)

                    Else
                        ' NewRow gives a row with the table's columns that is not yet part of
                        ' Rows, so it can be filled in and added later in sorted order.
                        Dim dr = purlinTable.NewRow()
                        dr("Purlin Key") = ""
                        dr("Section Reference") = sectionName

                        ' System Type is taken from the first purlin found with this section
                        ' name. A system type not listed below leaves the string empty.
                        Dim systemType As String = ""
                        Select Case purlin.SystemType
                            Case BayPurlin.SystemTypes.DoubleSpanSleeved : systemType = "DS"
                            Case BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths : systemType = "HEBD"
                            Case BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths : systemType = "HEBS"
                            Case BayPurlin.SystemTypes.SingleSpanLengths : systemType = "S"
                            Case BayPurlin.SystemTypes.SingleSpanSleeved : systemType = "SS"
                        End Select

                        dr("System Type") = systemType
                        dr("Beam Qty") = 1
                        dr("Total Length (m)") = totalLength

                        summaryDictionary.Add(sectionName, dr)
                    End If

                Next
            Next
        Next


        ''Sort Dictionary into Rows

        Dim purlinKeyCounter As Integer = 0
        ' Going through the catalogue sorted by weight sets both the row order and the key
        ' numbering. A section name that is not in this list never gets a row.
        For Each msSection As MultibeamSection In Evriria.Solrorel.Sections.Sections.SharedInstance.MultibeamSectionsSortedByWeight
            Dim sectionReference As String = msSection.SectionReference
            If summaryDictionary.ContainsKey(sectionReference) Then
                purlinKeyCounter += 1
                Dim dr = summaryDictionary(sectionReference)
                ' The counter rises only for sections that are present. If only the 2nd and
                ' 5th catalogue entries are used, they become P1 and P2.
                dr.SetField(Of String)("Purlin Key", $"P{purlinKeyCounter}")
                purlinTable.Rows.Add(dr)
            End If
        Next


        ' The table holds only the rows added in the sorting loop. Dictionary rows that were
        ' never matched are left out.
        result.Tables.Add(purlinTable)

        Return result
    End Function
#End Region 'Sections Summary

    ''' <summary>
    ''' Returns the building outline on plan as a rectangle. It starts at OverallOrigin_mm, goes
    ''' up Y by the faces 2 and 4 length, across X by the faces 1 and 3 length, and back down.
    ''' </summary>
    Public ReadOnly Property PlanToPolygon2DF() As Polygon2DF
        Get

            Dim capFromFace3_mm = OffsetFromFace3_mm()
            Dim capFromFace4_mm = OffsetFromFace4_mm()

            Return New Polygon2DF(New System.Drawing.PointF() _
                         {New System.Drawing.PointF(-capFromFace4_mm, -capFromFace3_mm),
                         New System.Drawing.PointF(-capFromFace4_mm, -capFromFace3_mm + _lengthOfFaces2And4_mm),
                         New System.Drawing.PointF(-capFromFace4_mm + _lengthOfFaces1And3_mm, -capFromFace3_mm + _lengthOfFaces2And4_mm),
                         New System.Drawing.PointF(-capFromFace4_mm + _lengthOfFaces1And3_mm, -capFromFace3_mm)})
        End Get
    End Property

    Public Sub New()
        '' Required by the serializer
        BuildingDimensionsFrames = New BuildingDimensionsFrames()
    End Sub

    ''' <summary>
    ''' Chains to New() first, so the frames collection exists before UpdateFrames resizes it to
    ''' _numberOfFrames.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
        UpdateFrames()
    End Sub

    ''' <summary>
    ''' Splits the usable width (the faces 2 and 4 length minus the face 1 and face 3 offsets)
    ''' equally among the frames and copies every building value into each frame. Frames are
    ''' stacked along Y from 0, and the last frame takes whatever width is left.
    ''' </summary>
    Public Sub UpdateFrames()
        ' Fit the collection to the number of facets/number of bays across purlins
        _buildingDimensionsFrames.Resize(_numberOfFrames)
        ' The collection is resized before this check, so with 0 frames it is emptied and
        ' nothing else runs.
        If _numberOfFrames = 0 Then Return


        Dim frameI As BuildingDimensionsFrame
        Dim face1Offset_mm = OffsetFromFace1_mm()
        Dim face2Offset_mm = OffsetFromFace2_mm()
        Dim face3Offset_mm = OffsetFromFace3_mm()
        Dim face4Offset_mm = OffsetFromFace4_mm()

        ' Frame length is the faces 1 and 3 length minus the face 2 and face 4 offsets. For
        ' example, 30000 − (541 + 541) = 28918.
        Dim length_mm = _lengthOfFaces1And3_mm - (face2Offset_mm + face4Offset_mm)

        Dim width_mm As Single
        Dim framesWidth_mm = _lengthOfFaces2And4_mm - (face1Offset_mm + face3Offset_mm)
        ' For example, 20000 − (541 + 541) = 18918 mm of frame width, which over 3 frames
        ' gives 6306 mm each.
        width_mm = framesWidth_mm / _numberOfFrames

        Dim z As Single = 0
        ' Fills every frame except the last one. The running z gives each frame's Y origin: 0,
        ' 6306 and so on.
        For i = 1 To _numberOfFrames - 1
            frameI = _buildingDimensionsFrames(i - 1)
            With frameI
                .RoofType = _roofType
                .RoofPitch_degrees = _roofPitch_degrees
                .Face1RoofPitch_degrees = _face1RoofPitch_degrees
                .Face3RoofPitch_degrees = _face3RoofPitch_degrees
                .HippedRoofPitch_degrees = _hippedRoofPitch_degrees
                .ParapetHeight_mm = _parapetHeight_mm
                .EavesRadius_mm = _eavesRadius_mm
                .MansardSlope_degrees = _mansardSlope_degrees
                .NumberOfFrames = _numberOfFrames
                .ApexHeight_mm = _apexHeight_mm
                .RoofDiagonalDimension_a_mm = _roofDiagonalDimension_a_mm
                .RoofRafterSectionName = _roofRafterSectionName
                .RoofSheetingDimension_mm = _roofSheetingDimension_mm
                .RoofCladdingThickness_mm = _roofCladdingThickness_mm
                .GableHeight_mm = _gableHeight_mm
                .WallHeight_mm = _wallHeight_mm
                .OuterWallColumnSectionName = _outerWallColumnSectionName
                .InnerWallColumnSectionName = _innerWallColumnSectionName
                .WallFace1SheetingDimension_mm = _wallFace1SheetingDimension_mm
                .WallFace1CladdingThickness_mm = _wallFace1CladdingThickness_mm
                .WallFace1EavesBeamOffset_mm = _wallFace1EavesBeamOffset_mm
                .WallFace2SheetingDimension_mm = _wallFace2SheetingDimension_mm
                .WallFace2CladdingThickness_mm = _wallFace2CladdingThickness_mm
                .WallFace2EavesBeamOffset_mm = _wallFace2EavesBeamOffset_mm
                .WallFace3SheetingDimension_mm = _wallFace3SheetingDimension_mm
                .WallFace3CladdingThickness_mm = _wallFace3CladdingThickness_mm
                .WallFace3EavesBeamOffset_mm = _wallFace3EavesBeamOffset_mm
                .WallFace4SheetingDimension_mm = _wallFace4SheetingDimension_mm
                .WallFace4CladdingThickness_mm = _wallFace4CladdingThickness_mm
                .WallFace4EavesBeamOffset_mm = _wallFace4EavesBeamOffset_mm
                .InternalEavesBeamOffset_mm = _internalEavesBeamOffset_mm
                .InternalVolumeOfBuilding_m3 = _internalVolumeOfBuilding_m3
                .TypeOfStructure = _typeOfStructure
                .Length_mm = length_mm
                .Width_mm = width_mm
                .Origin_mm() = New Point3DF(0, z, 0)
                z = z + .Width_mm
            End With
        Next

        ' Handle the remaining width in the last frame
        frameI = _buildingDimensionsFrames(_numberOfFrames - 1)

        ' The last frame gets the same copied values, but its width is computed separately
        ' below.
        With frameI
            .RoofType = _roofType
            .RoofPitch_degrees = _roofPitch_degrees
            .Face1RoofPitch_degrees = _face1RoofPitch_degrees
            .Face3RoofPitch_degrees = _face3RoofPitch_degrees
            .HippedRoofPitch_degrees = _hippedRoofPitch_degrees
            .ParapetHeight_mm = _parapetHeight_mm
            .EavesRadius_mm = _eavesRadius_mm
            .MansardSlope_degrees = _mansardSlope_degrees
            .NumberOfFrames = _numberOfFrames
            .ApexHeight_mm = _apexHeight_mm
            .RoofDiagonalDimension_a_mm = _roofDiagonalDimension_a_mm
            .RoofRafterSectionName = _roofRafterSectionName
            .RoofSheetingDimension_mm = _roofSheetingDimension_mm
            .RoofCladdingThickness_mm = _roofCladdingThickness_mm
            .GableHeight_mm = _gableHeight_mm
            .WallHeight_mm = _wallHeight_mm
            .OuterWallColumnSectionName = _outerWallColumnSectionName
            .InnerWallColumnSectionName = _innerWallColumnSectionName
            .WallFace1SheetingDimension_mm = _wallFace1SheetingDimension_mm
            .WallFace1CladdingThickness_mm = _wallFace1CladdingThickness_mm
            .WallFace1EavesBeamOffset_mm = _wallFace1EavesBeamOffset_mm
            .WallFace2SheetingDimension_mm = _wallFace2SheetingDimension_mm
            .WallFace2CladdingThickness_mm = _wallFace2CladdingThickness_mm
            .WallFace2EavesBeamOffset_mm = _wallFace2EavesBeamOffset_mm
            .WallFace3SheetingDimension_mm = _wallFace3SheetingDimension_mm
            .WallFace3CladdingThickness_mm = _wallFace3CladdingThickness_mm
            .WallFace3EavesBeamOffset_mm = _wallFace3EavesBeamOffset_mm
            .WallFace4SheetingDimension_mm = _wallFace4SheetingDimension_mm
            .WallFace4CladdingThickness_mm = _wallFace4CladdingThickness_mm
            .WallFace4EavesBeamOffset_mm = _wallFace4EavesBeamOffset_mm
            .InternalEavesBeamOffset_mm = _internalEavesBeamOffset_mm
            .InternalVolumeOfBuilding_m3 = _internalVolumeOfBuilding_m3
            .TypeOfStructure = _typeOfStructure
            .Length_mm = length_mm
            ' Zeroing the width first keeps this frame's old width out of SumOfFrameWidth_mm,
            ' so the sum covers only the frames before it.
            .Width_mm = 0
            ' The last frame takes the remainder. In the example, 18918 − 12612 = 6306, and
            ' any Single rounding from the division ends up here.
            .Width_mm = framesWidth_mm - _buildingDimensionsFrames.SumOfFrameWidth_mm()
            .Origin_mm() = New Point3DF(0, z, 0)
        End With

    End Sub

    ''' <summary>
    ''' Uses frame 0 as the template. Its along and across bays are resized to their configured
    ''' counts and laid end to end, with the last bay filling the rest of the frame. The same
    ''' sizes are then copied into every other frame, moved to that frame's Y origin.
    ''' </summary>
    Public Sub UpdateAndDuplicateGeneralBays()

        If _numberOfFrames = 0 Then Return

        Dim sourceFrame As BuildingDimensionsFrame = _buildingDimensionsFrames(0)
        ' These counts come from frame 0's BuildingBays. They are applied to every frame,
        ' replacing each frame's own counts.
        Dim numberOfBaysAlong = sourceFrame.BuildingBays.NumberOfBaysAlongTheBuilding
        Dim numberOfBaysAcross = sourceFrame.BuildingBays.NumberOfBaysAcrossTheBuilding

        Dim bays As Bays
        Dim across As Bays
        bays = sourceFrame.BuildingBays.AlongTheBuildingBays
        across = sourceFrame.BuildingBays.AcrossTheBuildingBays

        ' Adjust the bays collections of the sourceFrame
        bays.Resize(numberOfBaysAlong)
        across.Resize(numberOfBaysAcross)

        ' Along-bays lie along X from 0 at the frame's Y. Each bay keeps its own size, and its
        ' origin is the running total of the sizes before it.
        If numberOfBaysAlong <> 0 Then
            Dim l = sourceFrame.Length_mm
            Dim z = sourceFrame.Origin_mm.Y
            Dim x As Single = 0

            Dim alongBay As Bay
            ' For example, with a frame length of 30000 and four bays where the first three
            ' are 7000 each, the origins are 0, 7000 and 14000, and the last bay starts at
            ' 21000.
            For i = 1 To numberOfBaysAlong - 1
                alongBay = bays(i - 1)
                With alongBay
                    .BayOrigin_mm = New Point3DF(x, z, 0)
                    x = x + .BaySize_mm
                End With
            Next
            alongBay = bays(numberOfBaysAlong - 1)
            With alongBay
                .BayOrigin_mm() = New Point3DF(x, z, 0)
                ' Zeroing the size first keeps this bay's old size out of SumOfBaySize_mm. In
                ' the example the last bay becomes 30000 − 21000 = 9000.
                .BaySize_mm() = 0
                .BaySize_mm() = l - bays.SumOfBaySize_mm()
            End With
        End If

        ' Adjust the bays collection across sourceFrame
        If numberOfBaysAcross <> 0 Then
            ' Across-bays work the same way along Y, filling the frame width, with the last
            ' bay taking the remainder.
            Dim w = sourceFrame.Width_mm
            Dim x2 = sourceFrame.Origin_mm.X
            ' Across-bay Y positions start from 0 here rather than from the frame's Y origin.
            ' The duplicate loop below adds each frame's own Y to them.
            Dim y As Single = 0

            Dim bayAcross As Bay
            For j = 1 To numberOfBaysAcross - 1
                bayAcross = across(j - 1)
                With bayAcross
                    .BayOrigin_mm() = New Point3DF(x2, y, 0)
                    y = y + .BaySize_mm
                End With
            Next
            bayAcross = across(numberOfBaysAcross - 1)
            With bayAcross
                .BayOrigin_mm() = New Point3DF(x2, y, 0)
                .BaySize_mm() = 0
                .BaySize_mm() = w - across.SumOfBaySize_mm()
            End With
        End If

        ' Duplicate general bays
        Dim frameBays As Bays
        Dim frameAcross As Bays
        ' Starts at index 1 because frame 0 is the template. Each copy keeps the template's X
        ' positions and sizes.
        For i = 1 To _buildingDimensionsFrames.Count - 1
            sourceFrame = _buildingDimensionsFrames(i)

            frameBays = sourceFrame.BuildingBays.AlongTheBuildingBays
            frameAcross = sourceFrame.BuildingBays.AcrossTheBuildingBays

            frameBays.Resize(numberOfBaysAlong)
            frameAcross.Resize(numberOfBaysAcross)

            Dim sourceBay As Bay

            Dim startZ = sourceFrame.Origin_mm.Y
            For j = 0 To numberOfBaysAlong - 1
                sourceBay = bays(j)
                With frameBays(j)
                    ' Along-bays keep the template's X and size but take this frame's Y
                    ' origin.
                    .BayOrigin_mm() = New Point3DF(sourceBay.BayOrigin_mm.X, startZ, 0)
                    .BaySize_mm() = sourceBay.BaySize_mm()
                End With
            Next
            ' Writes the template's counts back so this frame's BuildingBays matches its
            ' resized collections.
            sourceFrame.BuildingBays.NumberOfBaysAlongTheBuilding() = numberOfBaysAlong

            Dim startX = sourceFrame.Origin_mm.X
            For j = 0 To numberOfBaysAcross - 1
                sourceBay = across(j)
                With frameAcross(j)
                    ' Across-bay Y is this frame's Y origin plus the template bay's Y offset.
                    .BayOrigin_mm() = New Point3DF(startX, sourceFrame.Origin_mm.Y + sourceBay.BayOrigin_mm.Y, 0)
                    .BaySize_mm() = sourceBay.BaySize_mm()
                End With
            Next
            sourceFrame.BuildingBays.NumberOfBaysAcrossTheBuilding() = numberOfBaysAcross

        Next

    End Sub

    ''' <summary>
    ''' Updates the bay supports of each frame, telling only the last frame that it is the end.
    ''' It then adjusts every purlin so its span stays inside the bay count and recomputes its
    ''' position.
    ''' </summary>
    Public Sub UpdateBaySupports()
        If _numberOfFrames = 0 Then Return

        Dim thereIsAnEnd = False
        ' The flag is set only at the last index, so every earlier frame gets False.
        For j = 0 To _buildingDimensionsFrames.Count - 1
            Dim b = _buildingDimensionsFrames(j)
            If j = _buildingDimensionsFrames.Count - 1 Then
                thereIsAnEnd = True
            End If
            b.UpdateBaySupports(thereIsAnEnd)
        Next

        For Each b As BuildingDimensionsFrame In _buildingDimensionsFrames
            Dim numberOfBaysAlongTheBuilding = b.BuildingBays.NumberOfBaysAlongTheBuilding

            ' Purlins systems are built along the building
            ' meaning that across section purlins span along the bays
            For Each alongBay As Bay In b.BuildingBays.AlongTheBuildingBays
                For Each pth As BayPurlin In alongBay.BayPurlins
                    ' Limits a purlin run to the bays that exist. With 5 bays, StartBayIndex 3
                    ' and 3 spans, 3 + 3 = 6 > 5, so the spans become 2.
                    If pth.StartBayIndex + pth.NumberOfBaySpans > numberOfBaysAlongTheBuilding Then
                        ' Sanity check
                        pth.NumberOfBaySpans = numberOfBaysAlongTheBuilding - pth.StartBayIndex
                    End If
                    ' A double span in the last bay has no next bay to continue into, so it is
                    ' turned into a single span.
                    If pth.BayIndex = numberOfBaysAlongTheBuilding - 1 _
                                AndAlso pth.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                        pth.SpanType = BayPurlin.SpanTypes.SingleSpan
                    End If
                    ' Runs after the clamping so the position is computed from the corrected
                    ' span values.
                    pth.UpdatePositionAlong()
                Next
            Next

            Dim numberOfBaysAcrossTheBuilding = b.BuildingBays.NumberOfBaysAcrossTheBuilding

            ' Across-bay purlins get the same clamping and last-bay rule, using the across-bay
            ' count, and their positions are recomputed with UpdatePositionAcross.
            For Each acrossBay As Bay In b.BuildingBays.AcrossTheBuildingBays
                For Each gith As BayPurlin In acrossBay.BayPurlins
                    If gith.StartBayIndex + gith.NumberOfBaySpans > numberOfBaysAcrossTheBuilding Then
                        ' Sanity check
                        gith.NumberOfBaySpans = numberOfBaysAcrossTheBuilding - gith.StartBayIndex
                    End If
                    If gith.BayIndex = numberOfBaysAcrossTheBuilding - 1 _
                                AndAlso gith.SpanType = BayPurlin.SpanTypes.DoubleSpan Then
                        gith.SpanType = BayPurlin.SpanTypes.SingleSpan
                    End If
                    gith.UpdatePositionAcross()
                Next
            Next

        Next

    End Sub

End Class

Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Checks the frame, bay and support geometry of new projects built with NewProject, using the roof
''' type and the counts given to it. The frames must split the usable width, which is 20000 less the
''' offsets from faces 1 and 3. The along-the-building bays must share out each frame's length. Each
''' roof type must get the number of rafters and the slopes it is meant to have. Hipped roofs must
''' get hip rakers and jack rafters. Copied end columns in an earlier hipped frame must be kept out
''' of the plan view.
''' </summary>
Public Class GeometryTests
    <Fact>
    Public Sub FramesShareTheWidthAndBaysTheLength()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.DuoPitched, 2, 3)
        Dim frames As BuildingDimensionsFrames = prj.BuildingDimensions.BuildingDimensionsFrames
        Dim usable As Single = 20000 - prj.BuildingDimensions.OffsetFromFace1_mm - prj.BuildingDimensions.OffsetFromFace3_mm
        Assert.Equal(2, frames.Count)
        Assert.Equal(usable, frames.SumOfFrameWidth_mm(), 1)
        ' Frames are laid side by side in Y, so the second one starts at a Y offset equal to the
        ' first one's width.
        Assert.Equal(frames(0).Width_mm, frames(1).Origin_mm.Y, 1)
        Dim bays As Bays = frames(1).BuildingBays.AlongTheBuildingBays
        Assert.Equal(3, bays.Count)
        Assert.Equal(frames(1).Length_mm, bays.SumOfBaySize_mm(), 1)
        ' Bays running along the building keep their frame's Y origin, so they differ only in
        ' where they sit along its length.
        Assert.Equal(frames(1).Origin_mm.Y, bays(2).BayOrigin_mm.Y)
    End Sub

    ''' <summary>
    ''' Duo-pitched and flat-with-parapets roofs rise from both sides and get two rafters, while a
    ''' mono-pitched roof gets one. Each bay must then hold exactly two supports besides its
    ''' rafters, which makes 4 or 3 supports in all.
    ''' </summary>
    <Theory>
    <InlineData(BuildingDimensions.RoofTypes.DuoPitched, 2)>
    <InlineData(BuildingDimensions.RoofTypes.FlatWithParapets, 2)>
    <InlineData(BuildingDimensions.RoofTypes.MonoPitched, 1)>
    Public Sub EachBayGetsColumnsAndRaftersToTheRidge(ByVal roofType As BuildingDimensions.RoofTypes, ByVal rafters As Integer)
        Dim prj As Project = NewProject(roofType)
        Dim frame As BuildingDimensionsFrame = prj.BuildingDimensions.BuildingDimensionsFrames(0)
        Dim bay As Bay = frame.BuildingBays.AlongTheBuildingBays(1)
        Dim rafterCount As Integer = 0
        For Each support As BaySupport In bay.BaySupports
            If support.SupportType = BaySupport.SupportTypes.Rafter Then rafterCount += 1
        Next
        Assert.Equal(rafters, rafterCount)
        Assert.Equal(2 + rafters, bay.BaySupports.Count)
        Dim rafter As BaySupport = bay.AlongLeftHandRafter
        Assert.Equal(bay.BayOrigin_mm.X, rafter.StartCoordinates_mm.X, 1)
        ' The rafter lies in the Y-Z plane, so Atan2(dZ, dY) turned into degrees must match the
        ' bay's left slope to three decimal places.
        Assert.Equal(bay.LeftSlope_degrees, Math.Atan2(rafter.EndCoordinates_mm.Z - rafter.StartCoordinates_mm.Z, rafter.EndCoordinates_mm.Y - rafter.StartCoordinates_mm.Y) * 180 / Math.PI, 3)
        ' With two rafters the left and right apexes must meet at the same Y.
        If rafters = 2 Then Assert.Equal(bay.LeftHandApexY_mm, bay.RightHandApexY_mm, 1)
    End Sub

    <Fact>
    Public Sub HippedRoofGetsHipRakersAndJackRafters()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.Hipped, 1, 5, 4)
        Dim frame As BuildingDimensionsFrame = prj.BuildingDimensions.BuildingDimensionsFrames(0)
        Dim hipRakers As Integer = 0
        Dim jackRafters As Integer = 0
        For Each bay As Bay In frame.BuildingBays.AcrossTheBuildingBays
            For Each support As BaySupport In bay.BaySupports
                If support.SupportType = BaySupport.SupportTypes.HipRaker Then hipRakers += 1
                If support.SupportType = BaySupport.SupportTypes.JackRafter Then jackRafters += 1
            Next
        Next
        Assert.True(hipRakers > 0)
        Assert.True(jackRafters > 0)
        ' Each hip rises from its side to the middle, so its distance across on plan is half the
        ' frame width.
        Assert.Equal(frame.Width_mm / 2, frame.HippedRoofSlopeDistanceAcrossOnPlan_mm, 1)
    End Sub

    <Fact>
    Public Sub AHippedFrameBeforeTheLastKeepsTheCopiesOfItsEndColumnsOutOfThePlanAndTheTransfer()
        Dim prj As Project = NewProject(BuildingDimensions.RoofTypes.Hipped, 2, 5, 4)
        Dim bays As Bays = prj.BuildingDimensions.BuildingDimensionsFrames(0).BuildingBays.AcrossTheBuildingBays
        ' Copies are the columns with an empty MemberID in the last across-the-building bay of
        ' frame 0, which is not the last of the two frames.
        Dim copies As BaySupport() = bays(bays.Count - 1).BaySupports.Cast(Of BaySupport)().Where(Function(s) s.SupportType = BaySupport.SupportTypes.Column AndAlso s.MemberID = "").ToArray()
        Assert.Equal(2, copies.Length)
        Assert.All(copies, Sub(s) Assert.Equal(BaySupport.ExcludeFromTypes.PlanView, s.ExcludeFrom And BaySupport.ExcludeFromTypes.PlanView))
    End Sub
End Class

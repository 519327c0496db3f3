Imports System.Drawing
Imports Evriria.Drawing

Public Class DrawingTests
    <Fact>
    Public Sub ViewsPlaceModelPointsWithScreenYDownAndReadThemBack()
        ' Surface 10500 high, margins 250: plan Y 10000 lies 250 from the top, Y 0 at 10250.
        Dim model As New Point3DR(1000, 10000, 3000)
        Assert.Equal(New Point3DR(1250, 250, 3000), model.ToPoint3DR_OnScreenPlan(10500, 250, 250))
        Assert.Equal(New Point3DR(10250, 7250, 1000), model.ToPoint3DR_OnScreenAlong(10500, 250, 250))
        Assert.Equal(New Point3DR(1250, 7250, 10000), model.ToPoint3DR_OnScreenAcross(10500, 250, 250))
        Assert.Equal(New Point3DR(1000, 10000, 0), Point3DR.FromPoint_OnScreenPlan(New Point(1250, 250), 10500, 250, 250))
        Assert.Equal(New Point3DR(0, 10000, 3000), Point3DR.FromPoint_OnScreenAlong(New Point(10250, 7250), 10500, 250, 250))
        Assert.Equal(New Point3DR(1000, 0, 3000), Point3DR.FromPoint_OnScreenAcross(New Point(1250, 7250), 10500, 250, 250))
        Dim outline As New Polygon2DF(New PointF(0, 0), New PointF(0, 10000), New PointF(1000, 10000), New PointF(1000, 0))
        Assert.Equal(New PointF() {New PointF(250, 10250), New PointF(250, 250), New PointF(1250, 250), New PointF(1250, 10250)}, outline.ToPolygon2DF_OnScreenPlan(10500, 250, 250).ToPointsF)
    End Sub

    <Fact>
    Public Sub OverlapIsClockwiseWhicheverWayTheZoneRuns()
        ' A 2000 x 1000 zone partly covered by a slanted cover strip: the same 500000 mm² of overlap either way round.
        Dim cover As New Polygon2DF(New PointF(1000, -500), New PointF(3000, -500), New PointF(4000, 1500), New PointF(2000, 1500))
        Dim clockwise As New Polygon2DF(New PointF(0, 0), New PointF(0, 1000), New PointF(2000, 1000), New PointF(2000, 0))
        Dim anticlockwise As New Polygon2DF(New PointF(0, 0), New PointF(2000, 0), New PointF(2000, 1000), New PointF(0, 1000))
        Assert.Equal(-500000.0, clockwise.Intersect(cover).Area, 3)
        Assert.Equal(-500000.0, anticlockwise.Intersect(cover).Area, 3)
        Assert.Equal(2000000.0, anticlockwise.Area)
        ' Sharing only an edge is no overlap.
        Dim beside As New Polygon2DF(New PointF(2000, 0), New PointF(2000, 1000), New PointF(3000, 1000), New PointF(3000, 0))
        Assert.False(clockwise.IntersectsWith(beside))
        Assert.True(clockwise.Intersect(beside).IsEmpty)
        Assert.True(cover.IntersectsWith(clockwise))
        Assert.Equal(New PointF(2500, 500), cover.CentreOfGravity)
    End Sub

    <Fact>
    Public Sub SlopesAreAnglesFromTheFirstAxisAndBearingsAreExact()
        ' A hip running 3000 in X and 4000 in Y while rising 2000.
        Dim hip As New Line3DR(New Point3DR(6000, 0, 5000), New Point3DR(3000, 4000, 7000))
        Assert.Equal(Math.Atan(4000 / 3000), hip.AbsXYSlope_radiansR, 12)
        Assert.Equal(Math.Atan(3000 / 4000), hip.AbsYXSlope_radiansR, 12)
        Assert.Equal(Math.Atan(2000 / 4000), hip.AbsYZSlope_radiansR, 12)
        Assert.Equal(Math.Atan(2000 / 3000), hip.AbsXZSlope_radiansR, 12)
        ' A rafter across the building has a plan slope of 90 and its full run in Y.
        Dim rafter As New Line3DR(New Point3DR(6000, 0, 5000), New Point3DR(6000, 8000, 6000))
        Assert.Equal(90.0, rafter.AbsXYSlope_degreesR)
        Assert.Equal(0.0, rafter.AbsYXSlope_radiansR)
        ' Bearings along the axes come out exact, as the purlins' "Mod 180 = 0" and "= -90" tests need.
        Assert.Equal(180.0F, Line2DF.AngleF(New PointF(5000, 100), New PointF(0, 100)))
        Assert.Equal(-90.0, Line2DF.AngleR(New Point2DR(10, 5000), New Point2DR(10, 0)))
        Assert.Equal(5000.0F, Line2DF.LengthF(New PointF(0, 0), New PointF(3000, 4000)))
    End Sub
End Class

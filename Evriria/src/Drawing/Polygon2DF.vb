Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Drawing

    ''' <summary>
    ''' A closed outline of Single points, the last joined back to the first. Area is signed by
    ''' the shoelace rule: positive when the points run anticlockwise with Y up, negative when
    ''' clockwise. Intersect returns its outline clockwise, so the Area of an overlap is never
    ''' positive.
    ''' </summary>
    Public Class Polygon2DF

        Private _points As PointF()

        Public Sub New()
            _points = New PointF() {}
        End Sub

        Public Sub New(ByVal ParamArray points() As PointF)
            _points = points
        End Sub

        ''' <summary>The outline's points, in order; the member that XML serialization writes and reads.</summary>
        Public Property Points() As PointF()
            Get
                Return _points
            End Get
            Set(ByVal value As PointF())
                _points = value
            End Set
        End Property

        Public Function ToPointsF() As PointF()
            Return _points
        End Function

        Public Function ToGraphicsPath() As GraphicsPath
            Dim path As New GraphicsPath
            path.AddPolygon(_points)
            Return path
        End Function

        ''' <summary>Each point (x, y) goes to (x + l, h - b - y), as Point3DR.ToPoint3DR_OnScreenPlan.</summary>
        Public Function ToPolygon2DF_OnScreenPlan(ByVal viewHeight As Single, ByVal leftMargin As Single, ByVal bottomMargin As Single) As Polygon2DF
            Dim screenPoints(_points.Length - 1) As PointF
            For i As Integer = 0 To _points.Length - 1
                screenPoints(i) = New PointF(_points(i).X + leftMargin, viewHeight - bottomMargin - _points(i).Y)
            Next
            Return New Polygon2DF(screenPoints)
        End Function

        Public ReadOnly Property Area() As Double
            Get
                Return SignedArea(_points)
            End Get
        End Property

        ''' <summary>True when the outline encloses no area.</summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return _points.Length < 3 OrElse Area = 0
            End Get
        End Property

        ''' <summary>The centroid of the enclosed area; the mean of the points when there is none.</summary>
        Public ReadOnly Property CentreOfGravity() As PointF
            Get
                Dim twiceArea, sumX, sumY As Double
                For i As Integer = 0 To _points.Length - 1
                    Dim p As PointF = _points(i)
                    Dim q As PointF = _points((i + 1) Mod _points.Length)
                    Dim cross As Double = CDbl(p.X) * q.Y - CDbl(q.X) * p.Y
                    twiceArea += cross
                    sumX += (CDbl(p.X) + q.X) * cross
                    sumY += (CDbl(p.Y) + q.Y) * cross
                Next
                If twiceArea = 0 Then
                    sumX = 0
                    sumY = 0
                    For Each p As PointF In _points
                        sumX += p.X
                        sumY += p.Y
                    Next
                    Return New PointF(CSng(sumX / _points.Length), CSng(sumY / _points.Length))
                End If
                Return New PointF(CSng(sumX / (3 * twiceArea)), CSng(sumY / (3 * twiceArea)))
            End Get
        End Property

        ''' <summary>True when the two outlines overlap over some area; touching edges do not count.</summary>
        Public Function IntersectsWith(ByVal polygon As Polygon2DF) As Boolean
            Return Not Intersect(polygon).IsEmpty
        End Function

        ''' <summary>
        ''' The overlap of the two outlines, clockwise (an empty polygon when they do not overlap).
        ''' One of them must be convex: the other is clipped by each of its edges in turn.
        ''' </summary>
        Public Function Intersect(ByVal polygon As Polygon2DF) As Polygon2DF
            Dim subject As PointF() = _points
            Dim clip As PointF() = polygon.ToPointsF
            If Not IsConvex(clip) AndAlso IsConvex(subject) Then
                subject = clip
                clip = _points
            End If
            Dim clipSide As Integer = Math.Sign(SignedArea(clip))
            If subject.Length < 3 OrElse clipSide = 0 Then Return New Polygon2DF

            Dim output As New List(Of PointF)(subject)
            For i As Integer = 0 To clip.Length - 1
                If output.Count = 0 Then Exit For
                Dim a As PointF = clip(i)
                Dim b As PointF = clip((i + 1) Mod clip.Length)
                Dim input As List(Of PointF) = output
                output = New List(Of PointF)
                Dim previous As PointF = input(input.Count - 1)
                For Each current As PointF In input
                    Dim currentSide As Double = Side(a, b, current) * clipSide
                    Dim previousSide As Double = Side(a, b, previous) * clipSide
                    If (currentSide > 0 AndAlso previousSide < 0) OrElse (currentSide < 0 AndAlso previousSide > 0) Then
                        Dim t As Double = previousSide / (previousSide - currentSide)
                        output.Add(New PointF(CSng(previous.X + t * (current.X - previous.X)), CSng(previous.Y + t * (current.Y - previous.Y))))
                    End If
                    If currentSide >= 0 Then output.Add(current)
                    previous = current
                Next
            Next

            If SignedArea(output.ToArray) > 0 Then output.Reverse()
            Return New Polygon2DF(output.ToArray)
        End Function

        Private Shared Function SignedArea(ByVal points As PointF()) As Double
            Dim twiceArea As Double
            For i As Integer = 0 To points.Length - 1
                Dim p As PointF = points(i)
                Dim q As PointF = points((i + 1) Mod points.Length)
                twiceArea += CDbl(p.X) * q.Y - CDbl(q.X) * p.Y
            Next
            Return twiceArea / 2
        End Function

        ''' <summary>Positive when p lies to the left of the line from a to b (Y up).</summary>
        Private Shared Function Side(ByVal a As PointF, ByVal b As PointF, ByVal p As PointF) As Double
            Return (CDbl(b.X) - a.X) * (CDbl(p.Y) - a.Y) - (CDbl(b.Y) - a.Y) * (CDbl(p.X) - a.X)
        End Function

        Private Shared Function IsConvex(ByVal points As PointF()) As Boolean
            Dim turns As Integer
            For i As Integer = 0 To points.Length - 1
                Dim turn As Integer = Math.Sign(Side(points(i), points((i + 1) Mod points.Length), points((i + 2) Mod points.Length)))
                If turn * turns < 0 Then Return False
                If turn <> 0 Then turns = turn
            Next
            Return True
        End Function

    End Class

End Namespace

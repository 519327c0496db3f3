Imports System.Drawing

Namespace Drawing

    ''' <summary>
    ''' Measures between two points. Angles are in degrees from +X towards +Y, in (-180, 180],
    ''' the direction in which Matrix.Rotate turns, so a line from a to b can be drawn along X
    ''' and rotated by AngleF(a, b) about a.
    ''' </summary>
    Public NotInheritable Class Line2DF

        Private Sub New()
        End Sub

        Public Shared Function AngleF(ByVal startPoint As PointF, ByVal endPoint As PointF) As Single
            Return CSng(Math.Atan2(endPoint.Y - startPoint.Y, endPoint.X - startPoint.X) * 180 / Math.PI)
        End Function

        Public Shared Function AngleR(ByVal startPoint As Point2DR, ByVal endPoint As Point2DR) As Double
            Return Math.Atan2(endPoint.Y - startPoint.Y, endPoint.X - startPoint.X) * 180 / Math.PI
        End Function

        Public Shared Function LengthF(ByVal startPoint As PointF, ByVal endPoint As PointF) As Single
            Return CSng(Math.Sqrt((endPoint.X - startPoint.X) ^ 2 + (endPoint.Y - startPoint.Y) ^ 2))
        End Function

    End Class

End Namespace

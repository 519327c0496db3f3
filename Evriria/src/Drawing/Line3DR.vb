Namespace Drawing

    ''' <summary>
    ''' A straight member line in model space between two points. Each Abs..Slope is the
    ''' unsigned angle of the line against the first named axis, rising towards the second:
    ''' AbsABSlope = atan(|dB| / |dA|), from 0 (the line runs along A) to pi/2 (no run in A).
    ''' So AbsXYSlope is the plan angle from X, AbsYXSlope the plan angle from Y, and AbsYZSlope
    ''' and AbsXZSlope are the pitches over runs in Y and in X.
    ''' </summary>
    Public Class Line3DR

        Private ReadOnly _startPoint As Point3DR
        Private ReadOnly _endPoint As Point3DR

        Public Sub New(ByVal startPoint As Point3DR, ByVal endPoint As Point3DR)
            _startPoint = startPoint
            _endPoint = endPoint
        End Sub

        Public ReadOnly Property StartPoint() As Point3DR
            Get
                Return _startPoint
            End Get
        End Property

        Public ReadOnly Property EndPoint() As Point3DR
            Get
                Return _endPoint
            End Get
        End Property

        Private Shared Function AbsSlope_radians(ByVal run As Double, ByVal rise As Double) As Double
            Return Math.Atan2(Math.Abs(rise), Math.Abs(run))
        End Function

        Public Function AbsXYSlope_radiansR() As Double
            Return AbsSlope_radians(_endPoint.X - _startPoint.X, _endPoint.Y - _startPoint.Y)
        End Function

        Public Function AbsYXSlope_radiansR() As Double
            Return AbsSlope_radians(_endPoint.Y - _startPoint.Y, _endPoint.X - _startPoint.X)
        End Function

        Public Function AbsYZSlope_radiansR() As Double
            Return AbsSlope_radians(_endPoint.Y - _startPoint.Y, _endPoint.Z - _startPoint.Z)
        End Function

        Public Function AbsXZSlope_radiansR() As Double
            Return AbsSlope_radians(_endPoint.X - _startPoint.X, _endPoint.Z - _startPoint.Z)
        End Function

        ''' <summary>AbsXYSlope_radiansR in degrees: 0 for a line along X, 90 for one along Y.</summary>
        Public Function AbsXYSlope_degreesR() As Double
            Return AbsXYSlope_radiansR() * 180 / Math.PI
        End Function

    End Class

End Namespace

Imports System.Drawing

Namespace Drawing

    ''' <summary>
    ''' A point in model space, in millimetres, held as Doubles: X along the building, Y across
    ''' it, Z up. A structure, so a declared point is (0, 0, 0) and can be filled in field by field.
    ''' </summary>
    ''' <remarks>
    ''' The on-screen conversions place a model view on a design surface whose Y grows downward:
    ''' the surface height h, the left margin l and the bottom margin b put the model origin l
    ''' from the left and b up from the bottom. Plan shows (X, Y), the along view (Y, Z) and the
    ''' across view (X, Z); the coordinate the view looks along becomes the screen point's Z.
    ''' </remarks>
    Public Structure Point3DR

        Private _x As Double
        Private _y As Double
        Private _z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            _x = x
            _y = y
            _z = z
        End Sub

        Public Property X() As Double
            Get
                Return _x
            End Get
            Set(ByVal value As Double)
                _x = value
            End Set
        End Property

        Public Property Y() As Double
            Get
                Return _y
            End Get
            Set(ByVal value As Double)
                _y = value
            End Set
        End Property

        Public Property Z() As Double
            Get
                Return _z
            End Get
            Set(ByVal value As Double)
                _z = value
            End Set
        End Property

        ''' <summary>X and Y as a Single point; Z is dropped.</summary>
        Public Function ToPointF() As PointF
            Return New PointF(CSng(_x), CSng(_y))
        End Function

        ''' <summary>X and Y; Z is dropped.</summary>
        Public Function ToPoint2DR() As Point2DR
            Return New Point2DR(_x, _y)
        End Function

        ''' <summary>
        ''' Plan: screen X = X + l, screen Y = h - b - Y, Z kept. For example, with h 10500, l 250
        ''' and b 250, model (1000, 0, 0) goes to (1250, 10250, 0).
        ''' </summary>
        Public Function ToPoint3DR_OnScreenPlan(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(_x + leftMargin, viewHeight - bottomMargin - _y, _z)
        End Function

        ''' <summary>Along view, looking along X: screen X = Y + l, screen Y = h - b - Z, X kept as Z.</summary>
        Public Function ToPoint3DR_OnScreenAlong(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(_y + leftMargin, viewHeight - bottomMargin - _z, _x)
        End Function

        ''' <summary>Across view, looking along Y: screen X = X + l, screen Y = h - b - Z, Y kept as Z.</summary>
        Public Function ToPoint3DR_OnScreenAcross(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(_x + leftMargin, viewHeight - bottomMargin - _z, _y)
        End Function

        ''' <summary>Reverse of ToPoint3DR_OnScreenPlan for a surface point; Z is 0.</summary>
        Public Shared Function FromPoint_OnScreenPlan(ByVal screenPoint As Point, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(screenPoint.X - leftMargin, viewHeight - bottomMargin - screenPoint.Y, 0)
        End Function

        ''' <summary>Reverse of ToPoint3DR_OnScreenAlong for a surface point: gives Y and Z; X is 0.</summary>
        Public Shared Function FromPoint_OnScreenAlong(ByVal screenPoint As Point, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(0, screenPoint.X - leftMargin, viewHeight - bottomMargin - screenPoint.Y)
        End Function

        ''' <summary>Reverse of ToPoint3DR_OnScreenAcross for a surface point: gives X and Z; Y is 0.</summary>
        Public Shared Function FromPoint_OnScreenAcross(ByVal screenPoint As Point, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal bottomMargin As Double) As Point3DR
            Return New Point3DR(screenPoint.X - leftMargin, 0, viewHeight - bottomMargin - screenPoint.Y)
        End Function

    End Structure

End Namespace

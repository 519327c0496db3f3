Namespace Drawing

    ''' <summary>A plan point held as Doubles.</summary>
    Public Structure Point2DR

        ''' <summary>
        ''' Both coordinates start at 0, as in any structure, so a declared Point2DR is (0, 0) until
        ''' it is set.
        ''' </summary>
        Private _x As Double
        Private _y As Double

        ''' <summary>
        ''' Point3DR.ToPoint2DR fills these from a model point's X and Y, dropping Z, and
        ''' Line2DF.AngleR reads them back.
        ''' </summary>
        Public Sub New(ByVal x As Double, ByVal y As Double)
            _x = x
            _y = y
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

    End Structure

End Namespace

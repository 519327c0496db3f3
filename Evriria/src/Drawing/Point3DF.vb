Namespace Drawing

    ''' <summary>A point in model space, in millimetres, held as Singles (X along, Y across, Z up).</summary>
    Public Structure Point3DF

        ''' <summary>
        ''' A Single holds every whole millimetre exactly only up to 16,777,216 (2 to the 24th).
        ''' Past that, neighbouring values lie more than 1 mm apart.
        ''' </summary>
        Private _x As Single
        Private _y As Single
        Private _z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            _x = x
            _y = y
            _z = z
        End Sub

        Public Property X() As Single
            Get
                Return _x
            End Get
            Set(ByVal value As Single)
                _x = value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return _y
            End Get
            Set(ByVal value As Single)
                _y = value
            End Set
        End Property

        Public Property Z() As Single
            Get
                Return _z
            End Get
            Set(ByVal value As Single)
                _z = value
            End Set
        End Property

        ''' <summary>
        ''' Each Single widens to Double without change and keeps its binary value. So 0.1F becomes
        ''' about 0.100000001490116, not 0.1, and decimal fractions carry that error into Point3DR.
        ''' </summary>
        Public Function ToPoint3DR() As Point3DR
            Return New Point3DR(_x, _y, _z)
        End Function

    End Structure

End Namespace

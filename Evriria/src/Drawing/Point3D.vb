Namespace Drawing

    ''' <summary>A point in model space in whole millimetres (X along, Y across, Z up).</summary>
    Public Structure Point3D

        ''' <summary>
        ''' Whole millimetres with no range check; a declared Point3D is (0, 0, 0) until its fields
        ''' are set.
        ''' </summary>
        Private _x As Integer
        Private _y As Integer
        Private _z As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer)
            _x = x
            _y = y
            _z = z
        End Sub

        Public Property X() As Integer
            Get
                Return _x
            End Get
            Set(ByVal value As Integer)
                _x = value
            End Set
        End Property

        Public Property Y() As Integer
            Get
                Return _y
            End Get
            Set(ByVal value As Integer)
                _y = value
            End Set
        End Property

        Public Property Z() As Integer
            Get
                Return _z
            End Get
            Set(ByVal value As Integer)
                _z = value
            End Set
        End Property

        ''' <summary>
        ''' Every Integer widens to Double exactly, so nothing is rounded: (1200, -300, 2400)
        ''' becomes (1200.0, -300.0, 2400.0). The result can then be used by Line3DR and by the
        ''' on-screen conversions of Point3DR.
        ''' </summary>
        Public Function ToPoint3DR() As Point3DR
            Return New Point3DR(_x, _y, _z)
        End Function

    End Structure

End Namespace

Imports System
Imports System.ComponentModel
Imports System.Drawing
''' <summary>
''' Holds the inputs for one internal pressure coefficient case and derives the internal loads
''' from them: the dynamic pressure q, the size effect factor Ca, the dimension a, and one Cpi
''' value each for pressure and for suction. The two load properties are worked out again on
''' every read as q × Ca × Cpi, so they always follow the current field values.
''' InternalAppliedLoads turns both loads into one display string. Every value is set from
''' outside, and Calculate does no work, so no call order is needed.
''' </summary>
Public Class InternalPressureCoefficientValue
    Private _parent As Object = Nothing
    Private _worstCase_DynamicPressure_q As Double = Nothing
    ''' <summary>
    ''' Kept as Single, while the other inputs are Double; it is stored and shown but takes no
    ''' part in the load products below.
    ''' </summary>
    Private _calculatedDiagonalDimension_a_m As Single = Nothing
    Private _worstCase_SizeEffectFactor_Ca As Double = Nothing
    Private _internalCoefficientFactor_Cpi_Pressure As Double = Nothing
    Private _internalCoefficientFactor_Cpi_Suction As Double = Nothing

#Region "Public Methods, Properties, Fields"
    ''' <summary>
    ''' XmlIgnore leaves this back-reference out of XML output, so after deserialising the owner
    ''' has to set it again.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Property WorstCase_DynamicPressure_q() As Double
        Get
            WorstCase_DynamicPressure_q = _worstCase_DynamicPressure_q
        End Get
        Set(ByVal Value As Double)
            _worstCase_DynamicPressure_q = Value
        End Set
    End Property
    Public Property CalculatedDiagonalDimension_a_m() As Single
        Get
            CalculatedDiagonalDimension_a_m = _calculatedDiagonalDimension_a_m
        End Get
        Set(ByVal Value As Single)
            _calculatedDiagonalDimension_a_m = Value
        End Set
    End Property
    Public Property WorstCase_SizeEffectFactor_Ca() As Double
        Get
            WorstCase_SizeEffectFactor_Ca = _worstCase_SizeEffectFactor_Ca
        End Get
        Set(ByVal Value As Double)
            _worstCase_SizeEffectFactor_Ca = Value
        End Set
    End Property
    Public Property InternalCoefficientFactor_Cpi_Pressure() As Double
        Get
            InternalCoefficientFactor_Cpi_Pressure = _internalCoefficientFactor_Cpi_Pressure
        End Get
        Set(ByVal Value As Double)
            _internalCoefficientFactor_Cpi_Pressure = Value
        End Set
    End Property
    Public Property InternalCoefficientFactor_Cpi_Suction() As Double
        Get
            InternalCoefficientFactor_Cpi_Suction = _internalCoefficientFactor_Cpi_Suction
        End Get
        Set(ByVal Value As Double)
            _internalCoefficientFactor_Cpi_Suction = Value
        End Set
    End Property
    Public ReadOnly Property InternalAppliedLoad_Pressure() As Double
        Get
            ' For example, q = 0.8, Ca = 0.9 and Cpi = +0.2 give 0.8 × 0.9 × 0.2 = 0.144.
            InternalAppliedLoad_Pressure = _worstCase_DynamicPressure_q * _worstCase_SizeEffectFactor_Ca * _internalCoefficientFactor_Cpi_Pressure
        End Get
    End Property
    Public ReadOnly Property InternalAppliedLoad_Suction() As Double
        Get
            InternalAppliedLoad_Suction = _worstCase_DynamicPressure_q * _worstCase_SizeEffectFactor_Ca * _internalCoefficientFactor_Cpi_Suction
        End Get
    End Property
    Public ReadOnly Property InternalAppliedLoads() As String
        Get
            Dim str As String = ""
            ' The third format section "#" prints nothing for zero, so a zero Cpi gives an
            ' empty string and that load is left out of the text.
            Dim s As String = Format(_internalCoefficientFactor_Cpi_Pressure, "+0.000;-0.000;#")
            If s.Trim <> "" Then
                str = Format(InternalAppliedLoad_Pressure, "+0.000;-0.000")
            End If
            s = Format(_internalCoefficientFactor_Cpi_Suction, "+0.000;-0.000;#")
            If s.Trim <> "" Then
                If str.Trim <> "" Then str += ", "
                ' Suction is shown with its sign reversed: with q × Ca = 0.72 and a suction
                ' Cpi of -0.3, the load -0.216 is printed as +0.216, and together with the
                ' pressure above the result is "+0.144, +0.216 kN/m²".
                str += Format(ReverseSign(InternalAppliedLoad_Suction), "+0.000;-0.000")
            End If

            ' The unit is added only when at least one part was printed, so two zero
            ' coefficients give an empty string.
            If str.Trim <> "" Then str += " kN/m²"

            InternalAppliedLoads = str
        End Get
    End Property


    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Sub Calculate()
        ' Do nothing
    End Sub

#End Region

#Region "Private methods"
    ''' <summary>
    ''' Subtracting from zero flips the sign, so -0.216 becomes 0.216; it is used only for the
    ''' suction text.
    ''' </summary>
    Private Function ReverseSign(ByVal value As Double) As Double
        Return (0 - value)
    End Function

#End Region
End Class

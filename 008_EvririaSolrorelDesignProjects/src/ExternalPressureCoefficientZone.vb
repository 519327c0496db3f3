Imports System.Xml.Serialization

''' <summary>
''' One roof zone of a face, as ExternalPressureCoefficientZones.Calculate fills it from the
''' pressure coefficient control. Pressure and suction coefficients are kept as calculated and as
''' overridden values; ExternalCoefficientFactor_Cpe_Pressure and _Suction route to one or the
''' other by the OverrideCalculatedResults flag of the owning ExternalPressureCoefficients, in the
''' way DynamicPressureWindDirection routes q and Ca. Suction is held as a positive magnitude. The
''' applied loads are q × Ca × Cpe for the face's worst-case q and Ca.
''' </summary>
Public Class ExternalPressureCoefficientZone

    Private _zoneDimensions As ZoneDimensions = New ZoneDimensions

#Region "Zone"
    <XmlIgnore()> Public Property Parent As Object = Nothing
    ''' <summary>
    ''' Set for every zone before a recalculation and cleared for each zone the control still
    ''' produces; zones left set are removed.
    ''' </summary>
    <XmlIgnore()> Public Property PurgeZone As Boolean = False
    Public Property ZoneIndex As Integer
    Public Property ZoneString As String = ""
    Public Property ZoneString_Original As String = ""
    Public Property ZoneDimensions() As ZoneDimensions
        Get
            Return _zoneDimensions
        End Get
        Set(ByVal value As ZoneDimensions)
            _zoneDimensions = value
        End Set
    End Property
    Public ReadOnly Property ZoneDimensionsString() As String
        Get
            If _zoneDimensions Is Nothing Then Return ""
            Return _zoneDimensions.DimensionString
        End Get
    End Property
    Public Property Theta_degrees As Single
    Public Property Dim_L As Single
    Public Property Dim_W As Single
    Public Property Dim_H As Single
    Public Property Dim_gap As Single
    Public Property Roof_Pitch As Single
    Public Property RoofPitch_Original_NormalWindward As Single
    Public Property RoofPitch_Original_NormalLeeward As Single
    Public Property RoofPitch_Original_ReversedWindward As Single
    Public Property RoofPitch_Original_ReversedLeeward As Single
    Public Property WorstCase_DynamicPressure_q As Double
    Public Property WorstCase_SizeEffectFactor_Ca As Double
#End Region

#Region "Coefficients"
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Calculated As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Calculated As Double
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Overriden As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Overriden As Double
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Original_NormalWindward As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Original_NormalWindward As Double
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Original_NormalLeeward As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Original_NormalLeeward As Double
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedWindward As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Original_ReversedWindward As Double
    Public Property ExternalCoefficientFactor_Cpe_Pressure_Original_ReversedLeeward As Double
    Public Property ExternalCoefficientFactor_Cpe_Suction_Original_ReversedLeeward As Double

    ''' <summary>
    ''' The override flag, reached through zones, face, faces, frame and frames; False while the
    ''' zone is not in that chain.
    ''' </summary>
    Private ReadOnly Property OverrideCalculatedResults() As Boolean
        Get
            Dim owner As Object = Parent
            For level As Integer = 1 To 4
                If owner Is Nothing Then Return False
                owner = CallByName(owner, "Parent", CallType.Get)
            Next
            Dim frames As ExternalPressureCoefficientFrames = TryCast(owner, ExternalPressureCoefficientFrames)
            If frames Is Nothing OrElse frames.Parent Is Nothing Then Return False
            Return frames.OverrideCalculatedResults
        End Get
    End Property

    <XmlIgnore()> Public Property ExternalCoefficientFactor_Cpe_Pressure() As Double
        Get
            If OverrideCalculatedResults Then Return ExternalCoefficientFactor_Cpe_Pressure_Overriden
            Return ExternalCoefficientFactor_Cpe_Pressure_Calculated
        End Get
        Set(ByVal value As Double)
            If OverrideCalculatedResults Then
                ExternalCoefficientFactor_Cpe_Pressure_Overriden = value
            Else
                ExternalCoefficientFactor_Cpe_Pressure_Calculated = value
            End If
        End Set
    End Property
    <XmlIgnore()> Public Property ExternalCoefficientFactor_Cpe_Suction() As Double
        Get
            If OverrideCalculatedResults Then Return ExternalCoefficientFactor_Cpe_Suction_Overriden
            Return ExternalCoefficientFactor_Cpe_Suction_Calculated
        End Get
        Set(ByVal value As Double)
            If OverrideCalculatedResults Then
                ExternalCoefficientFactor_Cpe_Suction_Overriden = value
            Else
                ExternalCoefficientFactor_Cpe_Suction_Calculated = value
            End If
        End Set
    End Property
#End Region

#Region "Applied loads"
    ''' <summary>
    ''' For example q 0.9, Ca 0.85 and Cpe 0.2 give 0.153 kN/m².
    ''' </summary>
    Public ReadOnly Property ExternalAppliedLoad_Pressure() As Double
        Get
            Return WorstCase_DynamicPressure_q * WorstCase_SizeEffectFactor_Ca * ExternalCoefficientFactor_Cpe_Pressure
        End Get
    End Property
    Public ReadOnly Property ExternalAppliedLoad_Suction() As Double
        Get
            Return WorstCase_DynamicPressure_q * WorstCase_SizeEffectFactor_Ca * ExternalCoefficientFactor_Cpe_Suction
        End Get
    End Property
    ''' <summary>
    ''' Both loads as text, a zero coefficient left out and suction shown as a negative pressure:
    ''' "+0.153, -0.918 kN/m²".
    ''' </summary>
    Public ReadOnly Property ExternalAppliedLoads() As String
        Get
            Dim str As String = ""
            If Format(ExternalCoefficientFactor_Cpe_Pressure, "+0.000;-0.000;#").Trim <> "" Then
                str = Format(ExternalAppliedLoad_Pressure, "+0.000;-0.000")
            End If
            If Format(ExternalCoefficientFactor_Cpe_Suction, "+0.000;-0.000;#").Trim <> "" Then
                If str <> "" Then str += ", "
                str += Format(-ExternalAppliedLoad_Suction, "+0.000;-0.000")
            End If
            If str <> "" Then str += " kN/m²"
            Return str
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

End Class

Imports System
Imports System.Xml.Serialization
''' <summary>
''' Describes one wind load zone on a roof face: its index and label, its geometry, calculated
''' angle and dimensions, text for the external and internal loads, and the overall pressure and
''' suction values. Every value is set from outside, and Calculate does no work.
''' OverallAppliedWindLoads reads the two overall values and the zone areas held in
''' ZoneDimensions, and multiplies each value by the area where the zone overlaps a purlin span.
''' </summary>
Public Class OverallAppliedWindLoadZone
    Private _parent As Object = Nothing
    Private _zoneIndex As Integer
    Private _zoneString As String = ""
    ''' <summary>
    ''' Created in the constructor; ZoneDimensionsString reads it without a check, so setting it
    ''' to Nothing makes that property throw.
    ''' </summary>
    Private _zoneDimensions As ZoneDimensions = Nothing

    ' Calculated fields
    Private _theta_degrees As Single = Nothing
    ''' <summary>
    ''' Single fields set to Nothing start at 0.
    ''' </summary>
    Private _dim_L As Single = Nothing
    Private _dim_W As Single = Nothing
    Private _dim_H As Single = Nothing
    Private _dim_gap As Single = Nothing

    ''' <summary>
    ''' These hold display text as given, separate from the numeric pressure and suction values.
    ''' </summary>
    Private _externalAppliedLoads As String = ""
    Private _internalAppliedLoads As String = ""

    Private _overallAppliedLoad_Pressure As Double = Nothing
    Private _overallAppliedLoad_Suction As Double = Nothing

#Region "Public Methods, Properties, Fields"
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Property ZoneIndex() As Integer
        Get
            ZoneIndex = _zoneIndex
        End Get
        Set(ByVal Value As Integer)
            _zoneIndex = Value
        End Set
    End Property
    Public Property ZoneString() As String
        Get
            ZoneString = _zoneString
        End Get
        Set(ByVal Value As String)
            _zoneString = Value
        End Set
    End Property


    Public Property ZoneDimensions() As ZoneDimensions
        Get
            ZoneDimensions = _zoneDimensions
        End Get
        Set(ByVal Value As ZoneDimensions)
            _zoneDimensions = Value
        End Set
    End Property

    Public ReadOnly Property ZoneDimensionsString() As String
        Get
            Return _zoneDimensions.DimensionString
        End Get
    End Property

    '       Calculated
    Public Property Theta_degrees() As Single
        Get
            Theta_degrees = _theta_degrees
        End Get
        Set(ByVal Value As Single)
            _theta_degrees = Value
        End Set
    End Property
    Public Property Dim_L() As Single
        Get
            Dim_L = _dim_L
        End Get
        Set(ByVal Value As Single)
            _dim_L = Value
        End Set
    End Property
    Public Property Dim_W() As Single
        Get
            Dim_W = _dim_W
        End Get
        Set(ByVal Value As Single)
            _dim_W = Value
        End Set
    End Property
    Public Property Dim_H() As Single
        Get
            Dim_H = _dim_H
        End Get
        Set(ByVal Value As Single)
            _dim_H = Value
        End Set
    End Property
    Public Property Dim_gap() As Single
        Get
            Dim_gap = _dim_gap
        End Get
        Set(ByVal Value As Single)
            _dim_gap = Value
        End Set
    End Property

    Public Property ExternalAppliedLoads() As String
        Get
            ExternalAppliedLoads = _externalAppliedLoads
        End Get
        Set(ByVal Value As String)
            _externalAppliedLoads = Value
        End Set
    End Property
    Public Property InternalAppliedLoads() As String
        Get
            InternalAppliedLoads = _internalAppliedLoads
        End Get
        Set(ByVal Value As String)
            _internalAppliedLoads = Value
        End Set
    End Property
    ''' <summary>
    ''' Taken as kN/m², the unit OverallAppliedLoads prints, which the purlin calculation
    ''' multiplies by m² of overlap to get kN.
    ''' </summary>
    Public Property OverallAppliedLoad_Pressure() As Double
        Get
            OverallAppliedLoad_Pressure = _overallAppliedLoad_Pressure
        End Get
        Set(ByVal Value As Double)
            _overallAppliedLoad_Pressure = Value
        End Set
    End Property
    Public Property OverallAppliedLoad_Suction() As Double
        Get
            OverallAppliedLoad_Suction = _overallAppliedLoad_Suction
        End Get
        Set(ByVal Value As Double)
            _overallAppliedLoad_Suction = Value
        End Set
    End Property

    Public ReadOnly Property OverallAppliedLoads() As String
        Get
            Dim str As String = ""
            ' A zero value gives an empty section and is left out. Pressure 0.6 with suction
            ' -0.8 prints "+0.600, -0.800 kN/m²", and unlike the internal loads text, the
            ' suction keeps its own sign. Both values at zero give an empty string.
            Dim s As String = Format(_overallAppliedLoad_Pressure, "+0.000;-0.000;#")
            If s.Trim <> "" Then
                str = s
            End If
            s = Format(_overallAppliedLoad_Suction, "+0.000;-0.000;#")
            If s.Trim <> "" Then
                If str.Trim <> "" Then str += ", "
                str += s
            End If
            If str.Trim <> "" Then str += " kN/m²"

            OverallAppliedLoads = str
        End Get
    End Property


    Public Sub New()
        MyBase.New()
        ' The constructor creates this, so a new zone always has dimensions for
        ' ZoneDimensionsString and the purlin calculation to read.
        _zoneDimensions = New ZoneDimensions
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Sub Calculate()
    End Sub


#End Region

#Region "Private methods"
    Private Function ReverseSign(ByVal value As Double) As Double
        Return (0 - value)
    End Function

#End Region

End Class

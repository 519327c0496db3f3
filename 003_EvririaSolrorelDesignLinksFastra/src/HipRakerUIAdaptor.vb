Imports System.ComponentModel


''' <summary>
''' Shows one HipRaker read-only, including its derived pitch and plan angles, with the ordering
''' taken from HipRakerUISort through the TypeConverter attribute.
''' </summary>
<TypeConverter(GetType(HipRakerUISort))> _
Public Class HipRakerUIAdaptor
    ''' <summary>
    ''' Every property reads through to this raker, so it must not be Nothing, and the derived
    ''' angles are recalculated from the current coordinates on each read.
    ''' </summary>
    Private _hipRaker As HipRaker

    '* ------------------------------------------------------------------------------
    Public Sub New(ByVal hipRaker As HipRaker)
        _hipRaker = hipRaker
    End Sub

    '* ------------------------------------------------------------------------------
    <DisplayName("Member ID")> _
    Public ReadOnly Property MemberId() As String
        Get
            Return _hipRaker.MemberId
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Section Name")> _
    Public ReadOnly Property SectionName() As String
        Get
            Return _hipRaker.SectionName
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Start Coordinates (mm)")> _
    Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return _hipRaker.StartCoordinates_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("End Coordinates (mm)")> _
    Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return _hipRaker.EndCoordinates_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Pitch (degrees)")> _
    Public ReadOnly Property Pitch_degrees() As Double
        Get
            ' Computed on each read, so a raker with no run in y shows 90 or -90 here, or NaN when
            ' it is also level.
            Return _hipRaker.Pitch_degrees
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Plan Slope (degrees)")> _
    Public ReadOnly Property PlanSlope_degrees() As Double
        Get
            Return _hipRaker.PlanSlope_degrees()
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Plan Angle (degrees)")> _
    Public ReadOnly Property PlanAngle_degrees() As Double
        Get
            ' Unlike the plan slope above, which comes from Line3DR, this is the signed plan
            ' direction from start to end.
            Return _hipRaker.PlanAngle_degrees()
        End Get
    End Property
End Class


'* ----------------------------------------------------------------------------- -----
'* ----------------------------------------------------------------------------- -----
Friend Class HipRakerUISort
    Inherits BaseSorter

    Public Sub New()
        ' The entries are property names of HipRakerUIAdaptor. Only four of its seven properties
        ' are named, in the order identifier, section, start coordinates, end coordinates.
        SortOrder = New String() {"MemberId", "SectionName", "StartCoordinates_mm", "EndCoordinates_mm"}
    End Sub
End Class

Imports System.ComponentModel

''' <summary>
''' Base of the converters that the property grids, data grids and combo boxes use to show bay
''' purlin, load factor and load combination values as captions and to read the captions back.
''' Each derived converter lists its value and caption pairs; a caption converts back to the value
''' it came from, and anything not listed goes to the base TypeConverter.
''' </summary>
Public MustInherit Class CaptionTypeConverter
    Inherits TypeConverter

    Private ReadOnly _values As Object()
    Private ReadOnly _captions As String()

    Protected Sub New(ByVal values As Object(), ByVal captions As String())
        _values = values
        _captions = captions
    End Sub

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        If destinationType Is GetType(String) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim index As Integer = Array.IndexOf(_captions, CStr(value))
            If index >= 0 Then Return _values(index)
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso value IsNot Nothing Then
            For index As Integer = 0 To _values.Length - 1
                If _values(index).Equals(value) Then Return _captions(index)
            Next
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

Public Class SystemTypeConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {BayPurlin.SystemTypes.DoubleSpanSleeved, BayPurlin.SystemTypes.SingleSpanSleeved, BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths, BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths, BayPurlin.SystemTypes.SingleSpanLengths}, _
                   New String() {"Double Span Sleeved", "Single Span Sleeved", "Heavy End Bay Double Span Lengths", "Heavy End Bay Single Span Lengths", "Single Span Lengths"})
    End Sub
End Class

Public Class SpanTypeConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {BayPurlin.SpanTypes.DoubleSpan, BayPurlin.SpanTypes.SingleSpan}, New String() {"Double Span", "Single Span"})
    End Sub
End Class

''' <summary>
''' The purlin grids offer the two on-slope references as "Apex to Eaves" and "Eaves to Apex".
''' </summary>
Public Class DistanceFromConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {BayPurlin.DistanceFromTypes.ApexToEavesOnSlope, BayPurlin.DistanceFromTypes.EavesToApexOnSlope, BayPurlin.DistanceFromTypes.SupportStartOnSlope, _
                                 BayPurlin.DistanceFromTypes.ApexToEavesOnPlan, BayPurlin.DistanceFromTypes.EavesToApexOnPlan, BayPurlin.DistanceFromTypes.SupportStartOnPlan}, _
                   New String() {"Apex to Eaves", "Eaves to Apex", "Support Start", "Apex to Eaves on Plan", "Eaves to Apex on Plan", "Support Start on Plan"})
    End Sub
End Class

Public Class BayPositionConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {BayPurlin.BayPositions.LeftHand, BayPurlin.BayPositions.RightHand}, New String() {"Left Hand Side of Bay", "Right Hand Side of Bay"})
    End Sub
End Class

''' <summary>
''' Restraint counts use the texts of BayPurlin.SelectedNumberOfRestraintsText.
''' </summary>
Public Class SelectedNumberOfRestraintsConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {-1, 0, 1, 2}, New String() {"Contact Solrorel", "No ties required", "Mid span", "Third points"})
    End Sub
End Class

Public Class RafterStayConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {True, False}, New String() {"Yes", "No"})
    End Sub
End Class

''' <summary>
''' A run's span count is shown and entered as its number.
''' </summary>
Public Class NumberOfBaySpansConverter
    Inherits Int32Converter
End Class

''' <summary>
''' Passed, or the failed checks of a section condition joined by commas.
''' </summary>
Public Class SectionConditionsTypeConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {BayPurlin.SectionConditions.Passed}, New String() {"Passed"})
    End Sub

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is BayPurlin.SectionConditions AndAlso CType(value, BayPurlin.SectionConditions) <> BayPurlin.SectionConditions.Passed Then
            Dim failures As New List(Of String)
            Dim condition As BayPurlin.SectionConditions = CType(value, BayPurlin.SectionConditions)
            If (condition And BayPurlin.SectionConditions.DownwardCapacityFailure) <> 0 Then failures.Add("Downward capacity failure")
            If (condition And BayPurlin.SectionConditions.UpwardCapacityFailure) <> 0 Then failures.Add("Upward capacity failure")
            If (condition And BayPurlin.SectionConditions.DownwardDeflectionExceeded) <> 0 Then failures.Add("Downward deflection exceeded")
            If (condition And BayPurlin.SectionConditions.UpwardWindPressureDeflectionExceeded) <> 0 Then failures.Add("Upward wind pressure deflection exceeded")
            If (condition And BayPurlin.SectionConditions.UpwardWindSuctionDeflectionExceeded) <> 0 Then failures.Add("Upward wind suction deflection exceeded")
            If (condition And BayPurlin.SectionConditions.NotPracticalSpan) <> 0 Then failures.Add("Not practical span")
            Return String.Join(", ", failures.ToArray())
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Load combination operators as the "+" and "-" the combination grid lists.
''' </summary>
Public Class OperatorConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {LoadCombinationFactor.Operators.Addition, LoadCombinationFactor.Operators.Subtraction}, New String() {"+", "-"})
    End Sub
End Class

''' <summary>
''' Load types as the load factor grid lists them.
''' </summary>
Public Class AssociatedLoadConverter
    Inherits CaptionTypeConverter
    Public Sub New()
        MyBase.New(New Object() {LoadFactor.AssociatedLoads.Dead, LoadFactor.AssociatedLoads.Service, LoadFactor.AssociatedLoads.Superimposed, LoadFactor.AssociatedLoads.WindPressure, LoadFactor.AssociatedLoads.WindUplift, LoadFactor.AssociatedLoads.SnowDrift}, _
                   New String() {"Dead", "Service", "Superimposed", "Wind Pressure", "Wind Uplift", "Snow Drift"})
    End Sub
End Class

Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml.Serialization

''' <summary>
''' Keeps the ordered list of frames for a building and converts roof type values to and from
''' their display captions. BuildingDimensionsFrames is a CollectionBase list. Its Add stamps
''' each frame with the list as its parent, Resize grows or trims the list to a requested count,
''' and SumOfFrameWidth_mm totals the frame widths. RoofTypeConverter is a TypeConverter that
''' maps each BuildingDimensions.RoofTypes value to a fixed caption and back, so property
''' editors and grids can show and accept readable text. The parent references of the list and
''' its frames are excluded from XML serialization.
''' </summary>
Public Class BuildingDimensionsFrames
    Inherits CollectionBase

    ' ----------------------------------------------------------------- 
    ' Frames Collection Class (SubClass of CollectionBase) 
    ' ----------------------------------------------------------------- 

    ' Parent Reference
    Dim _parent As Object = Nothing

    ' Constructor (No Parent Reference)
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructor (With Parent Reference)
    Public Sub New(ByVal parent As Object)
        Me.New()
        ' Chains to the parameterless constructor first, then records the owner; the owner is
        ' held as Object, so nothing here checks its type.
        _parent = parent
    End Sub

    ' Parent Reference (Readable/Writable - but Hidden) 
    <XmlIgnore()> Public Property Parent() As Object
        Get
            ' Assigning to the property name inside Get is the Visual Basic way of setting the
            ' return value. XmlIgnore stops the serializer from writing this back-reference,
            ' which leads up to the owner rather than down into the data.
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    ' Collection Index Reference (Default/Read Only)
    ' Note you have to make sure you return the correct object types in our Property Accessors. 
    Default Public ReadOnly Property Item(ByVal index As Integer) As BuildingDimensionsFrame
        Get
            ' Casts the stored element back to a frame; an index outside 0 to Count - 1 is
            ' rejected by the underlying list before the cast runs.
            Return CType(List.Item(index), BuildingDimensionsFrame)
        End Get
    End Property

    'Collection function to add a new encapsulated Frames object.
    Public Function Add(ByVal value As BuildingDimensionsFrame) As Integer
        ' The frame is parented to this list before it is stored, so every frame added here
        ' can reach its owner; the returned number is the zero-based position it was stored
        ' at.
        value.Parent = Me
        Return (List.Add(value))
    End Function

    'Collection function to return the index of an encapsulated Frames object.
    Public Function IndexOf(ByVal value As BuildingDimensionsFrame) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Resize(ByVal newCount As Integer)
        ' Equal counts fall through with nothing to do. Shrinking to zero uses Clear;
        ' otherwise items are taken off the end, so the frames kept are always the first
        ' newCount ones.
        If newCount = Count Then
        ElseIf newCount < Count Then
            If newCount = 0 Then
                Clear()
            Else
                ' Walks down from the last position so that earlier indices do not shift: with
                ' Count 5 and newCount 3, i takes 5 then 4, removing indices 4 and 3.
                For i As Integer = Count To newCount + 1 Step -1
                    RemoveAt(i - 1)
                Next
            End If
        Else
            ' Growing appends fresh default frames through Add so each one gets this list as
            ' its parent: with Count 2 and newCount 4, i takes 3 and 4 and two frames are
            ' added.
            For i As Integer = Count + 1 To newCount
                Dim Frame As New BuildingDimensionsFrame
                Add(Frame)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds up Width_mm of every frame in list order in single precision; an empty list gives
    ''' 0. For example, widths of 3000 and 4500 give 7500.
    ''' </summary>
    Public Function SumOfFrameWidth_mm() As Single
        Dim fSum As Single = 0.0
        For Each frm As BuildingDimensionsFrame In Me
            fSum += frm.Width_mm
        Next
        Return fSum
    End Function

End Class

''' <summary>
''' Translates between RoofTypes values and the captions users see. Both directions use the same
''' seven pairs, so a caption produced by ConvertTo converts back to the value it came from.
''' </summary>
Public Class RoofTypeConverter
    Inherits System.ComponentModel.TypeConverter

    Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Strings are accepted as a source in addition to whatever the base converter allows.
        If sourceType Is GetType(System.String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(System.String) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf (value) Is String Then

            ' The incoming text must equal one of these captions as written; for example,
            ' Hipped Roof gives RoofTypes.Hipped.
            Select Case value.ToString
                Case "Flat Roof Curved Eaves"
                    Return BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                Case "Duo Pitched Roof"
                    Return BuildingDimensions.RoofTypes.DuoPitched
                Case "Hipped Roof"
                    Return BuildingDimensions.RoofTypes.Hipped
                Case "Flat Roof Mansard Eaves"
                    Return BuildingDimensions.RoofTypes.FlatWithMansardEaves
                Case "Mono Pitched Roof"
                    Return BuildingDimensions.RoofTypes.MonoPitched
                Case "Flat Roof Parapets"
                    Return BuildingDimensions.RoofTypes.FlatWithParapets
                Case "Flat Roof Sharp Eaves"
                    Return BuildingDimensions.RoofTypes.FlatWithSharpEaves
                Case Else
                    Return MyBase.ConvertFrom(context, culture, value)
            End Select
        Else
            ' Values that are not strings are handed to the base TypeConverter.
            Return MyBase.ConvertFrom(context, culture, value)
        End If

    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        If destinationType Is GetType(System.String) Then
            ' Only a string destination is handled here, and the value is cast to RoofTypes
            ' before matching; for example, RoofTypes.MonoPitched gives Mono Pitched Roof.
            Select Case CType(value, BuildingDimensions.RoofTypes)
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    Return "Flat Roof Curved Eaves"
                Case BuildingDimensions.RoofTypes.DuoPitched
                    Return "Duo Pitched Roof"
                Case BuildingDimensions.RoofTypes.Hipped
                    Return "Hipped Roof"
                Case BuildingDimensions.RoofTypes.FlatWithMansardEaves
                    Return "Flat Roof Mansard Eaves"
                Case BuildingDimensions.RoofTypes.MonoPitched
                    Return "Mono Pitched Roof"
                Case BuildingDimensions.RoofTypes.FlatWithParapets
                    Return "Flat Roof Parapets"
                Case BuildingDimensions.RoofTypes.FlatWithSharpEaves
                    Return "Flat Roof Sharp Eaves"
            End Select

        End If

    End Function
End Class

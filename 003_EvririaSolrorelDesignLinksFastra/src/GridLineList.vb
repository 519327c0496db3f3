Imports System.Xml


''' <summary>
''' A typed CollectionBase of GridLine items, giving the span they cover along the building.
''' </summary>
Public Class GridLineList
    Inherits CollectionBase

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumDistanceAlongBuilding_mm() As Double
        Get
            ' Although the distances are integers, the result is a Double seeded with
            ' Double.MaxValue, which an empty list returns unchanged. For lines at 0, 6000 and
            ' 12000 mm it gives 0.
            Dim distanceAlongBuilding_mm As Double = Double.MaxValue

            For Each gridLine As GridLine In Me
                distanceAlongBuilding_mm = Math.Min(distanceAlongBuilding_mm, gridLine.DistanceAlongBuilding_mm)
            Next

            Return distanceAlongBuilding_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumDistanceAlongBuilding_mm() As Double
        Get
            ' Seeded with Double.MinValue, so the same lines give 12000 and an empty list gives
            ' Double.MinValue.
            Dim distanceAlongBuilding_mm As Double = Double.MinValue

            For Each gridLine As GridLine In Me
                distanceAlongBuilding_mm = Math.Max(distanceAlongBuilding_mm, gridLine.DistanceAlongBuilding_mm)
            Next

            Return distanceAlongBuilding_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Default Public ReadOnly Property GridLine(ByVal index As Integer) As GridLine
        Get
            ' The cast is needed because CollectionBase stores objects. An out-of-range index
            ' throws ArgumentOutOfRangeException.
            Return CType(List(index), GridLine)
        End Get
    End Property


    '* ------------------------------------------------------------------------------
    Public Function Add(ByVal value As GridLine) As Integer
        Return (List.Add(value))
    End Function


    '* ------------------------------------------------------------------------------
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        ' One call per source element; the new line is appended after those already read.
        Dim gridLine As New GridLine()

        gridLine.Import(sourceAttributes, sourceNodes)
        Add(gridLine)
    End Sub

    '* ------------------------------------------------------------------------------
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' Lines are written in list order as sibling elements at the writer's current
            ' position.
            For Each gridLine As GridLine In Me
                gridLine.Export(xmlTextWriter)
            Next
        End With
    End Sub
End Class

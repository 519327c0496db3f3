Imports System.ComponentModel


''' <summary>
''' Shows one GridLine read-only under display captions, in the order GridLineUISort gives through
''' the TypeConverter attribute.
''' </summary>
<TypeConverter(GetType(GridLineUISort))> _
Public Class GridLineUIAdaptor
    ''' <summary>
    ''' Read on every property access, so the grid line must be set, and later changes to it show on
    ''' the next read.
    ''' </summary>
    Private _gridLine As GridLine

    '* ------------------------------------------------------------------------------
    Public Sub New(ByVal gridLine As GridLine)
        _gridLine = gridLine
    End Sub

    '* ------------------------------------------------------------------------------
    <DisplayName("Grid Reference")> _
    Public ReadOnly Property GridReference() As String
        Get
            Return _gridLine.GridReference
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Frame Reference")> _
    Public ReadOnly Property FrameReference() As String
        Get
            Return _gridLine.FrameReference
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Distance Along Building (mm)")> _
    Public ReadOnly Property DistanceAlongBuilding_mm() As Integer
        Get
            Return _gridLine.DistanceAlongBuilding_mm
        End Get
    End Property
End Class


'------------------------------------------------------------------------------- ----
'* ----------------------------------------------------------------------------- -----
Friend Class GridLineUISort
    Inherits BaseSorter

    Public Sub New()
        ' These strings are the adaptor's property names in the order they are listed, and they
        ' must be kept in step with the property names above.
        SortOrder = New String() {"GridReference", "FrameReference", "DistanceAlongBuilding_mm"}
    End Sub
End Class

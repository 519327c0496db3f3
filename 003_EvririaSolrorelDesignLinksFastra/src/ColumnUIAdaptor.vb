Imports System.ComponentModel

''' <summary>
''' Shows one Column read-only in a property grid. DisplayName supplies the labels, ColumnUISort is
''' the type converter, and with no setters the grid cannot change the column.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(ColumnUISort))> _
Public Class ColumnUIAdaptor

    Private _column As Column
    ''' <summary>
    ''' Keeps a reference to the column, so each getter reads its current value rather than a
    ''' snapshot.
    ''' </summary>
    Public Sub New(ByVal column As Column)
        _column = column
    End Sub

    <DisplayName("Member ID")> _
    Public ReadOnly Property MemberId() As String
        Get
            Return (_column.MemberId)
        End Get
    End Property

    <DisplayName("Section Name")> _
    Public ReadOnly Property SectionName() As String
        Get
            Return (_column.SectionName)
        End Get
    End Property

    <DisplayName("Column Orientation (Degrees)")> _
    Public ReadOnly Property ColumnOrientation_Degrees() As Short
        Get
            Return (_column.ColumnOrientation_Degrees)
        End Get
    End Property

    <DisplayName("Start Coordinates (mm)")> _
    Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return (_column.StartCoordinates_mm)
        End Get
    End Property

    <DisplayName("End Coordinates (mm)")> _
    Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return (_column.EndCoordinates_mm)
        End Get
    End Property

    <DisplayName("Split Level (mm)")> _
    Public ReadOnly Property SplitLevel_mm() As Double
        Get
            Return (_column.SplitLevel_mm)
        End Get
    End Property

    ''' <summary>
    ''' Exposes Column.SplitSideTypes, so a column read without a split shows as Omitted.
    ''' </summary>
    <DisplayName("Split Side")> _
    Public ReadOnly Property SplitSide() As Column.SplitSideTypes
        Get
            Return (_column.SplitSide)
        End Get
    End Property
End Class

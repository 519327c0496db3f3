Imports System.Xml
''' <summary>
''' Holds Column objects on top of CollectionBase. Extents, lookups, import and export all walk the
''' list in insertion order.
''' </summary>
Public Class ColumnList
    Inherits CollectionBase

    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get

            ' An empty list returns Double.MaxValue, which drops out of the minimum fold in
            ' FrameGeometry.
            Dim minimumCoordinate_mm As Double = Double.MaxValue
            Dim column As Column
            For Each column In Me
                minimumCoordinate_mm = Math.Min(minimumCoordinate_mm, column.MinimumXCoordinate_mm)
            Next
            Return (minimumCoordinate_mm)

        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get

            Dim minimumCoordinate_mm As Double = Double.MaxValue
            Dim column As Column
            For Each column In Me
                minimumCoordinate_mm = Math.Min(minimumCoordinate_mm, column.MinimumYCoordinate_mm)
            Next
            Return (minimumCoordinate_mm)

        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get

            Dim minimumCoordinate_mm As Double = Double.MaxValue
            Dim column As Column
            For Each column In Me
                minimumCoordinate_mm = Math.Min(minimumCoordinate_mm, column.MinimumZCoordinate_mm)
            Next
            Return (minimumCoordinate_mm)

        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get

            ' An empty list returns Double.MinValue, which drops out of the maximum fold in
            ' FrameGeometry.
            Dim maximumCoordinate_mm As Double = Double.MinValue
            Dim column As Column
            For Each column In Me
                maximumCoordinate_mm = Math.Max(maximumCoordinate_mm, column.MaximumXCoordinate_mm)
            Next
            Return (maximumCoordinate_mm)

        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get

            Dim maximumCoordinate_mm As Double = Double.MinValue
            Dim column As Column
            For Each column In Me
                maximumCoordinate_mm = Math.Max(maximumCoordinate_mm, column.MaximumYCoordinate_mm)
            Next
            Return (maximumCoordinate_mm)

        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get

            Dim maximumCoordinate_mm As Double = Double.MinValue
            Dim column As Column
            For Each column In Me
                maximumCoordinate_mm = Math.Max(maximumCoordinate_mm, column.MaximumZCoordinate_mm)
            Next
            Return (maximumCoordinate_mm)

        End Get
    End Property

    ''' <summary>
    ''' Looks up by position through CollectionBase.List, which throws ArgumentOutOfRangeException
    ''' for an index outside 0 to Count - 1.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Column
        Get
            Return (CType(List.Item(index), Column))
        End Get
    End Property

    ''' <summary>
    ''' Returns the first column whose MemberId equals the argument, or Nothing. With duplicate Ids
    ''' the earliest-added column wins.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal memberId As String) As Column
        Get

            Dim column As Column
            For Each column In Me
                If column.MemberId = memberId Then
                    Return column
                End If
            Next

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Compares only the start point's x and y by exact floating equality, ignoring z and the end
    ''' point. A column starting at (6000, 0) is found by (6000, 0) but not by (6000.001, 0). The
    ''' first match wins and Nothing means no match.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal x As Double, ByVal y As Double) As Column
        Get

            Dim column As Column
            For Each column In Me
                If column.StartCoordinates_mm.x = x Then
                    If column.StartCoordinates_mm.y = y Then
                        Return column
                    End If
                End If
            Next

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Returns the index CollectionBase gives the new item.
    ''' </summary>
    Public Function Add(ByVal value As Column) As Integer
        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' Called once per ColumnList element: builds one column and appends it. N elements give N
    ''' columns, and repeated Ids are kept as separate entries.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)

        Dim column As New Column
        column.Import(sourceAttributes, sourceNodes)

        Me.Add(column)

    End Sub

    ''' <summary>
    ''' Each column writes its own ColumnList element in list order, so no wrapping element is
    ''' written here.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            Dim column As Column
            For Each column In Me
                column.Export(xmlTextWriter)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns the highest numeric MemberId plus one, as text. For example, Ids "3", "7", "5" give
    ''' "8", and an empty list gives "1". Every MemberId must convert with CInt or an exception is
    ''' thrown, and Ids of 0 or less never change the result.
    ''' </summary>
    Public ReadOnly Property NextUniqueID() As String
        Get

            Dim id As Integer = 0
            Dim column As Column
            For Each column In Me
                With column
                    If CInt(.MemberId) > id Then
                        id = CInt(.MemberId)
                    End If
                End With
            Next

            Return (CStr(id + 1))

        End Get
    End Property

End Class

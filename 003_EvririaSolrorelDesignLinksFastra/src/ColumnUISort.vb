Friend Class ColumnUISort
    Inherits BaseSorter

    Public Sub New()
        ' Each string is a ColumnUIAdaptor property name, listed in declared order, so keep the
        ' two in step when renaming properties.
        SortOrder = New String() {"MemberId", _
                                  "SectionName", _
                                  "ColumnOrientation_Degrees", _
                                  "StartCoordinates_mm", _
                                  "EndCoordinates_mm", _
                                  "SplitLevel_mm", _
                                  "SplitSide"}
    End Sub
End Class

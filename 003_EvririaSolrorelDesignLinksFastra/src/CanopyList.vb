''' <summary>
''' Typed collection of canopies. Its extent properties fold each canopy's own extents into one
''' bounding range across the whole list.
''' </summary>
Public Class CanopyList
    Inherits System.Collections.CollectionBase

    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' Starts at Double.MaxValue so the first canopy always replaces it, and an empty
            ' list returns Double.MaxValue itself. With canopies spanning X 100 to 500 and
            ' -200 to 300, the result is -200.
            Dim minimumValue As Double = Double.MaxValue
            For Each currentCanopy As Canopy In Me
                minimumValue = Math.Min(minimumValue, currentCanopy.MinimumXCoordinate_mm)
            Next
            Return minimumValue

        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim minimumValue As Double = Double.MaxValue
            For Each currentCanopy As Canopy In Me
                minimumValue = Math.Min(minimumValue, currentCanopy.MinimumYCoordinate_mm)
            Next
            Return minimumValue
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim minimumValue As Double = Double.MaxValue
            For Each currentCanopy As Canopy In Me
                minimumValue = Math.Min(minimumValue, currentCanopy.MinimumZCoordinate_mm)
            Next
            Return minimumValue
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            ' Starts at Double.MinValue, so an empty list returns that value. For the two
            ' canopies above, the maximum X is 500.
            Dim maximumValue As Double = Double.MinValue
            For Each currentCanopy As Canopy In Me
                maximumValue = Math.Max(maximumValue, currentCanopy.MaximumXCoordinate_mm)
            Next
            Return maximumValue
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim maximumValue As Double = Double.MinValue
            For Each currentCanopy As Canopy In Me

                maximumValue = Math.Max(maximumValue, currentCanopy.MaximumYCoordinate_mm)
            Next
            Return maximumValue
        End Get
    End Property
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim maximumValue As Double = Double.MinValue
            For Each currentCanopy As Canopy In Me
                maximumValue = Math.Max(maximumValue, currentCanopy.MaximumZCoordinate_mm)
            Next
            Return maximumValue
        End Get
    End Property



    ''' <summary>
    ''' Casts the stored item back to Canopy; an out-of-range index throws from the underlying
    ''' list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Canopy
        Get
            Return CType(List(index), Canopy)
        End Get
    End Property

    ''' <summary>
    ''' Returns the index at which the canopy was stored. Nothing checks for duplicates, so the
    ''' same instance can be added more than once.
    ''' </summary>
    Public Function Add(ByVal value As Canopy) As Integer
        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' Builds exactly one canopy from the given element's attributes and children and appends
    ''' it, so callers call this once per canopy element.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As System.Xml.XmlAttributeCollection, ByVal sourceNodes As System.Xml.XmlNodeList)

        Dim newCanopy As Canopy = New Canopy
        newCanopy.Import(sourceAttributes, sourceNodes)
        Me.Add(newCanopy)

    End Sub

    ''' <summary>
    ''' Writes the canopies one after another in list order, with no wrapping element around
    ''' them.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As System.Xml.XmlTextWriter)
        With xmlTextWriter
            For Each currentCanopy As Canopy In Me
                currentCanopy.Export(xmlTextWriter)
            Next
        End With
    End Sub
End Class

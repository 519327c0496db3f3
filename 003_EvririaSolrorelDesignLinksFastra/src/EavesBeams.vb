''' <summary>
''' Typed collection of the eaves beams that belong to one parent-member group. It reads the
''' beams from XML, writes them back and reports a bounding range over all of them.
''' </summary>
Public Class EavesBeams
    Inherits System.Collections.CollectionBase

#Region "Properties"
    ''' <summary>
    ''' The group that owns this collection; the MemberBeamList constructor sets it.
    ''' </summary>
    Private _parent As MemberBeamList
    Public Property Parent() As MemberBeamList
        Get
            Return _parent
        End Get
        Set(ByVal Value As MemberBeamList)
            _parent = Value
        End Set
    End Property
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Walks the children of a group element and turns each child named EavesBeams into one
    ''' EavesBeam, skipping all other children. Beams already in the collection stay, so
    ''' importing twice adds the beams twice.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As System.Xml.XmlNodeList)
        Dim sourceNode As System.Xml.XmlNode
        Dim importedEavesBeam As EavesBeam
        For Each sourceNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "EavesBeams"
                        importedEavesBeam = New EavesBeam
                        ' Links the beam to this collection before it reads its own data, so
                        ' the link is already in place during its Import.
                        importedEavesBeam.Parent = Me
                        importedEavesBeam.Import(.Attributes, .ChildNodes)
                        ' Adds the beam only after its Import returns, so an exception while
                        ' reading leaves the collection without that beam.
                        Me.Add(importedEavesBeam)

                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Writes each beam in list order with no wrapper; the enclosing element comes from
    ''' MemberBeamList.Export.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As System.Xml.XmlTextWriter)
        With xmlTextWriter
            For Each Eavebeam As EavesBeam In Me
                Eavebeam.Export(xmlTextWriter)

            Next
        End With
    End Sub


#End Region


#Region "Properties"

    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' Uses the same fold as for canopies, so an empty collection returns
            ' Double.MaxValue. Beams spanning Y 0 to 6000 and 6000 to 12000 give a minimum Y
            ' of 0.
            Dim minimumValue As Double = Double.MaxValue
            For Each currentEavesBeam As EavesBeam In Me
                minimumValue = Math.Min(minimumValue, currentEavesBeam.MinimumXCoordinate_mm)
            Next
            Return minimumValue


        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim minimumValue As Double = Double.MaxValue
            For Each currentEavesBeam As EavesBeam In Me
                minimumValue = Math.Min(minimumValue, currentEavesBeam.MinimumYCoordinate_mm)
            Next
            Return minimumValue

        End Get
    End Property
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim minimumValue As Double = Double.MaxValue
            For Each currentEavesBeam As EavesBeam In Me
                minimumValue = Math.Min(minimumValue, currentEavesBeam.MinimumZCoordinate_mm)
            Next
            Return minimumValue

        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            ' An empty collection returns Double.MinValue here.
            Dim maximumValue As Double = Double.MinValue
            For Each currentEavesBeam As EavesBeam In Me
                maximumValue = Math.Max(maximumValue, currentEavesBeam.MaximumXCoordinate_mm)
            Next
            Return maximumValue

        End Get
    End Property

    ''' <summary>
    ''' For the two beams above, spanning Y 0 to 6000 and 6000 to 12000, this returns 12000.
    ''' </summary>
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim maximumValue As Double = Double.MinValue
            For Each currentEavesBeam As EavesBeam In Me
                maximumValue = Math.Max(maximumValue, currentEavesBeam.MaximumYCoordinate_mm)
            Next
            Return maximumValue

        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim maximumValue As Double = Double.MinValue
            For Each currentEavesBeam As EavesBeam In Me
                maximumValue = Math.Max(maximumValue, currentEavesBeam.MaximumZCoordinate_mm)
            Next
            Return maximumValue

        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal index As Integer) As EavesBeam
        Get
            Return CType(List(index), EavesBeam)
        End Get
    End Property

    ''' <summary>
    ''' Does no duplicate check and, unlike Import, does not set Parent, so a beam added
    ''' directly keeps whatever Parent it already had.
    ''' </summary>
    Public Function Add(ByVal value As EavesBeam) As Integer
        Return (List.Add(value))
    End Function
#End Region
End Class

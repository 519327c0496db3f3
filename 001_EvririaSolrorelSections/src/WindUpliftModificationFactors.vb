''' <summary>
''' Typed list of uplift factor rows. Rows are found by a linear search, either by position or by
''' the full key of restraints, section and span.
''' </summary>
Public Class WindUpliftModificationFactors
    Inherits CollectionBase

#Region " Public Properties "

    Default Public ReadOnly Property Item(ByVal index As Integer) As WindUpliftModificationFactor
        Get
            Return CType(List.Item(index), WindUpliftModificationFactor)
        End Get
    End Property


    ''' <summary>
    ''' Returns the first row that matches all three keys, or Nothing. The span is compared with
    ''' exact Double equality, so 6.0 finds a row stored as 6, but a computed 5.9999999 does not.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal numberOfRestraints As Integer, _
            ByVal sectionReference As String, ByVal breakPointSpan_LB_m As Double) _
            As WindUpliftModificationFactor
        Get
            Dim modFactor As WindUpliftModificationFactor
            For Each modFactor In Me
                With modFactor
                    If (.NumberOfRestraints = numberOfRestraints) AndAlso (.SectionReference = sectionReference) AndAlso _
                                (.BreakpointSpan_m = breakPointSpan_LB_m) Then
                        Return modFactor
                    End If
                End With
            Next
            Return Nothing
        End Get
    End Property

#End Region

#Region " Public Methods "

    Public Function Add(ByVal value As WindUpliftModificationFactor) As Integer
        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' True when any row carries the reference, whatever its restraint count or span. A true result
    ''' does not promise that a lookup for a particular span will succeed.
    ''' </summary>
    Public Function SectionSupported(ByVal sectionReference As String) As Boolean
        Dim modFactor As WindUpliftModificationFactor

        For Each modFactor In Me
            If modFactor.SectionReference = sectionReference Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Each node becomes one row through the factor's positional Import. Rows are added after
    ''' existing ones, and a malformed node stops the loop with the earlier rows kept.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As System.Xml.XmlNodeList)
        Dim modFactor As WindUpliftModificationFactor
        Dim sourceNode As System.Xml.XmlNode

        For Each sourceNode In sourceNodes
            With sourceNode
                'Retrieve sources
                modFactor = New WindUpliftModificationFactor
                modFactor.Import(.ChildNodes)

                'Add mod factor
                Add(modFactor)
            End With
        Next
    End Sub

#End Region


End Class

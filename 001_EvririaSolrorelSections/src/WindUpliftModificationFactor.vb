''' <summary>
''' One row of the uplift table: a restraint count, a section reference and a breakpoint span,
''' together with the modification factor and centres requirement that go with them.
''' </summary>
Public Class WindUpliftModificationFactor

#Region " Private Members "

    Private _numberOfRestraints As Integer
    Private _sectionReference As String
    Private _breakpointSpan_m As Double
    Private _sectionModification_factor As Double
    Private _specificCentresRequirement_m As Double

#End Region

#Region " Public Properties "

    Public Property NumberOfRestraints() As Integer
        Get
            Return _numberOfRestraints
        End Get
        Set(ByVal Value As Integer)
            _numberOfRestraints = Value
        End Set
    End Property

    Public Property SectionReference() As String
        Get
            Return _sectionReference
        End Get
        Set(ByVal Value As String)
            _sectionReference = Value
        End Set
    End Property

    Public Property BreakpointSpan_m() As Double
        Get
            Return _breakpointSpan_m
        End Get
        Set(ByVal Value As Double)
            _breakpointSpan_m = Value
        End Set
    End Property

    Public Property SectionModification_factor() As Double
        Get
            Return _sectionModification_factor
        End Get
        Set(ByVal Value As Double)
            _sectionModification_factor = Value
        End Set
    End Property

    Public Property SpecificCentresRequirement_m() As Double
        Get
            Return _specificCentresRequirement_m
        End Get
        Set(ByVal Value As Double)
            _specificCentresRequirement_m = Value
        End Set
    End Property

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Reads by position, not by name. Node 0 is the restraint count. Node 1 holds the reference as
    ''' its first child and, as its second child, a node whose first three children are the span,
    ''' factor and centres, in that order. A missing node makes the indexer return Nothing, and the
    ''' next InnerText access then throws. Non-numeric text raises InvalidCastException.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As System.Xml.XmlNodeList)
        Dim sourceNode As System.Xml.XmlNode

        'Extract number of restraints
        _numberOfRestraints = CType(sourceNodes(0).InnerText, Integer)

        'Get section info data
        sourceNode = sourceNodes(1)
        _sectionReference = sourceNode.ChildNodes(0).InnerText
        ' Surrounding whitespace is removed because the collection's lookups compare references
        ' with exact equality.
        _sectionReference = _sectionReference.Trim

        'Get information
        sourceNode = sourceNode.ChildNodes(1)
        With sourceNode
            _breakpointSpan_m = CType(.ChildNodes(0).InnerText, Double)
            _sectionModification_factor = CType(.ChildNodes(1).InnerText, Double)
            _specificCentresRequirement_m = CType(.ChildNodes(2).InnerText, Double)
        End With
    End Sub


#End Region

End Class

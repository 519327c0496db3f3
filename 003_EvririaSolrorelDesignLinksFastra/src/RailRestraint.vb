Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Restraints of one parent member, identified by ParentMemberId, with the cladding dimension held
''' as a whole number. It reads and writes one MemberRestraintList element whose children are the
''' individual restraint elements.
''' </summary>
Public Class MemberRestraintList
#Region " Private Member Variables "
    Private _parentMemberId As String
    Private _claddingDimension As Integer
    ''' <summary>
    ''' Created in the constructor, and Import and Export rely on it. A replacement set through the
    ''' Restraints property must have its Parent pointed at this list, or
    ''' Restraint.StartSupportMemberId cannot resolve.
    ''' </summary>
    Private _restraints As Restraints
#End Region
#Region " Properties "

    ''' <summary>Set or get the parent member.</summary>
    Public Property ParentMemberId() As String
        Get
            Return _parentMemberId
        End Get
        Set(ByVal Value As String)
            _parentMemberId = Value
        End Set
    End Property
    Public Property CladdingDimension() As Integer
        Get
            Return _claddingDimension
        End Get
        Set(ByVal Value As Integer)
            _claddingDimension = Value
        End Set
    End Property

    Public Property Restraints() As Restraints
        Get
            Return _restraints
        End Get
        Set(ByVal Value As Restraints)
            _restraints = Value
        End Set
    End Property

#End Region

#Region " Import / Export "
    ''' <summary>
    ''' Reads attributes first, then child nodes. Missing attributes leave the fields unchanged, so
    ''' a new list keeps a Nothing ID and a dimension of 0. CladdingDim text that is not a number
    ''' makes the conversion throw.
    ''' </summary>
    Friend Sub Import( _
    ByVal sourceAttributes As Xml.XmlAttributeCollection, _
    ByVal sourceNodes As XmlNodeList)

        Dim attribute As XmlAttribute
        Dim attrib As XmlAttribute
        For Each attribute In sourceAttributes
            attrib = attribute
            Select Case attrib.Name
                Case "ParentId" : _parentMemberId = attrib.InnerText
                Case "CladdingDim" : _claddingDimension = CType(attrib.InnerText, Integer)
            End Select
        Next
        ' Restraints are read into the collection that already exists, so importing twice appends
        ' to it rather than replacing it.
        _restraints.Import(sourceNodes)
        ' This link is what Restraint.StartSupportMemberId follows, from a restraint up to this
        ' list's ParentMemberId.
        _restraints.Parent = Me
    End Sub

    ''' <summary>
    ''' Both attributes are written before the restraint elements, because the XML writer requires
    ''' attributes before any child content.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("MemberRestraintList")
            .WriteAttributeString("ParentId", _parentMemberId)
            .WriteAttributeString("CladdingDim", _claddingDimension.ToString)
            _restraints.Export(xmlTextWriter)
            .WriteEndElement()
        End With
    End Sub

#End Region

#Region " Constructors "
    Public Sub New()
        _restraints = New Restraints()
    End Sub
#End Region
End Class

''' <summary>
''' Top-level list of MemberRestraintList entries for a transfer, together with its change control.
''' It has the same structure and XML handling as RailList, under a RestraintList element.
''' </summary>
Public Class RestraintList
    Inherits System.Collections.CollectionBase
#Region " Private Member Variables "
    Private _parent As PortalTransfer
    Private _changeControl As ChangeControl

#End Region
#Region " Public Properties "
    ''' <summary>The transfer that owns this restraint list.</summary>
    Public Property Parent() As PortalTransfer
        Get
            Return _parent
        End Get
        Set(ByVal Value As PortalTransfer)
            _parent = Value
        End Set
    End Property
    ''' <summary>Set or get the collection's change control records.</summary>
    Public Property ChangeControl() As ChangeControl
        Get
            Return _changeControl
        End Get
        Set(ByVal Value As ChangeControl)
            _changeControl = Value
        End Set
    End Property

#End Region

#Region " Constructors "
    Public Sub New()
        _changeControl = New ChangeControl()
    End Sub

#End Region
#Region " Import / Export "
    ''' <summary>
    ''' Matches children by name, in any order, and skips unrecognised nodes. Member lists are added
    ''' in document order, so index access follows the XML.
    ''' </summary>
    Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)
        _parent = parent
        Dim sourceNode As XmlNode
        Dim memberList As MemberRestraintList
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name

                Case "ChangeControl"
                    _changeControl.Import(node.Attributes)

                Case "MemberRestraintList"
                    ' Unlike in RailList.Import, no parent link is set here, because
                    ' MemberRestraintList has no Parent property.
                    memberList = New MemberRestraintList()
                    memberList.Import(node.Attributes, node.ChildNodes)
                    Add(memberList)

            End Select
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        ' When the list is empty, neither the RestraintList element nor its change control is
        ' written.
        If Me.Count > 0 Then
            With xmlTextWriter
                .WriteStartElement("RestraintList")
                _changeControl.Export(xmlTextWriter)
                Dim memberList As MemberRestraintList
                For Each memberList In Me
                    memberList.Export(xmlTextWriter)
                Next
                .WriteEndElement()
            End With
        End If
    End Sub

#End Region

#Region " Basic Collection Access "
    Default Public ReadOnly Property Item( _
    ByVal index As Integer) As MemberRestraintList
        Get
            Return CType(List(index), MemberRestraintList)
        End Get
    End Property
    ''' <summary>
    ''' Linear search by ParentMemberId. The first match wins when IDs are duplicated, and Nothing
    ''' is returned when none matches.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal parentMemberId As String) As MemberRestraintList
        Get
            Dim _
            memberRestraint As MemberRestraintList
            For Each memberRestraint In Me
                If memberRestraint.ParentMemberId = parentMemberId Then
                    Return memberRestraint
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Function Add(ByVal value As MemberRestraintList) As Integer
        Return (List.Add(value))
    End Function

#End Region

End Class

''' <summary>
''' Ordered restraints of one member list. Parent is typed Object, but
''' Restraint.StartSupportMemberId casts it to MemberRestraintList, so only that type or Nothing
''' belongs there.
''' </summary>
Public Class Restraints
    Inherits System.Collections.CollectionBase

    Private _parent As Object

    Public Sub New()
        _parent = Nothing
    End Sub
#Region " Public Properties "
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property
#End Region
#Region " Basic Collection Access "
    Default Public ReadOnly Property Item( _
    ByVal index As Integer) As Restraint
        Get
            Return CType(List(index), Restraint)
        End Get
    End Property

    Public Function Add(ByVal value As Restraint) As Integer
        Return (List.Add(value))
    End Function
#End Region
#Region " Import / Export "
    ''' <summary>
    ''' Each child element named Restraints, plural, becomes one Restraint. Other names are skipped.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim sourceNode As XmlNode
        Dim currentRestraint As Restraint
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name
                Case "Restraints"
                    currentRestraint = New Restraint()
                    currentRestraint.Import(node.Attributes)
                    ' Set after Import, which only reads attributes, so the order does not matter
                    ' at this point. The link must be in place before StartSupportMemberId is
                    ' read.
                    currentRestraint.Parent = Me
                    Add(currentRestraint)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes each restraint as its own element with no wrapper. MemberRestraintList.Export
    ''' supplies the enclosing element.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            Dim currentRestraint As Restraint
            For Each currentRestraint In Me
                currentRestraint.Export(xmlTextWriter)
            Next
        End With
    End Sub
#End Region

End Class

''' <summary>
''' A single restraint at a distance along its member. It reaches its member only through the chain
''' Restraint, then Restraints, then MemberRestraintList.
''' </summary>
Public Class Restraint

    Private _parent As Object
    Private _distanceAlongMember_mm As Double
    Private _restraintType As RestraintTypes

#Region " Public Methods "

    ''' <summary>
    ''' The declared order gives Outside 0, Torsional 1 and Inside 2, so a new Restraint starts as
    ''' Outside.
    ''' </summary>
    Public Enum RestraintTypes
        Outside
        Torsional
        Inside
    End Enum
#End Region
#Region " Properties "
    Public Sub New()
        _parent = Nothing
    End Sub
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property
    ''' <summary>Get the ID of the member that carries the restraint.</summary>
    Public ReadOnly Property StartSupportMemberId() As String
        Get
            ' Casts Parent to Restraints, then that collection's Parent to MemberRestraintList. If
            ' either link is Nothing, the next member access throws a null reference. If a parent
            ' has another type, the cast throws.
            Dim restraintMember As MemberRestraintList = CType(CType(_parent, Restraints).Parent, MemberRestraintList)
            Return restraintMember.ParentMemberId
        End Get
    End Property
    Public Property DistanceAlongMember_mm() As Double
        Get
            Return _distanceAlongMember_mm
        End Get
        Set(ByVal Value As Double)
            _distanceAlongMember_mm = Value
        End Set
    End Property
    Public Property RestraintType() As RestraintTypes
        Get
            Return _restraintType
        End Get
        Set(ByVal Value As RestraintTypes)
            _restraintType = Value
        End Set
    End Property
#End Region

#Region " Import / Export "
    ''' <summary>
    ''' A missing DistAlongMember leaves the distance as it was. Type text other than the three
    ''' names leaves the type unchanged, which on a fresh instance is Outside.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection)
        Dim attribute As XmlAttribute
        Dim attrib As XmlAttribute
        For Each attribute In sourceAttributes
            attrib = attribute
            Select Case attrib.Name
                Case "DistAlongMember" : _distanceAlongMember_mm = CType(attrib.InnerText, Double)
                Case "Type"
                    Select Case attrib.InnerText
                        Case "Outside" : _restraintType = RestraintTypes.Outside
                        Case "Torsional" : _restraintType = RestraintTypes.Torsional
                        Case "Inside" : _restraintType = RestraintTypes.Inside
                    End Select

            End Select
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("Restraints")
            .WriteAttributeString("DistAlongMember", _distanceAlongMember_mm.ToString)
            ' Every enum value has a case, so Type is always written, using the same three names
            ' that Import recognises, and the type survives a write and re-read.
            Select Case _restraintType
                Case RestraintTypes.Outside : .WriteAttributeString("Type", "Outside")
                Case RestraintTypes.Torsional : .WriteAttributeString("Type", "Torsional")
                Case RestraintTypes.Inside : .WriteAttributeString("Type", "Inside")
            End Select
            .WriteEndElement()
        End With

    End Sub
#End Region


End Class
''' <summary>
''' Property-grid view of a Restraint with two labelled read-only fields, ordered by RestraintUISort
''' through the TypeConverter attribute. The wrapped restraint must not be Nothing.
''' </summary>
<TypeConverter(GetType(RestraintUISort))> Public Class RestraintUIAdaptor
    Private _restraint As Restraint

#Region " Constructor "
    Public Sub New(ByVal restraint As Restraint)
        _restraint = restraint
    End Sub
#End Region
#Region " Public Properties "
    <DisplayName("Distance Along Member (mm)")> Public ReadOnly Property DistanceAlongMember_mm() As Double
        Get
            Return (_restraint.DistanceAlongMember_mm)
        End Get
    End Property
    ''' <summary>
    ''' Returns the enum value itself, so the grid shows the member's name rather than its number.
    ''' </summary>
    <DisplayName("Restraint Type")> Public ReadOnly Property RestraintType() As Restraint.RestraintTypes
        Get
            Return (_restraint.RestraintType)
        End Get
    End Property
#End Region
End Class
Class RestraintUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"DistanceAlongMember_mm", "RestraintType"}
    End Sub
End Class

''' <summary>
''' Property-grid view of a MemberRestraintList that shows only its ID and cladding dimension. Its
''' restraints are not exposed through this adaptor.
''' </summary>
<TypeConverter(GetType(MemberRestraintListUISort))> Public Class MemberRestraintListUIAdaptor
    Private _memberRestraintList As MemberRestraintList
#Region " Constructor "
    Public Sub New(ByVal memberRestraintList As MemberRestraintList)
        _memberRestraintList = memberRestraintList
    End Sub
#End Region
#Region " Public Properties "
    <DisplayName("Parent Member ID")> Public ReadOnly Property ParentMemberId() As String
        Get
            Return (_memberRestraintList.ParentMemberId)
        End Get
    End Property
    <DisplayName("Cladding Dimension (mm)")> Public ReadOnly Property CladdingDimension() As Integer
        Get
            Return (_memberRestraintList.CladdingDimension)
        End Get
    End Property
#End Region
End Class
''' <summary>
''' Names MemberRestraintListUIAdaptor's properties in display order. A renamed property must be
''' renamed here as well.
''' </summary>
Class MemberRestraintListUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"ParentMemberId", "CladdingDimension"}
    End Sub
End Class

Imports System.Xml

''' <summary>
''' Holds one MemberRailList per parent member and combines their extents. Import fills it from the
''' children of a transfer XML element, and Export writes it back under a single RailList element.
''' </summary>
Public Class RailList
    Inherits System.Collections.CollectionBase
#Region " Private Fields "
    ''' <summary>
    ''' Owning transfer. Import sets it from its parent argument, and the Parent property can also
    ''' set it.
    ''' </summary>
    Private _parent As PortalTransfer
    ''' <summary>
    ''' Created in the constructor, so Import and Export can call into it directly, unless the
    ''' ChangeControl setter later replaces it with Nothing.
    ''' </summary>
    Private _changeControl As ChangeControl
#End Region
#Region " Public Properties "
    ''' <summary>The rail list parent.</summary>
    Public Property Parent() As PortalTransfer
        Get
            Return _parent
        End Get
        Set(ByVal Value As PortalTransfer)
            _parent = Value
        End Set
    End Property
    ''' <summary>The rail list change control information.</summary>
    Public Property ChangeControl() As ChangeControl
        Get
            Return _changeControl
        End Get
        Set(ByVal Value As ChangeControl)
            _changeControl = Value
        End Set
    End Property
    ''' <summary>Get the minimum x coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' Starts at Double.MaxValue so the first member list always wins Math.Min. An empty
            ' list therefore returns Double.MaxValue, not zero. With member minima of 250 and 100,
            ' the loop gives 100.
            Dim _
            minimumXCoord As Double = Double.MaxValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                minimumXCoord = Math.Min(minimumXCoord, memberList.MinimumXCoordinate_mm)
            Next
            Return minimumXCoord
        End Get
    End Property
    ''' <summary>Get the minimum y coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim _
            minimumYCoord As Double = Double.MaxValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                minimumYCoord = Math.Min(minimumYCoord, memberList.MinimumYCoordinate_mm)
            Next
            Return minimumYCoord
        End Get
    End Property
    ''' <summary>Get the minimum z coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim _
            minimumZCoord As Double = Double.MaxValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                minimumZCoord = Math.Min(minimumZCoord, memberList.MinimumZCoordinate_mm)
            Next
            Return minimumZCoord
        End Get
    End Property
    ''' <summary>Get the maximum x coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            ' Mirrors the minimum properties: starts at Double.MinValue, which is also what an
            ' empty list returns, so a minimum above the maximum means there are no member lists.
            Dim _
            maximumXCoord As Double = Double.MinValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                maximumXCoord = Math.Max(maximumXCoord, memberList.MaximumXCoordinate_mm)
            Next
            Return maximumXCoord
        End Get
    End Property
    ''' <summary>Get the maximum y coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim _
            maximumYCoord As Double = Double.MinValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                maximumYCoord = Math.Max(maximumYCoord, memberList.MaximumYCoordinate_mm)
            Next
            Return maximumYCoord
        End Get
    End Property
    ''' <summary>Get the maximum z coordinate on any rail in the current rail list.</summary>
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim _
            maximumZCoord As Double = Double.MinValue
            Dim _
            memberList As MemberRailList
            For Each memberList In Me
                maximumZCoord = Math.Max(maximumZCoord, memberList.MaximumZCoordinate_mm)
            Next
            Return maximumZCoord
        End Get
    End Property

#End Region

#Region " Constructors "
    Public Sub New()
        _changeControl = New ChangeControl()
    End Sub
#End Region
#Region " Import / Export "
    ''' <summary>
    ''' Matches sibling nodes by element name, so ChangeControl and MemberRailList may come in any
    ''' order. Nodes with any other name, including text and comment nodes, are skipped.
    ''' </summary>
    Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)
        _parent = parent
        Dim sourceNode As XmlNode
        Dim memberList As MemberRailList
        Dim node As XmlNode
        For Each sourceNode In sourceNodes
            node = sourceNode
            Select Case node.Name

                Case "ChangeControl"
                    _changeControl.Import(node.Attributes)

                Case "MemberRailList"
                    memberList = New MemberRailList()
                    ' Parent is assigned before Import, so the new member list already links back
                    ' to this list while it reads its own attributes and children.
                    memberList.Parent = Me
                    memberList.Import(node.Attributes, node.ChildNodes)
                    Add(memberList)

            End Select
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        ' An empty list writes nothing at all, not even the RailList element or its change
        ' control, so a reader finds no RailList element rather than an empty one.
        If Count > 0 Then
            With xmlTextWriter
                .WriteStartElement("RailList")
                ' Change control goes first inside RailList. Import does not depend on this
                ' position, because it matches nodes by name.
                _changeControl.Export(xmlTextWriter)
                Dim memberList As MemberRailList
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
    ByVal index As Integer) As MemberRailList
        Get
            ' The cast assumes every entry is a MemberRailList, which the typed Add ensures.
            Return CType(List(index), MemberRailList)
        End Get
    End Property
    ''' <summary>
    ''' Linear search by ParentMemberId. With duplicate IDs, the first in insertion order is
    ''' returned. When none matches, Nothing is returned, so callers must check the result.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal parentMemberId As String) As MemberRailList
        Get
            Dim _
            currentList As MemberRailList
            For Each currentList In Me
                If currentList.ParentMemberId = parentMemberId Then
                    Return currentList
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Function Add(ByVal value As MemberRailList) As Integer
        ' CollectionBase.List.Add returns the zero-based index the new entry took, and that index
        ' is passed back.
        Return (List.Add(value))
    End Function
#End Region
End Class

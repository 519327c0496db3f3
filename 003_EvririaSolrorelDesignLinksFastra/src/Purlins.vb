Option Explicit On
Option Strict On

Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Reads, writes and measures the frame's purlins, grouped by supporting member. PurlinList holds
''' MemberPurlinList entries together with a ChangeControl under its PortalTransfer parent, and each
''' entry holds a Purlins collection of Purlin objects. Import and Export walk this tree from the
''' top down, setting back-references on the way in. Coordinate bounds fold upward: from each purlin
''' into Purlins, and from each member list into PurlinList. NextUniqueID scans the whole tree to
''' issue a new numeric purlin id, while PurlinUIAdaptor and PurlinUISort show one Purlin read-only
''' in a property grid.
''' </summary>
Public Class PurlinList
	Inherits CollectionBase

	Private _parent As PortalTransfer
	Public Property Parent() As PortalTransfer
		Get
			Return _parent
		End Get
		Set(ByVal Value As PortalTransfer)
			_parent = Value
		End Set
	End Property

	''' <summary>
	''' Created together with the list, so Export can write it even when the source file had no
	''' ChangeControl element.
	''' </summary>
	Private _changeControl As ChangeControl = New ChangeControl
	Public Property ChangeControl() As ChangeControl
		Get
			Return _changeControl
		End Get
		Set(ByVal Value As ChangeControl)
			_changeControl = Value
		End Set
	End Property

    ''' <summary>
    ''' Stores the parent first, then walks the nodes: a ChangeControl element fills the existing
    ''' object, and each MemberPurlinList element becomes a new entry appended in document order.
    ''' Other element names are ignored, and entries left from earlier Import calls are kept.
    ''' </summary>
    Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)
        Dim targetNode As MemberPurlinList
        _parent = parent
        For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "ChangeControl"
                        _changeControl.Import(.Attributes)

                    Case "MemberPurlinList"
                        targetNode = New MemberPurlinList
                        ' The back-reference is set before the entry's own Import runs, and that
                        ' Import also receives this list.
                        targetNode.Parent = Me
                        targetNode.Import(Me, .Attributes, .ChildNodes)
                        Add(targetNode)

                End Select
            End With
        Next sourceNode

    End Sub

	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        ' With no member lists nothing is written, not even the ChangeControl element.
        If Count > 0 Then

            With xmlTextWriter
                .WriteStartElement("PurlinList", Nothing)

                _changeControl.Export(xmlTextWriter)

                For Each memberPurlinList As MemberPurlinList In Me
                    memberPurlinList.Export(xmlTextWriter)
                Next memberPurlinList

                .WriteEndElement()
            End With

        End If
	End Sub

    ''' <summary>
    ''' Folds each member list's minimum into a running value: lists with minimum x values of 500
    ''' and 250 give 250. An empty collection returns Double.MaxValue here and Double.MinValue from
    ''' the maximums, so a real bound needs Count &gt; 0.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each memberPurlinList As MemberPurlinList In Me
                min = Math.Min(min, memberPurlinList.MinimumXCoordinate_mm)
            Next memberPurlinList

            Return min
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each memberPurlinList As MemberPurlinList In Me
                min = Math.Min(min, memberPurlinList.MinimumYCoordinate_mm)
            Next memberPurlinList

            Return min
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each memberPurlinList As MemberPurlinList In Me
                min = Math.Min(min, memberPurlinList.MinimumZCoordinate_mm)
            Next memberPurlinList

            Return min
        End Get
    End Property

    ''' <summary>
    ''' Same fold as the minimums, but starting from Double.MinValue so that any real coordinate
    ''' replaces the start value.
    ''' </summary>
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each memberPurlinList As MemberPurlinList In Me
                max = Math.Max(max, memberPurlinList.MaximumXCoordinate_mm)
            Next memberPurlinList

            Return max
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each memberPurlinList As MemberPurlinList In Me
                max = Math.Max(max, memberPurlinList.MaximumYCoordinate_mm)
            Next memberPurlinList

            Return max
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each memberPurlinList As MemberPurlinList In Me
                max = Math.Max(max, memberPurlinList.MaximumZCoordinate_mm)
            Next memberPurlinList

            Return max
        End Get
    End Property

    ''' <summary>
    ''' Positional access with the stored item cast back to MemberPurlinList.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As MemberPurlinList
        Get
            Return DirectCast(List(index), MemberPurlinList)
        End Get
    End Property


    ''' <summary>
    ''' Linear search by ParentMemberId that returns the first matching list, or Nothing when no
    ''' list has that parent.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal parentMemberId As String) As MemberPurlinList
        Get
            For Each purlinList As MemberPurlinList In Me
                If purlinList.ParentMemberId = parentMemberId Then
                    Return purlinList
                End If
            Next purlinList

            Return Nothing

        End Get
    End Property

	''' <summary>
	''' Typed add that returns the new item's index in the underlying list.
	''' </summary>
	Public Function Add(ByVal value As MemberPurlinList) As Integer
		Return List.Add(value)
    End Function

    ''' <summary>
    ''' Scans every purlin in every member list for the largest numeric MemberId and returns one
    ''' more, as text. Ids 3, 7 and 5 give "8", and with no purlins the result is "1". Every
    ''' MemberId must convert with CInt, or the getter throws.
    ''' </summary>
    Public ReadOnly Property NextUniqueID() As String
        Get
            Dim largest As Integer = 0

            For Each memberPurlinList As MemberPurlinList In Me
                For Each purlin As Purlin In memberPurlinList.Purlins
                    With purlin
                        If CInt(.MemberId) > largest Then
                            largest = CInt(.MemberId)
                        End If
                    End With
                Next purlin
            Next memberPurlinList

            Return CStr(largest + 1)
        End Get
    End Property

End Class

''' <summary>
''' Purlins of one member list, each built from a child element named Purlins.
''' </summary>
Public Class Purlins
    Inherits CollectionBase

    Private _parent As MemberPurlinList
    Public Property Parent() As MemberPurlinList
        Get
            Return _parent
        End Get
        Set(ByVal Value As MemberPurlinList)
            _parent = Value
        End Set
    End Property

	''' <summary>
	''' Each Purlins element becomes a new Purlin whose back-reference is set before its own Import
	''' runs; other elements are skipped and earlier items are kept.
	''' </summary>
	Friend Sub Import(ByVal parent As MemberPurlinList, ByVal sourceNodes As XmlNodeList)
		For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "Purlins"
                        Dim purlin As New Purlin
                        purlin.Parent = Me
                        purlin.Import(Me, .Attributes, .ChildNodes)
                        Add(purlin)

                End Select
            End With
        Next sourceNode

	End Sub

	''' <summary>
	''' Writes the purlins one after another in collection order, with no wrapping element of its
	''' own.
	''' </summary>
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
		With xmlTextWriter
            For Each purlin As Purlin In Me
                purlin.Export(xmlTextWriter)
			Next purlin
		End With
    End Sub

    ''' <summary>
    ''' Uses the same running fold as PurlinList, one level down; an empty collection returns
    ''' Double.MaxValue here and Double.MinValue from the maximums.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each purlin As Purlin In Me
                min = Math.Min(min, purlin.MinimumXCoordinate_mm)
            Next purlin

            Return min
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each purlin As Purlin In Me
                min = Math.Min(min, purlin.MinimumYCoordinate_mm)
            Next purlin

            Return min
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim min As Double = Double.MaxValue

            For Each purlin As Purlin In Me
                min = Math.Min(min, purlin.MinimumZCoordinate_mm)
            Next purlin

            Return min
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each purlin As Purlin In Me
                max = Math.Max(max, purlin.MaximumXCoordinate_mm)
            Next purlin

            Return max
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each purlin As Purlin In Me
                max = Math.Max(max, purlin.MaximumYCoordinate_mm)
            Next purlin

            Return max
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim max As Double = Double.MinValue

            For Each purlin As Purlin In Me
                max = Math.Max(max, purlin.MaximumZCoordinate_mm)
            Next purlin

            Return max
        End Get
    End Property


    ''' <summary>
    ''' Positional access with the stored item cast back to Purlin.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Purlin
        Get
            Return DirectCast(List(index), Purlin)
        End Get
    End Property

    Public Function Add(ByVal value As Purlin) As Integer
        Return List.Add(value)
    End Function


End Class

''' <summary>
''' Read-only view of one Purlin for a property grid; the section fields are read through the
''' purlin's SectionSize, and each support member is shown by its id.
''' </summary>
<TypeConverter(GetType(PurlinUISort))> _
Public Class PurlinUIAdaptor
    Private _purlin As Purlin

    Public Sub New(ByVal purlin As Purlin)
        _purlin = purlin
    End Sub

    <DisplayName("Member ID")> _
    Public ReadOnly Property MemberId() As String
        Get
            Return _purlin.MemberId
        End Get
    End Property

    <DisplayName("Sheeting Dimension (mm)")> _
    Public ReadOnly Property SheetingDimension_mm() As Double
        Get
            Return _purlin.SheetingDimension_mm
        End Get
    End Property

    <DisplayName("Distance Along Member (mm)")> _
    Public ReadOnly Property DistanceAlongMember_mm() As Double
        Get
            Return _purlin.DistanceAlongMember_mm
        End Get
    End Property

    <DisplayName("Start Coordinates (mm)")> _
    Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return _purlin.StartCoordinates_mm
        End Get
    End Property

    <DisplayName("End Coordinates (mm)")> _
    Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return _purlin.EndCoordinates_mm
        End Get
    End Property

    <DisplayName("Section Name")> _
    Public ReadOnly Property SectionName() As String
        Get
            Return _purlin.SectionSize.SectionName
        End Get
    End Property

    <DisplayName("Manufacturer")> _
    Public ReadOnly Property Manufacturer() As String
        Get
            Return _purlin.SectionSize.Manufacturer
        End Get
    End Property

    <DisplayName("Range Name")> _
    Public ReadOnly Property RangeName() As String
        Get
            Return _purlin.SectionSize.RangeName
        End Get
    End Property

    <DisplayName("Purlin Start Support Member")> _
    Public ReadOnly Property PurlinStartSupportMemberID() As String
        Get
            ' The support object is matched by the exact name of its runtime type, so only these
            ' three types yield an id; any other type falls out of the Select and the getter
            ' returns Nothing.
            Dim innerValue As Object = _purlin.PurlinStartSupportMember
            If innerValue Is Nothing Then
                ' A missing support is shown as this message in the grid instead of an empty cell.
                Return "Unexpected Error: No support at Purlin start coordinates"
            Else
                Dim objectType As String = innerValue.GetType.ToString
                Select Case objectType
                    Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                        Dim rafter As Rafter = DirectCast(innerValue, Rafter)
                        Return rafter.MemberId
                    Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                        Dim hipRaker As HipRaker = DirectCast(innerValue, HipRaker)
                        Return hipRaker.MemberId
                    Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                        Dim jackRafter As JackRafter = DirectCast(innerValue, JackRafter)
                        Return jackRafter.MemberId
                End Select
            End If

        End Get
    End Property

    <DisplayName("Purlin End Support Member")> _
    Public ReadOnly Property PurlinEndSupportMemberID() As String
        Get
            ' Same type-name lookup as for the start support, applied to the purlin's end support.
            Dim innerValue As Object = _purlin.PurlinEndSupportMember
            If innerValue Is Nothing Then
                Return "Unexpected Error: No support at Purlin end coordinates"
            Else
                Dim objectType As String = innerValue.GetType.ToString
                Select Case objectType
                    Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                        Dim rafter As Rafter = DirectCast(innerValue, Rafter)
                        Return rafter.MemberId
                    Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                        Dim hipRaker As HipRaker = DirectCast(innerValue, HipRaker)
                        Return hipRaker.MemberId
                    Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                        Dim jackRafter As JackRafter = DirectCast(innerValue, JackRafter)
                        Return jackRafter.MemberId
                End Select
            End If


        End Get

    End Property

    <DisplayName("Back of web on left")> _
    Public ReadOnly Property BackOfWebOnLeft() As Boolean
        Get
            Return _purlin.BackOfWebOnLeft
        End Get
    End Property

    <DisplayName("Plan Slope (degrees)")> _
    Public ReadOnly Property PlanSlope_degrees() As Double
        Get
            Return _purlin.PlanSlope_degrees()
        End Get
    End Property

    <DisplayName("Plan Angle (degrees)")> _
    Public ReadOnly Property PlanAngle_degrees() As Double
        Get
            Return _purlin.PlanAngle_degrees()
        End Get
    End Property

End Class

''' <summary>
''' Adaptor property names in display order, handed to BaseSorter through SortOrder.
''' </summary>
Friend Class PurlinUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"MemberId", _
                                  "SheetingDimension_mm", _
                                  "DistanceAlongMember_mm", _
                                  "StartCoordinates_mm", _
                                  "EndCoordinates_mm", _
                                  "SectionName", _
                                  "Manufacturer", _
                                  "RangeName", _
                                  "PurlinStartSupportMemberID", _
                                  "PurlinEndSupportMemberID"}
    End Sub
End Class

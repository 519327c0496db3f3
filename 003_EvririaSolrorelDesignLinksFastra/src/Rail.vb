Option Explicit On
Option Strict On

Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Keeps the rails that hang on one supporting frame member and moves them to and from the exchange
''' XML. MemberRailList holds the parent member id, a Rails collection and a Sleeves collection. Its
''' Import reads the ParentId attribute and hands the whole child node list to both collections, and
''' its Export writes all three back inside one MemberRailList element. Setting ParentMemberId to a
''' new value looks it up in the rafter, hip raker and jack rafter lists reached through
''' Parent.Parent.FrameGeometry. Rail holds one rail's dimensions, end coordinates, section and
''' linked members, and MemberRailList takes its coordinate bounds from Rails.
''' </summary>
Public Class MemberRailList
	''' <summary>
	''' Owning RailList; the ParentMemberId setter reaches the frame geometry through it, so it must
	''' be set before that setter runs.
	''' </summary>
	Private _parent As RailList
    ''' <summary>
    ''' Resolved supporting member: a Rafter, HipRaker or JackRafter whose MemberId matches, or
    ''' Nothing when no list holds that id.
    ''' </summary>
    Private _parentMember As Object
	''' <summary>
	''' Import writes this field directly, so reading the id from XML does not resolve ParentMember.
	''' </summary>
	Private _parentMemberId As String

	Public Property Parent() As RailList
		Get
			Return _parent
		End Get
		Set(ByVal Value As RailList)
			_parent = Value
		End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until the ParentMemberId setter has run with a new id; Import alone never
    ''' fills it.
    ''' </summary>
    Public ReadOnly Property ParentMember() As Object
        Get
            Return _parentMember
        End Get
    End Property

    Public Property ParentMemberId() As String
		Get
			Return _parentMemberId
		End Get
		Set(ByVal Value As String)
            ' Assigning the id that is already held skips the search, so ParentMember keeps its
            ' earlier result.
            If Value <> _parentMemberId Then
                _parentMemberId = Value

                ' Needs both Parent and Parent.Parent to be set; that chain supplies the
                ' FrameGeometry whose member lists are searched.
                Dim fg As FrameGeometry = _parent.Parent.FrameGeometry
                ' Cleared first so that an id with no match leaves ParentMember as Nothing rather
                ' than the previously found member.
                _parentMember = Nothing

                ' Rafters are searched first, then hip rakers, then jack rafters, and the first
                ' match wins, so an id found in more than one list resolves to the member in the
                ' earlier list.
                For Each rafter As Rafter In fg.RafterList
                    If rafter.MemberId = _parentMemberId Then
                        _parentMember = rafter
                        Exit For
                    End If
                Next rafter

                ' Each later search runs only when the earlier lists gave no match.
                If _parentMember Is Nothing Then
                    For Each hiprafter As HipRaker In fg.HipRakerList
                        If hiprafter.MemberId = _parentMemberId Then
                            _parentMember = hiprafter
                            Exit For
                        End If
                    Next hiprafter
                End If

                If _parentMember Is Nothing Then
                    For Each jackrafter As JackRafter In fg.JackRafterList
                        If jackrafter.MemberId = _parentMemberId Then
                            _parentMember = jackrafter
                            Exit For
                        End If
                    Next jackrafter
                End If

            End If
		End Set
	End Property

	Private _rails As Rails
	Public Property Rails() As Rails
		Get
			Return _rails
		End Get
		Set(ByVal Value As Rails)
			_rails = Value
		End Set
	End Property

    Private _sleeves As Sleeves
    Public Property Sleeves() As Sleeves
        Get
            Return _sleeves
        End Get
        Set(ByVal Value As Sleeves)
            _sleeves = Value
        End Set
    End Property

    ''' <summary>
    ''' Both collections are created up front so Import and Export can use them at once; only the
    ''' rail collection gets a back-reference to this object.
    ''' </summary>
    Public Sub New()
        _rails = New Rails
        _rails.Parent = Me

        _sleeves = New Sleeves

    End Sub

	''' <summary>
	''' Only the ParentId attribute is read and any other attribute is ignored; the whole child node
	''' list is passed unchanged to both Rails.Import and Sleeves.Import.
	''' </summary>
	Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
		'Import attributes
        For Each sourceAttribute As XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "ParentId"
                        ' Set on the field rather than the property, so no member lookup happens
                        ' during import.
                        _parentMemberId = sourceAttribute.InnerText
                End Select
            End With
        Next sourceAttribute

		'Import rail list
		_rails.Import(sourceNodes)

        'Import sleeves
        _sleeves.Import(sourceNodes)

    End Sub

	''' <summary>
	''' Writes one MemberRailList element holding the ParentId attribute, then the rail entries,
	''' then the sleeves, and closes it after both collections have written.
	''' </summary>
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
		With xmlTextWriter
			.WriteStartElement("MemberRailList", Nothing)
			.WriteAttributeString("ParentId", _parentMemberId)

			_rails.Export(xmlTextWriter)

            _sleeves.Export(xmlTextWriter)

            .WriteEndElement()
		End With
	End Sub

    ''' <summary>
    ''' Bounds come straight from the rail collection; the five properties below follow the same
    ''' pattern for the other axes and the maximums.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Return _rails.MinimumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return _rails.MinimumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return _rails.MinimumZCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return _rails.MaximumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return _rails.MaximumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return _rails.MaximumZCoordinate_mm
        End Get
    End Property

End Class

''' <summary>
''' Wraps a MemberRailList for a property grid and exposes only its parent id, read-only; the type
''' converter supplies the property order.
''' </summary>
<TypeConverter(GetType(MemberRailListUISort))> _
Public Class MemberRailListUIAdaptor
    Private _memberRailList As MemberRailList

    Public Sub New(ByVal memberRailList As MemberRailList)
        _memberRailList = memberRailList
    End Sub

    <DisplayName("Parent Member ID")> _
    Public ReadOnly Property ParentMemberId() As String
        Get
            Return _memberRailList.ParentMemberId
        End Get
    End Property
End Class

''' <summary>
''' Gives BaseSorter the adaptor's single property name as its sort order.
''' </summary>
Friend Class MemberRailListUISort
    Inherits BaseSorter
    Public Sub New()
        SortOrder = New String() {"ParentMemberId"}
    End Sub
End Class


''' <summary>
''' One rail: its id, sheeting dimension, position along the supporting member, end coordinates,
''' section, and linked support, stay and anti-sag data, each read from and written to XML.
''' </summary>
Public Class Rail
	Private _parent As Rails
	Public Property Parent() As Rails
		Get
			Return _parent
		End Get
		Set(ByVal Value As Rails)
			_parent = Value
		End Set
	End Property

	Private _memberId As String
	Public Property MemberId() As String
		Get
			Return _memberId
		End Get
		Set(ByVal Value As String)
			_memberId = Value
		End Set
    End Property

    Private _sheetingDimension_mm As Double
    Public Property SheetingDimension_mm() As Double
        Get
            Return _sheetingDimension_mm
        End Get
        Set(ByVal Value As Double)
            _sheetingDimension_mm = Value
        End Set
    End Property

    Private _distanceAlongMember_mm As Double
	Public Property DistanceAlongMember_mm() As Double
		Get
			Return _distanceAlongMember_mm
		End Get
		Set(ByVal Value As Double)
			_distanceAlongMember_mm = Value
		End Set
	End Property

	Private _startCoordinates_mm As Coordinates
	Public Property StartCoordinates_mm() As Coordinates
		Get
			Return _startCoordinates_mm
		End Get
		Set(ByVal Value As Coordinates)
			_startCoordinates_mm = Value
		End Set
	End Property

	Private _endCoordinates_mm As Coordinates
	Public Property EndCoordinates_mm() As Coordinates
		Get
			Return _endCoordinates_mm
		End Get
		Set(ByVal Value As Coordinates)
			_endCoordinates_mm = Value
		End Set
	End Property

    Private _sectionSize As SectionSize
    Public Property SectionSize() As SectionSize
        Get
            Return _sectionSize
        End Get
        Set(ByVal Value As SectionSize)
            _sectionSize = Value
        End Set
    End Property

    Private _supportMembers As SupportMembers
    Public Property SupportMembers() As SupportMembers
        Get
            Return _supportMembers
        End Get
        Set(ByVal Value As SupportMembers)
            _supportMembers = Value
        End Set
    End Property

    Private _stayMembers As StayMembers
    Public Property StayMembers() As StayMembers
        Get
            Return _stayMembers
        End Get
        Set(ByVal Value As StayMembers)
            _stayMembers = Value
        End Set
    End Property

    Private _antiSagComponents As AntiSagComponents
	Public Property AntiSagComponents() As AntiSagComponents
		Get
			Return _antiSagComponents
		End Get
		Set(ByVal Value As AntiSagComponents)
			_antiSagComponents = Value
		End Set
	End Property

    ''' <summary>
    ''' Every child object is created here so that Import fills them in place and Export always has
    ''' an object to write; only SupportMembers gets a back-reference to this rail.
    ''' </summary>
    Public Sub New()
        _startCoordinates_mm = New Coordinates
        _endCoordinates_mm = New Coordinates
        _sectionSize = New SectionSize

        _supportMembers = New SupportMembers
        _supportMembers.Parent = Me

        _stayMembers = New StayMembers

        _antiSagComponents = New AntiSagComponents

    End Sub

    ''' <summary>
    ''' Attributes carry the id and the two numeric dimensions, while child elements fill the
    ''' coordinate, section and linked-member objects; names not listed in either Select are
    ''' skipped.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        'Import attributes
        For Each sourceAttribute As XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "Id"
                        _memberId = .InnerText

                    Case "SheetingDim"
                        ' CDbl converts the attribute text, so a value that is not numeric makes
                        ' the import throw.
                        _sheetingDimension_mm = CDbl(.InnerText)

                    Case "DistAlongMember"
                        _distanceAlongMember_mm = CDbl(.InnerText)

                End Select
            End With
        Next sourceAttribute

        'Import child elements
        For Each sourceNode As XmlNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "StartCoords"
                        _startCoordinates_mm.Import(.Attributes)

                    Case "EndCoords"
                        _endCoordinates_mm.Import(.Attributes)

                    Case "SectionSize"
                        _sectionSize.Import(.Attributes)

                    ' Each SupportMemberId element is passed on separately, so a rail can list
                    ' several supports with one element per id; stay members work the same way.
                    Case "SupportMemberId"
                        _supportMembers.Import(.InnerText)

                    Case "StayMemberId"
                        _stayMembers.Import(.InnerText)

                    Case "AntiSagComponents"
                        _antiSagComponents.Import(.Attributes)

                End Select
            End With
        Next sourceNode

    End Sub

    ''' <summary>
    ''' Writes one Rails element per rail; the StartCoords and EndCoords elements are opened and
    ''' closed here around Coordinates.Export, under the same names that Import matches when
    ''' reading.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
		With xmlTextWriter
			.WriteStartElement("Rails", Nothing)
			.WriteAttributeString("Id", _memberId)
			.WriteAttributeString("SheetingDim", _sheetingDimension_mm.ToString)
            .WriteAttributeString("DistAlongMember", _distanceAlongMember_mm.ToString)

			'Write start Coords
			.WriteStartElement("StartCoords", Nothing)
			_startCoordinates_mm.Export(xmlTextWriter)
			.WriteEndElement()

			'Write end Coords
			.WriteStartElement("EndCoords", Nothing)
			_endCoordinates_mm.Export(xmlTextWriter)
			.WriteEndElement()

            _sectionSize.Export(xmlTextWriter)

            _supportMembers.Export(xmlTextWriter)

            _stayMembers.Export(xmlTextWriter)

            _antiSagComponents.Export(xmlTextWriter)

            .WriteEndElement()
        End With

    End Sub

    ''' <summary>
    ''' Each bound compares the two endpoints on one axis; with a start x of 1200 and an end x of
    ''' 300, the minimum is 300 and the maximum is 1200.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return Math.Min(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.x, _endCoordinates_mm.x)
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.y, _endCoordinates_mm.y)
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return Math.Max(_startCoordinates_mm.z, _endCoordinates_mm.z)
        End Get
    End Property

End Class

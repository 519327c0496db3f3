Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization

Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Geometry

''' <summary>
''' Groups the purlins and sleeves that sit on one supporting roof member and links them to that
''' member in the frame geometry. Setting ParentMemberId, directly or while importing the
''' ParentId attribute, looks the member up among rafters, hip rakers and jack rafters and
''' stores the match in ParentMember. The slope functions then branch on that member's concrete
''' type, and the bounding coordinates come straight from the purlins. Parent must be set first,
''' because the lookup reaches the geometry through Parent.Parent.
''' </summary>
Public Class MemberPurlinList

    Private _parent As PurlinList
    ''' <summary>
    ''' Holds a Rafter, HipRaker or JackRafter, or Nothing when the id matched none of them.
    ''' </summary>
    Private _parentMember As Object
    Private _parentMemberId As String
    Private _purlins As Purlins
    Private _sleeves As Sleeves


#Region "Constructor"

    Public Sub New()
        _purlins = New Purlins
        ' The purlins get a back-reference to this group; the sleeves get none.
        _purlins.Parent = Me


        _sleeves = New Sleeves
    End Sub

#End Region

#Region "Properties"

    Public Property Parent As PurlinList
        Get
            Return _parent
        End Get
        Set(value As PurlinList)
            _parent = value
        End Set
    End Property

    Public ReadOnly Property ParentMember As Object
        Get
            Return _parentMember
        End Get
    End Property

    Public Property ParentMemberId As String
        Get
            Return _parentMemberId
        End Get
        Set(value As String)

            ' The lookup runs only when the id changes, so setting the same id again does not
            ' pick up later geometry edits. Under VB string comparison Nothing equals an empty
            ' string, so setting an empty id on a new group skips the lookup entirely.
            If value <> _parentMemberId Then
                _parentMemberId = value

                With _parent.Parent.FrameGeometry

                    ' The member is cleared first so that a match from a previous id cannot
                    ' survive a search that finds nothing.
                    _parentMember = Nothing

                    Dim rafterItem As Rafter
                    For Each rafterItem In .RafterList
                        If rafterItem.MemberId = _parentMemberId Then
                            _parentMember = rafterItem
                            Exit For
                        End If
                    Next

                    ' Rafters are searched before hip rakers, and hip rakers before jack
                    ' rafters, with the first match winning. An id shared by a rafter and a
                    ' jack rafter therefore resolves to the rafter.
                    If _parentMember Is Nothing Then
                        Dim hipRakerItem As HipRaker
                        For Each hipRakerItem In .HipRakerList
                            If hipRakerItem.MemberId = _parentMemberId Then
                                _parentMember = hipRakerItem
                                Exit For
                            End If
                        Next
                    End If

                    If _parentMember Is Nothing Then
                        Dim jackRafterItem As JackRafter
                        For Each jackRafterItem In .JackRafterList
                            If jackRafterItem.MemberId = _parentMemberId Then
                                _parentMember = jackRafterItem
                                Exit For
                            End If
                        Next
                    End If

                End With

            End If


        End Set
    End Property

    Public Property Purlins As Purlins
        Get
            Return _purlins
        End Get
        Set(value As Purlins)
            _purlins = value
        End Set
    End Property

    Public Property Sleeves As Sleeves
        Get
            Return _sleeves
        End Get
        Set(value As Sleeves)
            _sleeves = value
        End Set
    End Property

#End Region

#Region "Import"

    Friend Sub Import(parent As PurlinList,
                      sourceAttributes As XmlAttributeCollection,
                      sourceNodes As XmlNodeList)

        Dim sourceAttribute As XmlAttribute
        For Each sourceAttribute In sourceAttributes

            With sourceAttribute

                Select Case .Name
                    ' ParentId is the only attribute read and any others are ignored. Setting
                    ' the id here runs the member lookup before the purlins and sleeves are
                    ' read.
                    Case "ParentId" : ParentMemberId = .InnerText

                End Select

            End With

        Next

        ' The purlins receive this group as their owner, and both collections read from the
        ' same child node list.
        _purlins.Import(Me, sourceNodes)
        _sleeves.Import(sourceNodes)

    End Sub

    Public Sub Export(xmlTextWriter As XmlTextWriter)

        With xmlTextWriter

            .WriteStartElement("MemberPurlinList", Nothing)

            ' This attribute name matches the one Import reads, so an exported group imports
            ' back with the same parent id.
            .WriteAttributeString("ParentId", _parentMemberId)

            _purlins.Export(xmlTextWriter)

            _sleeves.Export(xmlTextWriter)

            .WriteEndElement()

        End With

    End Sub

#End Region

#Region "Calculation"

    ''' <summary>
    ''' The bounds come only from the purlins; the sleeves play no part.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm As Double
        Get
            Return _purlins.MinimumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm As Double
        Get
            Return _purlins.MinimumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm As Double
        Get
            Return _purlins.MinimumZCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm As Double
        Get
            Return _purlins.MaximumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm As Double
        Get
            Return _purlins.MaximumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm As Double
        Get
            Return _purlins.MaximumZCoordinate_mm
        End Get
    End Property

    Public Function SupportSlope_degrees() As Double

        Dim heightDifference_mm As Double
        Dim widthDifference_mm As Double

        ' The branch is chosen by the full type name string, so a namespace rename or a
        ' subclass would match no case. ParentMember must already be resolved, because calling
        ' GetType on Nothing throws.
        Select Case _parentMember.GetType.ToString
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"

                Dim rafterMember As Rafter = CType(ParentMember, Rafter)
                heightDifference_mm = rafterMember.EndCoordinates_mm.z - rafterMember.StartCoordinates_mm.z
                widthDifference_mm = rafterMember.EndCoordinates_mm.y - rafterMember.StartCoordinates_mm.y

            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"

                Dim hipRakerMember As HipRaker = CType(ParentMember, HipRaker)
                heightDifference_mm = hipRakerMember.EndCoordinates_mm.z - hipRakerMember.StartCoordinates_mm.z
                widthDifference_mm = hipRakerMember.EndCoordinates_mm.y - hipRakerMember.StartCoordinates_mm.y

            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"

                Dim jackRafterMember As JackRafter = CType(ParentMember, JackRafter)
                heightDifference_mm = jackRafterMember.EndCoordinates_mm.z - jackRafterMember.StartCoordinates_mm.z
                ' Jack rafters measure their run along x, while rafters and hip rakers use y.
                widthDifference_mm = jackRafterMember.EndCoordinates_mm.x - jackRafterMember.StartCoordinates_mm.x

        End Select

        ' The slope is atan(rise / run) converted to degrees: a 500 mm rise over a 5000 mm run
        ' gives atan(0.1), about 5.71 degrees. A zero run with a non-zero rise gives plus or
        ' minus 90 degrees. An unmatched type leaves both differences at 0, and 0/0 gives NaN.
        Return Math.Atan(heightDifference_mm / widthDifference_mm) * (180 / Math.PI)


    End Function

    Public Function AlongSlope_degrees() As Double

        Select Case _parentMember.GetType.ToString
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                ' This returns the member's own along-slope value. If no case matches, the
                ' function ends without Return and gives 0.
                Return CType(ParentMember, Rafter).AlongSlope_degrees
            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Return CType(ParentMember, HipRaker).AlongSlope_degrees
            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Return CType(ParentMember, JackRafter).AlongSlope_degrees
        End Select

    End Function

    Public Function AcrossSlope_degrees() As Double

        Select Case _parentMember.GetType.ToString
            Case "Evriria.Solrorel.Design.Links.Fastrak.Rafter"
                ' This uses the same dispatch as AlongSlope_degrees, with the same 0 result
                ' for an unmatched type.
                Return CType(ParentMember, Rafter).AcrossSlope_degrees
            Case "Evriria.Solrorel.Design.Links.Fastrak.HipRaker"
                Return CType(ParentMember, HipRaker).AcrossSlope_degrees
            Case "Evriria.Solrorel.Design.Links.Fastrak.JackRafter"
                Return CType(ParentMember, JackRafter).AcrossSlope_degrees
        End Select

    End Function

#End Region

End Class

#Region "MemberPurlinListUIAdaptor"
''' <summary>
''' Shows a purlin group in the property grid as just its parent member id, ordered by
''' MemberPurlinListUISort.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MemberPurlinListUISort))>
Public Class MemberPurlinListUIAdaptor

    Private _memberPurlinList As MemberPurlinList


    Public Sub New(memberPurlinList As MemberPurlinList)
        _memberPurlinList = memberPurlinList
    End Sub


#Region "ParentMemberId"

    <DisplayName("Parent Member ID")>
    Public ReadOnly Property ParentMemberId As String
        Get
            Return _memberPurlinList.ParentMemberId
        End Get
    End Property

#End Region

End Class
#End Region

#Region "MemberPurlinListUISort"
Friend Class MemberPurlinListUISort
    Inherits BaseSorter

    Public Sub New()

        ' The single property is listed by its exact name.
        Me.SortOrder = New String() {"ParentMemberId"}

    End Sub

End Class
#End Region

Imports Evriria.Solrorel.Design.Projects

Imports System.Xml

''' <summary>
''' Ties a support member ID to the rafter, hip raker or jack rafter object with that ID, found
''' through the owning collection's parent.
''' </summary>
Public Class SupportMember

    Private _parent As SupportMembers
    ''' <summary>
    ''' Holds either Nothing or the matched Rafter, HipRaker or JackRafter; it is typed Object
    ''' because the three lists hold different types.
    ''' </summary>
    Private _member As Object
    Private _memberId As String

    Public Property Parent() As SupportMembers
        Get
            Return _parent
        End Get
        Set(ByVal value As SupportMembers)
            _parent = value
        End Set
    End Property

    Public ReadOnly Property Member() As Object
        Get
            Return _member
        End Get
    End Property

    Public Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal value As String)

            ' The lookup runs only when the ID changes, so setting the same ID again leaves
            ' Member as it was.
            If value <> _memberId Then
                _memberId = value

                Dim geometry As FrameGeometry

                ' Parent must be set before the ID, since its owner's full type name picks the
                ' cast; a subclass of Purlin, Rail or EavesBeam would not match these strings.
                Dim type As String = _parent.Parent.GetType.ToString
                If type = "Evriria.Solrorel.Design.Links.Fastrak.Purlin" Then
                    geometry = CType(_parent.Parent, Purlin).Parent.Parent.Parent.Parent.FrameGeometry
                ElseIf type = "Evriria.Solrorel.Design.Links.Fastrak.Rail" Then
                    geometry = CType(_parent.Parent, Rail).Parent.Parent.Parent.Parent.FrameGeometry
                ElseIf type = "Evriria.Solrorel.Design.Links.Fastrak.EavesBeam" Then
                    geometry = CType(_parent.Parent, EavesBeam).Parent.Parent.Parent.Parent.FrameGeometry
                End If

                With geometry

                    ' Cleared first, so an ID found in none of the lists leaves Member as
                    ' Nothing rather than the previous match.
                    _member = Nothing
                    ' Searches rafters, then hip rakers, then jack rafters; the first match
                    ' wins, so an ID shared by a rafter and a jack rafter resolves to the
                    ' rafter.
                    For Each candidate As Rafter In .RafterList
                        If candidate.MemberId = _memberId Then
                            _member = candidate
                            Exit For
                        End If
                    Next

                    If _member Is Nothing Then
                        For Each candidate As HipRaker In .HipRakerList
                            If candidate.MemberId = _memberId Then
                                _member = candidate
                                Exit For
                            End If
                        Next
                    End If

                    If _member Is Nothing Then
                        For Each candidate As JackRafter In .JackRafterList
                            If candidate.MemberId = _memberId Then
                                _member = candidate
                                Exit For
                            End If
                        Next
                    End If

                End With

            End If

        End Set
    End Property

End Class

Public Class SupportMembers

    Inherits CollectionBase
    ''' <summary>
    ''' Typed Object; SupportMember.MemberId expects a Purlin, Rail or EavesBeam here.
    ''' </summary>
    Private _parent As Object

    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    ''' <summary>
    ''' Splits the text the same way as the stay list; Parent is assigned before MemberId
    ''' because the setter reads it to reach the frame geometry.
    ''' </summary>
    Friend Sub Import(ByVal innerText As String)

        Dim values As String() = Split(innerText.Trim, " ")

        For Each value In values

            Dim s As New SupportMember
            s.Parent = Me
            s.MemberId = value
            Add(s)

        Next

    End Sub

    ''' <summary>
    ''' Writes an element only when there are items, with each ID followed by a space that
    ''' Import's trim removes.
    ''' </summary>
    Public Sub [Export](ByVal xmlTextWriter As XmlTextWriter)

        If Count > 0 Then
            Dim value As String = ""


            For Each item As SupportMember In Me
                value &= item.MemberId & " "

            Next

            xmlTextWriter.WriteElementString("SupportMemberId", value)

        End If

    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As SupportMember
        Get
            Return DirectCast(List(index), SupportMember)
        End Get
    End Property
    Function Add(ByVal value As SupportMember) As Integer
        Return (List.Add(value))
    End Function

End Class

Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections

Imports System.Xml

''' <summary>
''' Holds one stay member ID as plain text; nothing here resolves it to a frame member.
''' </summary>
Public Class StayMember

    Private _memberId As String

    Property MemberId() As String
        Get
            Return _memberId
        End Get
        Set(ByVal value As String)
            _memberId = value
        End Set
    End Property

End Class

''' <summary>
''' Typed wrapper over CollectionBase; items are stored in List and cast back by the indexer.
''' </summary>
Public Class StayMembers
    Inherits CollectionBase
    Default Public ReadOnly Property Item(ByVal index As Integer) As StayMember
        Get
            Return DirectCast(List(index), StayMember)
        End Get
    End Property

    Public Function Add(ByVal value As StayMember) As Integer
        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' Trims the text and splits it on single spaces, so "A B " gives A and B, while two spaces
    ''' in a row give an empty ID.
    ''' </summary>
    Friend Sub Import(ByVal innerText As String)

        Dim values As String() = Split(innerText.Trim, " ")

        For Each value In values

            Dim s As New StayMember
            s.MemberId = value
            Add(s)

        Next

    End Sub

    ''' <summary>
    ''' Writes nothing when empty; otherwise each ID is followed by a space, so A and B become
    ''' "A B ", which Import trims back.
    ''' </summary>
    Public Sub [Export](ByVal xmlTextWriter As XmlTextWriter)

        If Count > 0 Then
            Dim value As String = ""


            For Each item As StayMember In Me
                value &= item.MemberId & " "

            Next

            xmlTextWriter.WriteElementString("StayMemberId", value)

        End If

    End Sub

End Class

''' <summary>
''' Property-grid view of a beam group that shows only its parent member id, read from the group
''' each time it is asked for.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MemberBeamListUISort))> Public Class MemberBeamListUIAdaptor


#Region "Members"
    Private _memberBeamList As MemberBeamList
#End Region

    <System.ComponentModel.DisplayName("Parent Member ID")> Public ReadOnly Property ParentMemberId() As String
        Get
            Return _memberBeamList.ParentMemberId

        End Get
    End Property

#Region "Public Constructors"

    Public Sub New(ByVal memberBeamList As MemberBeamList)
        _memberBeamList = memberBeamList
    End Sub
#End Region


End Class

#Region "Comparers"

Friend Class MemberBeamListUISort
    Inherits BaseSorter

    Public Sub New()
        ' Holds a single name because ParentMemberId is the only property this adaptor shows.
        SortOrder = New String() {"ParentMemberId"}
    End Sub


End Class

#End Region

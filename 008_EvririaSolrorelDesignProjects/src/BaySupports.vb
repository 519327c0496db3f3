''' <summary>
''' Typed list of the supports in one bay. Items enter through Add, which points each one's Parent
''' back at this collection.
''' </summary>
Public Class BaySupports
	Inherits CollectionBase

#Region "Fields"
	Private _parent As Object = Nothing
#End Region

#Region "Constructors"
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(parent As Object)
		Me.New()
		_parent = parent
	End Sub
#End Region

#Region "Properties"
  ''' <summary>
  ''' Kept out of XML serialization, so the back-reference to the owner is not written out.
  ''' </summary>
  <Xml.Serialization.XmlIgnore()> _
  Public Property Parent() As Object
    Get
      Return _parent
    End Get
    Set(value As Object)
      _parent = value
    End Set
  End Property
#End Region

#Region "Other Read-only Properties"
  Public ReadOnly Property NextUniqueColumnID As String
    Get
      ' Columns are numbered on their own: the result is the highest column MemberID plus one. IDs
      ' 1, 3 and 2 give "4", gaps are never refilled, and a bay with no columns gives "1". The
      ' empty MemberID of a column copy left out of the plan view and the transfer counts as 0.
      Dim nextID As Integer = 0
      Dim val As BaySupport
      For Each val In Me
        With val
          If .SupportType = BaySupport.SupportTypes.Column Then
            If Conversion.Val(.MemberID) > nextID Then
              nextID = CInt(Conversion.Val(.MemberID))
            End If
          End If
        End With
      Next
      NextUniqueColumnID = (nextID + 1).ToString
    End Get
  End Property
  Public ReadOnly Property NextUniqueRafterID As String
    Get
      ' Rafters use the same scheme, numbered independently of the columns.
      Dim nextID As Integer = 0
      Dim val As BaySupport
      For Each val In Me
        With val
          If .SupportType = BaySupport.SupportTypes.Rafter Then
            If CInt(.MemberID) > nextID Then
              nextID = CInt(.MemberID)
            End If
          End If
        End With
      Next
      NextUniqueRafterID = (nextID + 1).ToString()
    End Get
  End Property
#End Region

	Default Public ReadOnly Property Item(index As Integer) As BaySupport
		Get
			Return CType(List(index), BaySupport)
		End Get
	End Property
	Public Function Add(value As BaySupport) As Integer
		value.Parent = Me
    Return List.Add(value)
	End Function
	Public Sub Remove(obj As BaySupport)
		List.Remove(obj)
	End Sub

End Class

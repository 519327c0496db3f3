Imports System.ComponentModel

''' <summary>
''' The TypeConverter attribute names the sorter that fixes the property order shown in the
''' grid.
''' </summary>
<TypeConverter(GetType(EavesBeamSectionsUISort))> _
Public Class EavesBeamSectionsUIAdaptor
	Private _eavesBeamSections As EavesBeamSections

	<DisplayName("Eaves Beam Count")> _
	Public ReadOnly Property Count() As Integer
		Get
			' If the adaptor was built with Nothing, this read throws NullReferenceException.
			Return Me._eavesBeamSections.Count
		End Get

	End Property

	Public Sub New(ByVal eavesBeamSections As EavesBeamSections)
		Me._eavesBeamSections = eavesBeamSections


	End Sub

End Class

Friend Class EavesBeamSectionsUISort
	Inherits BaseSorter

	Public Sub New()
		' The entry must match the property name Count, not its caption.
		SortOrder = New String() {"Count"}


	End Sub
End Class

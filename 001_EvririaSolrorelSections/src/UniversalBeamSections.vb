Imports System.Collections
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema

#Region " Section class "
''' <summary>
''' Adds nothing to UniversalSection. It exists to give the beam collection its own element
''' type.
''' </summary>
Public Class UniversalBeamSection
	Inherits Evriria.Solrorel.Sections.UniversalSection
End Class
#End Region

#Region " Sections collection class "
''' <summary>
''' Typed list of beam sections built on CollectionBase. It carries a loosely typed Parent that
''' Sections sets to itself.
''' </summary>
Public Class UniversalBeamSections
	Inherits CollectionBase

#Region " Private storage "
	Private _parent As Object = Nothing
#End Region

#Region " Public Properties "
	''' <summary>
	''' Excluded from XmlSerializer output, since it points back at the owning Sections.
	''' </summary>
	<XmlIgnoreAttribute()> Public Property Parent() As Object
		Get
			Return _parent
		End Get
		Set(ByVal value As Object)
			_parent = value
		End Set
	End Property
#End Region

#Region " Public Interface "
	Default Public ReadOnly Property Item(ByVal index As Integer) As UniversalBeamSection
		Get
			' The cast expects every stored item to be a UniversalBeamSection. An out-of-range
			' index throws from the underlying list.
			Return CType(List.Item(index), Evriria.Solrorel.Sections.UniversalBeamSection)
		End Get
	End Property
	''' <summary>
	''' Linear scan that returns the first section whose SectionReference equals the argument.
	''' With duplicate references, later entries are never found, and Nothing is returned when
	''' none match.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal sectionReference As String) As UniversalBeamSection
		Get
			For Each section As UniversalBeamSection In Me
				If section.SectionReference = sectionReference Then
					Return section
				End If
			Next
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' No duplicate check is made. The return value is the new item's index in the list.
	''' </summary>
	Public Function Add(ByVal value As UniversalBeamSection) As Integer
		Return List.Add(value)
	End Function
#End Region

#Region " Constructor "
	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' Chains to the parameterless constructor, then records the owner.
	''' </summary>
	Public Sub New(ByVal parent As Object)
		Me.New()
		_parent = parent
	End Sub
#End Region

#Region " Import "
	''' <summary>
	''' Each node in the list becomes one new section, built from that node's own child nodes
	''' and appended. Importing the same nodes twice therefore doubles the entries.
	''' </summary>
	Friend Sub Import(ByVal sourceNodes As XmlNodeList)
		For Each Node As XmlNode In sourceNodes
			With Node
				Dim beamSection As New UniversalBeamSection
				beamSection.Import(.ChildNodes)
				Add(beamSection)
			End With
		Next
	End Sub
#End Region

#Region " Export "
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
		' An empty collection writes no element at all, so Sections.Import later finds no
		' UniversalBeamSections node and leaves the list empty.
		If Count > 0 Then
			With xmlTextWriter
				.WriteStartElement("UniversalBeamSections")
				Dim beamSection As UniversalBeamSection
				For Each beamSection In Me
					beamSection.Export(xmlTextWriter)
				Next
				.WriteEndElement()
			End With
		End If
	End Sub
#End Region

End Class
#End Region

''' <summary>
''' Shows the beam count as one read-only grid row.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(UniversalBeamSectionsUISort))> Public Class UniversalBeamSectionsUIAdaptor

#Region " Private Storage "
	Private _universalBeamSections As UniversalBeamSections

#End Region

#Region " Public Properties "

	<DisplayName("Universal Beam Count")> Public ReadOnly Property Count() As Integer
		Get
			Return _universalBeamSections.Count
		End Get
	End Property

#End Region

#Region " Constructor "
	Public Sub New(ByVal universalBeamSections As UniversalBeamSections)
		_universalBeamSections = universalBeamSections
	End Sub
#End Region

End Class
Friend Class UniversalBeamSectionsUISort
	Inherits BaseSorter

	Public Sub New()
		MyBase.SortOrder = New String() {"Count"}
	End Sub
End Class

''' <summary>
''' Edits pass straight through to the wrapped section object, so changes made in the grid alter
''' the catalogue entry itself.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(UniversalBeamSectionUISort))> Public Class UniversalBeamSectionUIAdaptor

#Region " Private Storage "
	Private _universalBeamSection As UniversalBeamSection
#End Region

#Region " Public Properties "
	<DisplayName("Section Reference"), System.ComponentModel.Description("This section's reference")> Public Property SectionReference() As String
		Get
			Return _universalBeamSection.SectionReference
		End Get
		Set(ByVal value As String)
			' The reference is assigned only when it actually differs from the current value.
			If _universalBeamSection.SectionReference <> value Then
				_universalBeamSection.SectionReference = value
			End If
		End Set
	End Property
	<DisplayName("Section Depth (mm)")> Public Property SectionDepth_mm() As Single
		Get
			Return _universalBeamSection.SectionDepth_mm
		End Get
		Set(ByVal value As Single)
			_universalBeamSection.SectionDepth_mm = value
		End Set
	End Property
	<DisplayName("Flange Width (mm)")> Public Property FlangeWidth_mm() As Single
		Get
			Return _universalBeamSection.FlangeWidth_mm
		End Get
		Set(ByVal value As Single)
			_universalBeamSection.FlangeWidth_mm = value
		End Set
	End Property
	<DisplayName("Flange Thickness (mm)")> Public Property FlangeThickness_mm() As Single
		Get
			Return _universalBeamSection.FlangeThickness_mm
		End Get
		Set(ByVal value As Single)
			_universalBeamSection.FlangeThickness_mm = value
		End Set
	End Property
	<DisplayName("Web Thickness (mm)")> Public Property WebThickness_mm() As Single
		Get
			Return _universalBeamSection.WebThickness_mm
		End Get
		Set(ByVal value As Single)
			_universalBeamSection.WebThickness_mm = value
		End Set
	End Property
	<DisplayName("Root Radius (mm)")> Public Property RootRadius_mm() As Single
		Get
			Return _universalBeamSection.RootRadius_mm
		End Get
		Set(ByVal value As Single)
			_universalBeamSection.RootRadius_mm = value
		End Set
	End Property

#End Region

#Region " Constructor "
	Public Sub New(ByVal universalBeamSection As UniversalBeamSection)
		_universalBeamSection = universalBeamSection
	End Sub
#End Region

End Class
Friend Class UniversalBeamSectionUISort
	Inherits BaseSorter

	Public Sub New()
		' Grid row order, given by property name.
		MyBase.SortOrder = New String() {"SectionReference", "SectionDepth_mm", "FlangeWidth_mm", "FlangeThickness_mm", _
					 "WebThickness_mm", "RootRadius_mm"}
	End Sub
End Class

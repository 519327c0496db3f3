Imports System.Xml.Serialization
Imports System.Xml

''' <summary>
''' Holds a list of EavesBeamSection objects on top of CollectionBase. Add makes this collection
''' the Parent of each section added, and the indexers return sections either by position or by
''' reference.
''' </summary>
Public Class EavesBeamSections
	Inherits System.Collections.CollectionBase

#Region "Private Members"
	Private _parent As Object
#End Region

#Region "Properties"
	''' <summary>
	''' XmlIgnore keeps this back-reference out of XmlSerializer output.
	''' </summary>
	<XmlIgnore()> _
	  Public Property Parent() As Object
		Get
			Return Me._parent
		End Get
		Set(ByVal Value As Object)
			Me._parent = Value
		End Set
	End Property
	Default Public ReadOnly Property Item(ByVal index As Integer) As EavesBeamSection
		Get
			' An index outside 0 to Count-1 throws from the underlying list.
			Return CType(MyBase.List.Item(index), EavesBeamSection)
		End Get
	End Property

	''' <summary>
	''' Scans in list order and returns the first section whose reference equals the argument,
	''' so with duplicate references the earliest wins. It returns Nothing when none match.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal sectionReference As String) As EavesBeamSection
		Get
			Dim eavesBeam As EavesBeamSection
			For Each eavesBeam In Me
				If eavesBeam.SectionReference = sectionReference Then
					Return eavesBeam
				End If
			Next
			Return Nothing
		End Get
	End Property

#End Region

#Region "Constructors"
	Public Sub New()
		Me._parent = Nothing
	End Sub
	Public Sub New(ByVal parent As Object)
		Me.New()
		Me._parent = parent

	End Sub

#End Region

#Region "Public members"
	Public Function Add(ByVal value As EavesBeamSection) As Integer
		' Passing Nothing throws here before anything is added. The return value is the new
		' item's index.
		value.Parent = Me

		Return (MyBase.List.Add(value))

	End Function
#End Region

#Region "Import/Export"
	''' <summary>
	''' Each node is treated as one Section element, and its children go to
	''' EavesBeamSection.Import. New sections are appended, and existing items are never
	''' cleared.
	''' </summary>
	Friend Sub Import(ByVal sourceNodes As XmlNodeList)

		Dim source As XmlNode
		For Each source In sourceNodes
			With source
				Dim eavesBeam As New EavesBeamSection()
				eavesBeam.Import(.ChildNodes)
				Me.Add(eavesBeam)
			End With

		Next
	End Sub
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

		Dim eavesBeam As EavesBeamSection
		' An empty collection writes nothing at all, not even the wrapper element.
		If Me.Count > 0 Then
			With xmlTextWriter
				.WriteStartElement("EavesBeamSections")
				For Each eavesBeam In Me
					eavesBeam.Export(xmlTextWriter)
				Next

				.WriteEndElement()
			End With
		End If

	End Sub
#End Region


End Class

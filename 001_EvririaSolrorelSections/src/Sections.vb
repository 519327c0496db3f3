Imports Evriria
Imports System.ComponentModel
Imports System.Math
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema

''' <summary>
''' Holds one catalogue of each section kind plus the wind-uplift factors as a single shared
''' instance. The constructor is private, so SharedInstance is the only way to reach it.
''' </summary>
Public NotInheritable Class Sections
#Region " Singleton Pattern "
	Private Shared _sharedInstance As Sections
	Public Shared ReadOnly Property SharedInstance() As Sections
		Get
			' The instance is created on the first read of SharedInstance and the same object
			' is returned on every later read.
			If _sharedInstance Is Nothing Then _sharedInstance = New Sections
			Return _sharedInstance
		End Get
	End Property
#End Region

#Region " Private storage "
	Private _universalBeamSections As UniversalBeamSections
	Private _universalColumnSections As UniversalColumnSections
	Private _multibeamSections As MultibeamSections
	''' <summary>
	''' This is a weight-ordered view over the multibeam catalogue. It is rebuilt whenever that
	''' catalogue is assigned or imported, so it follows the current collection.
	''' </summary>
	Private _multibeamSectionsSortedByWeight As SortedCollectionBase
	Private _eavesBeamSections As EavesBeamSections
	Private _multichannelSections As MultichannelSections
	Private _windUpliftModificationFactors As WindUpliftModificationFactors
#End Region

#Region " Public Properties "
	Public Property UniversalBeamSections() As UniversalBeamSections
		Get
			Return _universalBeamSections
		End Get
		Set(ByVal value As UniversalBeamSections)
			' Parent is set on the incoming collection before it is stored, so the value must
			' not be Nothing.
			value.Parent = Me
			_universalBeamSections = value
		End Set
	End Property

	Public Property UniversalColumnSections() As UniversalColumnSections
		Get
			Return _universalColumnSections
		End Get
		Set(ByVal value As UniversalColumnSections)
			value.Parent = Me
			_universalColumnSections = value
		End Set
	End Property

	Public Property MultibeamSections() As MultibeamSections
		Get
			Return _multibeamSections
		End Get
		Set(ByVal value As MultibeamSections)
			value.Parent = Me
			_multibeamSections = value
			' Assigning a new multibeam collection also rebuilds the sorted view, so the view
			' never keeps wrapping a collection that has been replaced.
			MultibeamSectionsSortedByWeight = New SortedCollectionBase(_multibeamSections)
		End Set
	End Property

	Public Property MultibeamSectionsSortedByWeight() As SortedCollectionBase
		Get
			Return _multibeamSectionsSortedByWeight
		End Get
		Set(ByVal value As SortedCollectionBase)
			_multibeamSectionsSortedByWeight = value
			' Every view assigned here is sorted ascending on SelfWeight_W_kgm at the moment
			' of assignment. For example, multibeams of 30, 12 and 21 kg/m come out in the
			' order 12, 21, 30.
			_multibeamSectionsSortedByWeight.ApplySort("SelfWeight_W_kgm", System.ComponentModel.ListSortDirection.Ascending)
		End Set
	End Property

	Public Property EavesBeamSections() As EavesBeamSections
		Get
			Return _eavesBeamSections
		End Get
		Set(ByVal value As EavesBeamSections)
			value.Parent = Me
			_eavesBeamSections = value
		End Set
	End Property

	Public Property MultichannelSections() As MultichannelSections
		Get
			Return _multichannelSections
		End Get
		Set(ByVal value As MultichannelSections)
			value.Parent = Me
			_multichannelSections = value
		End Set
	End Property

	Public Property WindUpliftModificationFactors() As WindUpliftModificationFactors
		Get
			Return _windUpliftModificationFactors
		End Get
		Set(ByVal value As WindUpliftModificationFactors)
			' Unlike the section setters, this one sets no Parent on the factors.
			_windUpliftModificationFactors = value
		End Set
	End Property

#End Region

#Region " Constructor "
	''' <summary>
	''' The collections start empty and are assigned through their property setters, so each one
	''' gets this instance as its Parent.
	''' </summary>
	Private Sub New()
		Me.UniversalBeamSections = New UniversalBeamSections
		Me.UniversalColumnSections = New UniversalColumnSections
		Me.MultibeamSections = New MultibeamSections()
		MultibeamSectionsSortedByWeight = New SortedCollectionBase(_multibeamSections)
		Me.EavesBeamSections = New EavesBeamSections
		Me.MultichannelSections = New MultichannelSections
		' The factors are stored straight into the field, since their setter would add
		' nothing.
		_windUpliftModificationFactors = New WindUpliftModificationFactors
	End Sub
#End Region

#Region " Public Interface "

	''' <summary>
	''' Reads the sections file and then the wind-uplift file into one reusable XmlDocument.
	''' Each file is validated only when its schema path is non-empty. Parsed entries are
	''' appended to the existing collections rather than replacing them. Both schema arguments
	''' must be strings, because .Length is read on them.
	''' </summary>
	Public Sub Import(ByVal sectionsDocument As String, ByVal sectionsSchema As String, ByVal windUpliftLookUpDocument As String, ByVal windUpliftLookUpSchema As String)
		Dim _document As New System.Xml.XmlDocument
		' With no resolver, loading does not fetch external entities or other referenced
		' resources.
		_document.XmlResolver = Nothing

		If sectionsSchema.Length <> 0 Then
			Dim reader As New XmlTextReader(sectionsDocument)
			Dim validator As New XmlValidatingReader(reader)
			Dim myschema As New XmlTextReader(sectionsSchema)
			With validator
				.Schemas.Add(Nothing, myschema)
				.XmlResolver = Nothing
				.ValidationType = ValidationType.Schema
				' With a handler attached, the validating reader reports schema errors to
				' ImportValidationHandler instead of throwing, so an invalid document still
				' loads.
				AddHandler .ValidationEventHandler, AddressOf ImportValidationHandler
			End With
			Try
				_document.Load(validator)
			Finally
				validator.Close()
				reader.Close()
				myschema.Close()
			End Try
		Else
			_document.Load(sectionsDocument)
		End If
		With _document
			' Only top-level nodes named "Sections" are read. Child elements with any other
			' name fall through the Select Case and are ignored.
			For Each sectionsNode As System.Xml.XmlNode In .ChildNodes
				With sectionsNode
					If .Name = "Sections" Then
						For Each sectionsNextLevelNode As System.Xml.XmlNode In .ChildNodes
							With sectionsNextLevelNode
								Select Case .Name
									Case "UniversalBeamSections"
										_universalBeamSections.Import(.ChildNodes)
									Case "UniversalColumnSections"
										_universalColumnSections.Import(.ChildNodes)
									Case "MultibeamSections"
										_multibeamSections.Import(.ChildNodes)
										' The multibeam import appends to the same collection,
										' so the view is rebuilt through the setter to re-sort
										' it by weight.
										MultibeamSectionsSortedByWeight = New SortedCollectionBase(_multibeamSections)
									Case "EavesBeamSections"
										_eavesBeamSections.Import(.ChildNodes)
									Case "MultichannelSections"
										_multichannelSections.Import(.ChildNodes)
								End Select
							End With
						Next
					End If
				End With
			Next
		End With

		If windUpliftLookUpSchema.Length <> 0 Then
			Dim readerWindUplift As New XmlTextReader(windUpliftLookUpDocument)
			Dim validatorWindUplift As New XmlValidatingReader(readerWindUplift)
			Dim myschemaWindUplift As New XmlTextReader(windUpliftLookUpSchema)
			With validatorWindUplift
				.Schemas.Add(Nothing, myschemaWindUplift)
				.XmlResolver = Nothing
				.ValidationType = ValidationType.Schema
				AddHandler .ValidationEventHandler, AddressOf ImportValidationHandler
			End With
			' Loading again replaces the sections content that the XmlDocument held, which has
			' already been copied into the collections.
			Try
				_document.Load(validatorWindUplift)
			Finally
				validatorWindUplift.Close()
				readerWindUplift.Close()
				myschemaWindUplift.Close()
			End Try
		Else
			_document.Load(windUpliftLookUpDocument)
		End If
		With _document
			For Each sectionsNode As System.Xml.XmlNode In .ChildNodes
				With sectionsNode
					' Only a top-level "WindUpliftLookUp" node feeds the factors.
					If .Name = "WindUpliftLookUp" Then
						_windUpliftModificationFactors.Import(.ChildNodes)
					End If
				End With
			Next
		End With
	End Sub
	''' <summary>
	''' This handler is Shared so both validators can attach it. It only writes the severity and
	''' message to the console and does not stop the load.
	''' </summary>
	Public Shared Sub ImportValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
		Console.WriteLine("***Validation error")
		Console.WriteLine("Severity:{0}", e.Severity)
		Console.WriteLine("Message:{0}", e.Message)
	End Sub

	''' <summary>
	''' Writes only the five section catalogues under a "Sections" root, not the wind-uplift
	''' factors. The file at the given path is created or overwritten. WriteEndDocument closes
	''' the open Sections element before the flush and close.
	''' </summary>
	Public Sub Export(ByVal sectionsDocument As String)
		Dim writer As New XmlTextWriter(sectionsDocument, System.Text.Encoding.UTF8)
		With writer
			.Formatting = Formatting.Indented
			.WriteStartDocument()
			.WriteStartElement("Sections")
			_universalBeamSections.Export(writer)
			_universalColumnSections.Export(writer)
			_multibeamSections.Export(writer)
			_eavesBeamSections.Export(writer)
			_multichannelSections.Export(writer)
			.WriteEndDocument()
			.Flush()
			.Close()
		End With
	End Sub


	''' <summary>
	''' Searches the beam list first and the column list only if that finds nothing. Nothing is
	''' returned when neither list matches. If a reference exists in both lists, the beam is
	''' returned.
	''' </summary>
	Public Function UniversalSection(ByVal sectionReference As String) As UniversalSection
		Dim section As UniversalSection = Nothing

		' Try beam section list
		section = _universalBeamSections.Item(sectionReference)

		If section Is Nothing Then
			section = _universalColumnSections.Item(sectionReference)
		End If

		Return section
	End Function

#End Region

End Class

''' <summary>
''' Exposes the five catalogue counts as read-only rows for a property grid, in the order set by
''' SectionsUISort.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(SectionsUISort))> Public Class SectionsUIAdaptor

#Region " Private Storage "
	Private _sections As Sections

#End Region

#Region " Public Properties "

	<DisplayName("Universal Beam Count")> Public ReadOnly Property UniversalBeamSectionCount() As Integer
		Get
			Return _sections.UniversalBeamSections.Count
		End Get
	End Property
	<DisplayName("Universal Column Count")> Public ReadOnly Property UniversalColumnSectionCount() As Integer
		Get
			Return _sections.UniversalColumnSections.Count
		End Get
	End Property
	<DisplayName("Multibeam Count")> Public ReadOnly Property MultibeamSectionCount() As Integer
		Get
			Return _sections.MultibeamSections.Count
		End Get
	End Property
	<DisplayName("EavesBeam Count")> Public ReadOnly Property EavesBeamSectionCount() As Integer
		Get
			Return _sections.EavesBeamSections.Count
		End Get
	End Property
	<DisplayName("Multichannel Count")> Public ReadOnly Property MultichannelSectionCount() As Integer
		Get
			Return _sections.MultichannelSections.Count
		End Get
	End Property
#End Region

#Region " Constructor "
	''' <summary>
	''' Counts are read from the wrapped Sections on every get, so the grid reflects later
	''' imports.
	''' </summary>
	Public Sub New(ByVal sections As Sections)
		_sections = sections
	End Sub
#End Region

End Class
Friend Class SectionsUISort
	Inherits BaseSorter

	Public Sub New()
		' These strings must match the adaptor's property names exactly for the ordering to
		' apply.
		MyBase.SortOrder = New String() {"UniversalBeamSectionCount", "UniversalColumnSectionCount", "MultibeamSectionCount", "EavesBeamSectionCount", "MultichannelSectionCount"}
	End Sub
End Class

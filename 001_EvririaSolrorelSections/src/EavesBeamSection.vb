Imports System.Xml

''' <summary>
''' Holds the fifteen values of one eaves-beam section profile: a text reference and fourteen
''' Single dimensions whose names end in _mm. The properties below store whatever they are
''' given, with no range or consistency checks, so negative or zero values pass through
''' unchanged. Import fills the fields from XML child elements, and Export writes them back
''' under the same element names.
''' </summary>
Public Class EavesBeamSection
#Region "Constructors"
#End Region

#Region "Private Members"
	''' <summary>
	''' Stays Nothing until EavesBeamSections.Add sets it to the collection that owns this
	''' section; typed Object, so any value is accepted.
	''' </summary>
	Private _parent As Object = Nothing
	''' <summary>
	''' This is the key that the string indexer of EavesBeamSections matches on. It is Nothing
	''' until set or imported.
	''' </summary>
	Private _sectionReference As String
	''' <summary>
	''' Each numeric field starts at 0, and Import leaves a field at its prior value when no
	''' element of that name is present.
	''' </summary>
	Private _sectionDepth_mm As Single
	Private _thickness_mm As Single
	Private _topFlangeWidth_mm As Single
	Private _topFlangeLipHeight_mm As Single
	Private _bottomFlangeWidth_mm As Single
	Private _bottomFlangeLipHeight_mm As Single
	Private _webHeight_mm As Single
	Private _webCentre_mm As Single
	Private _bottomOuterWebHeight_mm As Single
	Private _arcRadiusOuter_mm As Single
	Private _arcRadiusInner_mm As Single
	Private _webIndent_mm As Single
	Private _topOuterWebHeight_mm As Single
	Private _webIndentHeight_mm As Single
#End Region

#Region "Properties"
	''' <summary>
	''' Publicly settable, but EavesBeamSections.Add overwrites it with the owning collection.
	''' </summary>
	Public Property Parent() As Object
		Get
			Return Me._parent
		End Get
		Set(ByVal Value As Object)
			Me._parent = value
		End Set

	End Property
	Public Property SectionReference() As String
		Get
			Return _sectionReference
		End Get
		Set(ByVal Value As String)
			_sectionReference = value
		End Set
	End Property
	Public Property SectionDepth_mm() As Single
		Get
			Return _sectionDepth_mm
		End Get
		Set(ByVal Value As Single)
			_sectionDepth_mm = value
		End Set

	End Property
	Public Property Thickness_mm() As Single
		Get
			Return _thickness_mm
		End Get
		Set(ByVal Value As Single)
			_thickness_mm = value
		End Set
	End Property
	Public Property TopFlangeWidth_mm() As Single
		Get
			Return _topFlangeWidth_mm
		End Get
		Set(ByVal Value As Single)
			_topFlangeWidth_mm = value
		End Set
	End Property
	Public Property TopFlangeLipHeight_mm() As Single
		Get
			Return _topFlangeLipHeight_mm
		End Get
		Set(ByVal Value As Single)
			_topFlangeLipHeight_mm = value
		End Set

	End Property
	Public Property BottomFlangeWidth_mm() As Single
		Get
			Return _bottomFlangeWidth_mm
		End Get
		Set(ByVal Value As Single)
			_bottomFlangeWidth_mm = value
		End Set
	End Property
	Public Property BottomFlangeLipHeight_mm() As Single
		Get
			Return _bottomFlangeLipHeight_mm
		End Get
		Set(ByVal Value As Single)
			_bottomFlangeLipHeight_mm = value
		End Set

	End Property
	Public Property WebHeight_mm() As Single
		Get
			Return _webHeight_mm
		End Get
		Set(ByVal Value As Single)
			_webHeight_mm = value
		End Set

	End Property
	Public Property WebCentre_mm() As Single
		Get
			Return _webCentre_mm
		End Get
		Set(ByVal Value As Single)
			_webCentre_mm = value
		End Set

	End Property
	Public Property BottomOuterWebHeight_mm() As Single
		Get
			Return _bottomOuterWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			_bottomOuterWebHeight_mm = value
		End Set

	End Property
	Public Property ArcRadiusOuter_mm() As Single
		Get
			Return _arcRadiusOuter_mm
		End Get
		Set(ByVal Value As Single)
			_arcRadiusOuter_mm = value
		End Set

	End Property
	Public Property ArcRadiusInner_mm() As Single
		Get
			Return _arcRadiusInner_mm
		End Get
		Set(ByVal Value As Single)
			_arcRadiusInner_mm = value
		End Set

	End Property
	Public Property WebIndent_mm() As Single
		Get
			Return _webIndent_mm
		End Get
		Set(ByVal Value As Single)
			_webIndent_mm = value
		End Set

	End Property
	Public Property TopOuterWebHeight_mm() As Single
		Get
			Return _topOuterWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			_topOuterWebHeight_mm = value
		End Set

	End Property
	Public Property WebIndentHeight_mm() As Single
		Get
			Return _webIndentHeight_mm
		End Get
		Set(ByVal Value As Single)
			_webIndentHeight_mm = value
		End Set

	End Property
#End Region

#Region "Import/Export"
	''' <summary>
	''' Matches each node on its exact Name and ignores any name not listed below, so extra
	''' elements do no harm. Missing elements leave fields untouched. If a name repeats, the
	''' last occurrence wins.
	''' </summary>
	Friend Sub Import(ByVal sourceNodes As XmlNodeList)

		Dim source As XmlNode
		For Each source In sourceNodes

			With source
				Select Case .Name
					Case "SectionReference"
						' The reference is taken as the raw InnerText, with no trimming or
						' checking for empty.
						_sectionReference = .InnerText
					Case "SectionDepth_mm"
						' CType from String to Single parses with the current culture; text
						' such as "12.5" gives 12.5 where the decimal separator is a point.
						' Unparsable or empty text throws InvalidCastException partway through
						' the loop, leaving fields assigned earlier already changed.
						_sectionDepth_mm = CType(.InnerText, Single)
					Case "Thickness_mm"
						_thickness_mm = CType(.InnerText, Single)
					Case "TopFlangeWidth_mm"
						_topFlangeWidth_mm = CType(.InnerText, Single)
					Case "TopFlangeLipHeight_mm"
						_topFlangeLipHeight_mm = CType(.InnerText, Single)
					Case "BottomFlangeWidth_mm"
						_bottomFlangeWidth_mm = CType(.InnerText, Single)
					Case "BottomFlangeLipHeight_mm"
						_bottomFlangeLipHeight_mm = CType(.InnerText, Single)
					Case "WebHeight_mm"
						_webHeight_mm = CType(.InnerText, Single)
					Case "WebCentre_mm"
						_webCentre_mm = CType(.InnerText, Single)
					Case "BottomOuterWebHeight_mm"
						_bottomOuterWebHeight_mm = CType(.InnerText, Single)
					Case "ArcRadiusOuter_mm"
						_arcRadiusOuter_mm = CType(.InnerText, Single)
					Case "ArcRadiusInner_mm"
						_arcRadiusInner_mm = CType(.InnerText, Single)
					Case "WebIndent_mm"
						_webIndent_mm = CType(.InnerText, Single)
					Case "TopOuterWebHeight_mm"
						_topOuterWebHeight_mm = CType(.InnerText, Single)
					Case "WebIndentHeight_mm"
						_webIndentHeight_mm = CType(.InnerText, Single)
				End Select
			End With

		Next
	End Sub
	''' <summary>
	''' Writes one Section element with fifteen children, in the same order as the sort list in
	''' EavesBeamSectionUISort. Element names match the Import cases exactly, so a renamed
	''' element must be changed in both places for values to survive a save and reload. Parent
	''' is not written.
	''' </summary>
	Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

		With xmlTextWriter
			' The writer must be positioned where an element may start;
			' EavesBeamSections.Export calls this inside its EavesBeamSections wrapper.
			.WriteStartElement("Section")
			.WriteElementString("SectionReference", _sectionReference)
			' Single.ToString uses the current culture, so files are read back correctly by
			' Import only under a culture with the same decimal separator.
			.WriteElementString("SectionDepth_mm", _sectionDepth_mm.ToString)
			.WriteElementString("Thickness_mm", _thickness_mm.ToString)
			.WriteElementString("TopFlangeWidth_mm", _topFlangeWidth_mm.ToString)
			.WriteElementString("TopFlangeLipHeight_mm", _topFlangeLipHeight_mm.ToString)
			.WriteElementString("BottomFlangeWidth_mm", _bottomFlangeWidth_mm.ToString)
			.WriteElementString("BottomFlangeLipHeight_mm", _bottomFlangeLipHeight_mm.ToString)
			.WriteElementString("WebHeight_mm", _webHeight_mm.ToString)
			.WriteElementString("WebCentre_mm", _webCentre_mm.ToString)
			.WriteElementString("BottomOuterWebHeight_mm", _bottomOuterWebHeight_mm.ToString)
			.WriteElementString("ArcRadiusOuter_mm", _arcRadiusOuter_mm.ToString)
			.WriteElementString("ArcRadiusInner_mm", _arcRadiusInner_mm.ToString)
			.WriteElementString("WebIndent_mm", _webIndent_mm.ToString)
			.WriteElementString("TopOuterWebHeight_mm", _topOuterWebHeight_mm.ToString)
			.WriteElementString("WebIndentHeight_mm", _webIndentHeight_mm.ToString)
			' Closes the Section element opened above; every child is written between the two
			' calls.
			.WriteEndElement()
		End With
	End Sub
#End Region
End Class

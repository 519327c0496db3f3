Imports System.ComponentModel

''' <summary>
''' Wraps one EavesBeamSection for a property grid. Every property reads and writes the wrapped
''' object directly, so an edit in the grid changes the section at once, with no copy and no
''' undo. DisplayName supplies the caption, while the sorter refers to properties by their code
''' names.
''' </summary>
<TypeConverter(GetType(EavesBeamSectionUISort))> _
Public Class EavesBeamSectionUIAdaptor
	''' <summary>
	''' Set only by the constructor. If it is Nothing, every property below throws on first use.
	''' </summary>
	Private _eavesBeamSection As EavesBeamSection

	''' <summary>
	''' The description appears in the grid's help area. No other property here carries one.
	''' </summary>
	<DisplayName("Section Reference"), _
			DescriptionAttribute("This section's reference")> _
	Public Property SectionReference() As String
		Get
			Return Me._eavesBeamSection.SectionReference
		End Get
		Set(ByVal Value As String)
			' Changing the reference changes which string key finds this section in
			' EavesBeamSections, and two sections may end up with the same reference.
			Me._eavesBeamSection.SectionReference = Value
		End Set
	End Property

	''' <summary>
	''' A caption change here alters only what the grid shows; the sorter and the XML use
	''' SectionDepth_mm.
	''' </summary>
	<DisplayName("Section Depth (mm)")> _
	Public Property SectionDepth_mm() As Single
		Get
			Return Me._eavesBeamSection.SectionDepth_mm
		End Get
		Set(ByVal Value As Single)
			' Any Single is accepted, including negative values and zero, because the section
			' itself does no checking either.
			Me._eavesBeamSection.SectionDepth_mm = Value
		End Set
	End Property

	<DisplayName("Thickness (mm)")> _
	Public Property Thickness_mm() As Single
		Get
			Return Me._eavesBeamSection.Thickness_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.Thickness_mm = Value
		End Set
	End Property

	<DisplayName("Top Flange Width (mm)")> _
	Public Property TopFlangeWidth_mm() As Single
		Get
			Return Me._eavesBeamSection.TopFlangeWidth_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.TopFlangeWidth_mm = Value
		End Set
	End Property

	<DisplayName("Top Flange Lip Height (mm)")> _
	Public Property TopFlangeLipHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.TopFlangeLipHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.TopFlangeLipHeight_mm = Value
		End Set
	End Property

	<DisplayName("Bottom Flange Width (mm)")> _
	Public Property BottomFlangeWidth_mm() As Single
		Get
			Return Me._eavesBeamSection.BottomFlangeWidth_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.BottomFlangeWidth_mm = Value
		End Set
	End Property

	<DisplayName("Bottom Flange Lip Height (mm)")> _
	Public Property BottomFlangeLipHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.BottomFlangeLipHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.BottomFlangeLipHeight_mm = Value
		End Set
	End Property

	<DisplayName("Web Height (mm)")> _
	Public Property WebHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.WebHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.WebHeight_mm = Value
		End Set
	End Property

	<DisplayName("Web Centre (mm)")> _
	Public Property WebCentre_mm() As Single
		Get
			Return Me._eavesBeamSection.WebCentre_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.WebCentre_mm = Value
		End Set
	End Property

	<DisplayName("Bottom Outer Web Height (mm)")> _
	Public Property BottomOuterWebHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.BottomOuterWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.BottomOuterWebHeight_mm = Value
		End Set
	End Property

	<DisplayName("Arc Radius Outer (mm)")> _
	Public Property ArcRadiusOuter_mm() As Single
		Get
			Return Me._eavesBeamSection.ArcRadiusOuter_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.ArcRadiusOuter_mm = Value
		End Set
	End Property

	<DisplayName("Arc Radius Inner (mm)")> _
	Public Property ArcRadiusInner_mm() As Single
		Get
			Return Me._eavesBeamSection.ArcRadiusInner_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.ArcRadiusInner_mm = Value
		End Set
	End Property

	<DisplayName("Web Indent (mm)")> _
	Public Property WebIndent_mm() As Single
		Get
			Return Me._eavesBeamSection.WebIndent_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.WebIndent_mm = Value
		End Set
	End Property

	<DisplayName("Top Outer Web Height (mm)")> _
	Public Property TopOuterWebHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.TopOuterWebHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.TopOuterWebHeight_mm = Value
		End Set
	End Property

	<DisplayName("Web Indent Height (mm)")> _
	Public Property WebIndentHeight_mm() As Single
		Get
			Return Me._eavesBeamSection.WebIndentHeight_mm
		End Get
		Set(ByVal Value As Single)
			Me._eavesBeamSection.WebIndentHeight_mm = Value
		End Set
	End Property



#Region "Constructors"
	''' <summary>
	''' Keeps a reference to the given section rather than a copy, so several adaptors over the
	''' same section see each other's edits.
	''' </summary>
	Public Sub New(ByVal eavesBeamSection As EavesBeamSection)
		Me._eavesBeamSection = eavesBeamSection

	End Sub
#End Region

End Class

''' <summary>
''' Lists all fifteen adaptor properties by code name, in the same order that
''' EavesBeamSection.Export writes its elements.
''' </summary>
Friend Class EavesBeamSectionUISort
	Inherits BaseSorter

	Public Sub New()
		' The strings must be the property names, such as "SectionDepth_mm", and not the
		' captions such as "Section Depth (mm)". A property added to the adaptor needs its
		' name added here to get a place in this order.
		SortOrder = New String() { _
					  "SectionReference", _
					  "SectionDepth_mm", _
					  "Thickness_mm", _
					  "TopFlangeWidth_mm", _
					  "TopFlangeLipHeight_mm", _
					  "BottomFlangeWidth_mm", _
					  "BottomFlangeLipHeight_mm", _
					  "WebHeight_mm", _
					  "WebCentre_mm", _
					  "BottomOuterWebHeight_mm", _
					  "ArcRadiusOuter_mm", _
					  "ArcRadiusInner_mm", _
					  "WebIndent_mm", _
					  "TopOuterWebHeight_mm", _
					  "WebIndentHeight_mm"}


	End Sub
End Class

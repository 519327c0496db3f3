Imports System.Xml
Imports System.ComponentModel

#Region " Section Collection "

''' <summary>
''' Typed list of column sections built on CollectionBase. Items are added by Add or Import and
''' found by position or by reference. Export writes them all back inside one wrapper element.
''' </summary>
Public Class UniversalColumnSections
    Inherits System.Collections.CollectionBase

#Region " Private Members "

    ''' <summary>
    ''' Owner object supplied by the caller. It is only stored and handed back, and the
    ''' attribute on Parent keeps it out of XML serialization.
    ''' </summary>
    Private _parent As Object

#End Region

#Region " Constructors "

    Public Sub New()
        _parent = Nothing
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so the parent assigned here is the value
    ''' that stays in _parent.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

#End Region

#Region " Public Properties "

    <Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        'The GUI cell that represents the instance of this class
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    ''' <summary>
    ''' Position lookup. An index outside 0 to Count-1 raises the underlying list's range error,
    ''' whereas the reference lookup returns Nothing instead.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As UniversalColumnSection
        Get
            Return CType(List.Item(index), UniversalColumnSection)
        End Get
    End Property

    ''' <summary>
    ''' Linear search that returns the first section whose reference matches, case-sensitive
    ''' under the default binary comparison. If references are duplicated, the later ones are
    ''' never reached, and Nothing means no section matched.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sectionReference As String) As UniversalColumnSection
        Get
            Dim section As UniversalColumnSection
            ' VB string equality treats Nothing and an empty string as equal, so a section
            ' with no reference set matches an empty key.
            For Each section In Me
                If section.SectionReference = sectionReference Then
                    Return section
                End If
            Next
            Return Nothing
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns the zero-based position of the new item. Duplicate references are not checked,
    ''' so the same reference can be held twice.
    ''' </summary>
    Public Function Add(ByVal value As UniversalColumnSection) As Integer
        Return (List.Add(value))
    End Function

    ''' <summary>
    ''' Each node in sourceNodes stands for one section, and its child elements are handed to a
    ''' new section to read. The result goes after any sections already held, because the list
    ''' is not cleared first. If a conversion error stops the loop, the sections read before it
    ''' stay in the list.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim sourceNode As XmlNode

        For Each sourceNode In sourceNodes
            With sourceNode
                'Extract section info
                Dim section As New UniversalColumnSection
                section.Import(.ChildNodes)
                Me.Add(section)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes nothing at all when the list is empty, so no empty UniversalColumnSections
    ''' element appears, and a reader must treat its absence as zero sections. Otherwise the
    ''' wrapper encloses one element per section, in list order.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        Dim section As UniversalColumnSection

        If Me.Count > 0 Then
            'Write the start node
            With xmlTextWriter
                .WriteStartElement("UniversalColumnSections")
                'Iterate through the collection
                For Each section In Me
                    'Have the section export the information
                    section.Export(xmlTextWriter)
                Next
                'Close the section node
                .WriteEndElement()
            End With
        End If
    End Sub

#End Region

End Class

#End Region

#Region " Section Collection Adaptor "

''' <summary>
''' Wraps a section list for property-grid display and exposes only its count. The type
''' converter supplies the property order.
''' </summary>
<TypeConverter(GetType(UniversalColumnSectionsUISort))> _
Public Class UniversalColumnSectionsUIAdaptor

#Region " Private Members "

    ''' <summary>
    ''' Holds the caller's list itself, not a copy, so Count reflects sections added after the
    ''' adaptor was built.
    ''' </summary>
    Private _universalColumnSections As UniversalColumnSections

#End Region

#Region " Constructors "

    Public Sub New(ByVal UniversalColumnSections As UniversalColumnSections)
        _universalColumnSections = UniversalColumnSections
    End Sub

#End Region

#Region " Public Properties "

    <DisplayName("Universal Column Count")> _
    Public ReadOnly Property Count() As Integer
        Get
            Return _universalColumnSections.Count
        End Get
    End Property

#End Region

End Class

Friend Class UniversalColumnSectionsUISort
    Inherits BaseSorter

#Region " Constructors "

    Public Sub New()
        ' The entry repeats the adaptor's property name, so renaming Count needs a matching
        ' change here.
        SortOrder = New String() {"Count"}
    End Sub

#End Region

End Class

#End Region

#Region " Adaptor "

''' <summary>
''' Editing view of one section. Every property reads and writes straight through to the wrapped
''' section, so a grid edit changes the catalogue object at once. The labels carry the
''' millimetre units.
''' </summary>
<TypeConverter(GetType(UniversalColumnSectionUISort))> _
Public Class UniversalColumnSectionUIAdaptor

#Region " Private Members "

    Private _universalColumnSection As UniversalColumnSection

#End Region

#Region " Constructors "

    Public Sub New(ByVal universalColumnSection As UniversalColumnSection)
        _universalColumnSection = universalColumnSection
    End Sub

#End Region

#Region " Public Properties "

    <Description("This section's reference"), _
     DisplayName("Section Reference")> _
    Public Property SectionReference() As String
        Get
            Return _universalColumnSection.SectionReference
        End Get
        Set(ByVal Value As String)
            _universalColumnSection.SectionReference = Value
        End Set
    End Property

    <DisplayName("Section Depth (mm)")> _
    Public Property SectionDepth_mm() As Single
        Get
            Return _universalColumnSection.SectionDepth_mm
        End Get
        Set(ByVal Value As Single)
            _universalColumnSection.SectionDepth_mm = Value
        End Set
    End Property

    <DisplayName("Flange Width (mm)")> _
    Public Property FlangeWidth_mm() As Single
        Get
            Return _universalColumnSection.FlangeWidth_mm
        End Get
        Set(ByVal Value As Single)
            _universalColumnSection.FlangeWidth_mm = Value
        End Set
    End Property

    <DisplayName("Flange Thickness (mm)")> _
    Public Property FlangeThickness_mm() As Single
        Get
            Return _universalColumnSection.FlangeThickness_mm
        End Get
        Set(ByVal Value As Single)
            _universalColumnSection.FlangeThickness_mm = Value
        End Set
    End Property

    <DisplayName("Web Thickness (mm)")> _
    Public Property WebThickness_mm() As Single
        Get
            Return _universalColumnSection.WebThickness_mm
        End Get
        Set(ByVal Value As Single)
            _universalColumnSection.WebThickness_mm = Value
        End Set
    End Property

    <DisplayName("Root Radius (mm)")> _
    Public Property RootRadius_mm() As Single
        Get
            Return _universalColumnSection.RootRadius_mm
        End Get
        Set(ByVal Value As Single)
            _universalColumnSection.RootRadius_mm = Value
        End Set
    End Property

#End Region

End Class

Friend Class UniversalColumnSectionUISort
    Inherits BaseSorter

#Region " Constructors "

    Public Sub New()
        ' Order of the properties for the grid. Each string must equal one of the adaptor's
        ' property names exactly, so a rename there needs a matching change here.
        SortOrder = New String() {"SectionReference", "SectionDepth_mm", _
                                  "FlangeWidth_mm", "FlangeThickness_mm", _
                                  "WebThickness_mm", "RootRadius_mm"}
    End Sub

#End Region

End Class

#End Region

#Region " Class Structure "

''' <summary>
''' Data holder for one section's reference and its five dimensions in millimetres. It reads and
''' writes itself as XML, matching elements by name.
''' </summary>
Public Class UniversalSection

#Region " Private Members "

    Private _parent As Object
    Private _sectionReference As String
    ''' <summary>
    ''' The dimension fields stay at 0, and the reference at Nothing, until they are set or
    ''' imported.
    ''' </summary>
    Private _sectionDepth_mm As Single
    Private _flangeWidth_mm As Single
    Private _flangeThickness_mm As Single
    Private _webThickness_mm As Single
    Private _rootRadius_mm As Single

#End Region

#Region " Constructors "

    Public Sub New()
        _parent = Nothing
    End Sub

#End Region

#Region " Public Properties "

    Public Property Parent() As Object
        'The GUI cell that represents the instance of this class
        Get
            Return _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Property SectionReference() As String
        Get
            Return _sectionReference
        End Get
        Set(ByVal Value As String)
            _sectionReference = Value
        End Set
    End Property

    Public Property SectionDepth_mm() As Single
        Get
            Return _sectionDepth_mm
        End Get
        Set(ByVal Value As Single)
            _sectionDepth_mm = Value
        End Set
    End Property

    Public Property FlangeWidth_mm() As Single
        Get
            Return _flangeWidth_mm
        End Get
        Set(ByVal Value As Single)
            _flangeWidth_mm = Value
        End Set
    End Property

    Public Property FlangeThickness_mm() As Single
        Get
            Return _flangeThickness_mm
        End Get
        Set(ByVal Value As Single)
            _flangeThickness_mm = Value
        End Set
    End Property

    Public Property WebThickness_mm() As Single
        Get
            Return _webThickness_mm
        End Get
        Set(ByVal Value As Single)
            _webThickness_mm = Value
        End Set
    End Property

    Public Property RootRadius_mm() As Single
        Get
            Return _rootRadius_mm
        End Get
        Set(ByVal Value As Single)
            _rootRadius_mm = Value
        End Set
    End Property

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Child elements are matched by name, so their order does not matter. Unknown names are
    ''' skipped, and missing ones leave their fields unchanged. Numbers are parsed with the
    ''' current culture, as Export's ToString writes them, and text that is not a number raises
    ''' InvalidCastException. For example, SectionDepth_mm with text 152.4 sets the depth to
    ''' 152.4 under a culture that uses a point as its decimal separator.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim sourceNode As XmlNode

        For Each sourceNode In sourceNodes
            With sourceNode
                Select Case .Name
                    Case "SectionReference"
                        _sectionReference = .InnerText
                    Case "SectionDepth_mm"
                        _sectionDepth_mm = CType(.InnerText, Single)
                    Case "FlangeWidth_mm"
                        _flangeWidth_mm = CType(.InnerText, Single)
                    Case "FlangeThickness_mm"
                        _flangeThickness_mm = CType(.InnerText, Single)
                    Case "WebThickness_mm"
                        _webThickness_mm = CType(.InnerText, Single)
                    Case "RootRadius_mm"
                        _rootRadius_mm = CType(.InnerText, Single)
                End Select
            End With
        Next
    End Sub

    'Serializes object in an Xml format
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        ' Writes a Section element whose children use the same names Import looks for. An
        ' exported section therefore reads back to the same values under the same culture.
        With xmlTextWriter
            .WriteStartElement("Section")
            .WriteElementString("SectionReference", _sectionReference)
            .WriteElementString("SectionDepth_mm", _sectionDepth_mm.ToString)
            .WriteElementString("FlangeWidth_mm", _flangeWidth_mm.ToString)
            .WriteElementString("FlangeThickness_mm", _flangeThickness_mm.ToString)
            .WriteElementString("WebThickness_mm", _webThickness_mm.ToString)
            .WriteElementString("RootRadius_mm", _rootRadius_mm.ToString)
            .WriteEndElement()
        End With
    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Gives the text shown for the object in lists and the grid. It returns Nothing when no
    ''' reference has been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _sectionReference
    End Function

#End Region

End Class

#End Region

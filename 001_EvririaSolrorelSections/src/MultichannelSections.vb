Imports System.Xml

''' <summary>
''' Holds one channel profile's dimensions and reads and writes them as XML. All values are plain
''' fields with no validation, so zero or negative sizes are stored as given.
''' </summary>
Public Class MultichannelSection

    ''' <summary>
    ''' Owner reference that this class never reads. MultichannelSections.Add does not assign it, so
    ''' it stays Nothing unless a caller sets it.
    ''' </summary>
    Private _parent As Object = Nothing
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    Private _sectionReference As String
    Public Property SectionReference() As String
        Get
            Return _sectionReference
        End Get
        Set(ByVal value As String)
            _sectionReference = value
        End Set
    End Property

    Private _sectionDepth_mm As Single
    Public Property SectionDepth_mm() As Single
        Get
            Return _sectionDepth_mm
        End Get
        Set(ByVal value As Single)
            _sectionDepth_mm = value
        End Set
    End Property

    Private _flangeWidth_mm As Single
    Public Property FlangeWidth_mm() As Single
        Get
            Return _flangeWidth_mm
        End Get
        Set(ByVal value As Single)
            _flangeWidth_mm = value
        End Set
    End Property

    Private _thickness_mm As Single
    Public Property Thickness_mm() As Single
        Get
            Return _thickness_mm
        End Get
        Set(ByVal value As Single)
            _thickness_mm = value
        End Set
    End Property

    Private _lipHeight_mm As Single
    Public Property LipHeight_mm() As Single
        Get
            Return _lipHeight_mm
        End Get
        Set(ByVal value As Single)
            _lipHeight_mm = value
        End Set
    End Property

    Private _arcRadiusOuter_mm As Single
    Public Property ArcRadiusOuter_mm() As Single
        Get
            Return _arcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            _arcRadiusOuter_mm = value
        End Set
    End Property

    Private _arcRadiusInner_mm As Single
    Public Property ArcRadiusInner_mm() As Single
        Get
            Return _arcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            _arcRadiusInner_mm = value
        End Set
    End Property

    ''' <summary>
    ''' Fills fields from child elements matched by exact element name. Unknown elements are
    ''' ignored, and absent ones keep their current values, which for a new section are Nothing and
    ''' zero. A repeated element overwrites the earlier one, so the last one wins.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        For Each aNode As XmlNode In sourceNodes
            With aNode
                Select Case .Name
                    Case "SectionReference"
                        _sectionReference = .InnerText
                    Case "SectionDepth_mm"
                        ' CSng parses using the current culture, so a value written under a
                        ' culture with a comma decimal separator reads back correctly only under a
                        ' matching culture. Empty or non-numeric text throws InvalidCastException.
                        _sectionDepth_mm = CSng(.InnerText)
                    Case "FlangeWidth_mm"
                        _flangeWidth_mm = CSng(.InnerText)
                    Case "Thickness_mm"
                        _thickness_mm = CSng(.InnerText)
                    Case "LipHeight_mm"
                        _lipHeight_mm = CSng(.InnerText)
                    Case "ArcRadiusOuter_mm"
                        _arcRadiusOuter_mm = CSng(.InnerText)
                    Case "ArcRadiusInner_mm"
                        _arcRadiusInner_mm = CSng(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes one Section element whose children use the same names Import looks for, so an
    ''' exported section reads back through Import.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

        With xmlTextWriter
            .WriteStartElement("Section")
            .WriteElementString("SectionReference", _sectionReference)
            ' Single.ToString formats with the current culture, which matches the CSng parse in
            ' Import.
            .WriteElementString("SectionDepth_mm", _sectionDepth_mm.ToString)
            .WriteElementString("FlangeWidth_mm", _flangeWidth_mm.ToString)
            .WriteElementString("Thickness_mm", _thickness_mm.ToString)
            .WriteElementString("LipHeight_mm", _lipHeight_mm.ToString)
            .WriteElementString("ArcRadiusOuter_mm", _arcRadiusOuter_mm.ToString)
            .WriteElementString("ArcRadiusInner_mm", _arcRadiusInner_mm.ToString)
            .WriteEndElement()
        End With

    End Sub


End Class

''' <summary>
''' Holds a list of MultichannelSection objects, built on CollectionBase, with lookup by reference
''' and XML import and export. It mirrors MultibeamSections but has no reference conversion.
''' </summary>
Public Class MultichannelSections
    Inherits CollectionBase

    Private _parent As Object = Nothing
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public ReadOnly Property Item(ByVal index As Integer) As MultichannelSection
        Get
            Return Me.List.Item(index)
        End Get
    End Property
    ''' <summary>
    ''' Searches linearly and returns the first section whose reference equals the argument, or
    ''' Nothing when none does.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sectionReference As String) As MultichannelSection
        Get
            Dim result As MultichannelSection = Nothing
            For Each aMultichannelSection As MultichannelSection In Me
                If aMultichannelSection.SectionReference = sectionReference Then
                    result = aMultichannelSection
                    Exit For
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Appends the section without setting its Parent and returns the index that List.Add reports.
    ''' </summary>
    Public Function Add(ByVal value As MultichannelSection) As Integer
        Return Me.List.Add(value)
    End Function

    ''' <summary>
    ''' Each node passed in becomes one section built from its child elements, appended in document
    ''' order. The caller passes the section nodes rather than the MultichannelSections wrapper.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        For Each aNode As XmlNode In sourceNodes
            With aNode
                Dim aMultichannelSection As New MultichannelSection
                aMultichannelSection.Import(.ChildNodes)
                Me.Add(aMultichannelSection)
            End With
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

        ' Nothing is written for an empty collection, so the wrapper element is absent rather than
        ' empty.
        If Me.Count > 0 Then

            With xmlTextWriter
                .WriteStartElement("MultichannelSections")

                For Each aMultichannelSection As MultichannelSection In Me
                    aMultichannelSection.Export(xmlTextWriter)
                Next

                .WriteEndElement()
            End With
        End If

    End Sub


End Class

''' <summary>
''' Shows only the count in a property editor, with the listing ordered through
''' MultichannelSectionsUISort.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MultichannelSectionsUISort))> _
Public Class MultichannelSectionsUIAdaptor

    Private _multichannelSections As MultichannelSections

    <System.ComponentModel.DisplayName("Multichannel Count")> _
    Public ReadOnly Property Count() As Integer
        Get
            Return _multichannelSections.Count
        End Get
    End Property

    Public Sub New(ByVal multichannelSections As MultichannelSections)
        _multichannelSections = multichannelSections
    End Sub

End Class

Friend Class MultichannelSectionsUISort
    Inherits BaseSorter

    Public Sub New()
        Me.SortOrder = {"Count"}
    End Sub

End Class

''' <summary>
''' Property-editor view of one MultichannelSection. Each property forwards to the wrapped section,
''' so edits apply at once, and MultichannelSectionUISort fixes the display order.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MultichannelSectionUISort))> _
Public Class MultichannelSectionUIAdaptor

    Private _multichannelSection As MultichannelSection

    <System.ComponentModel.Description("This section's reference")> _
    <System.ComponentModel.DisplayName("Section Reference")> _
    Public Property SectionReference() As String
        Get
            Return _multichannelSection.SectionReference
        End Get
        Set(ByVal value As String)
            _multichannelSection.SectionReference = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Section Depth (mm)")> _
    Public Property SectionDepth_mm() As Single
        Get
            Return _multichannelSection.SectionDepth_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.SectionDepth_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Flange Width (mm)")> _
    Public Property FlangeWidth_mm() As Single
        Get
            Return _multichannelSection.FlangeWidth_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.FlangeWidth_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Thickness (mm)")> _
    Public Property Thickness_mm() As Single
        Get
            Return _multichannelSection.Thickness_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.Thickness_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Lip Height (mm)")> _
    Public Property LipHeight_mm() As Single
        Get
            Return _multichannelSection.LipHeight_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.LipHeight_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Arc Radius Outer (mm)")> _
    Public Property ArcRadiusOuter_mm() As Single
        Get
            Return _multichannelSection.ArcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.ArcRadiusOuter_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Arc Radius Inner (mm)")> _
    Public Property ArcRadiusInner_mm() As Single
        Get
            Return _multichannelSection.ArcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            _multichannelSection.ArcRadiusInner_mm = value
        End Set
    End Property

    ''' <summary>
    ''' The wrapped section must not be Nothing, since every accessor dereferences it.
    ''' </summary>
    Public Sub New(ByVal multichannelSection As MultichannelSection)
        _multichannelSection = multichannelSection
    End Sub

End Class

Friend Class MultichannelSectionUISort
    Inherits BaseSorter

    Public Sub New()
        ' These names must match the adaptor's property names. Any property not listed here is
        ' shown after them, in alphabetical order.
        Me.SortOrder = {"SectionReference", "SectionDepth_mm", "FlangeWidth_mm", "Thickness_mm", _
                        "LipHeight_mm", "ArcRadiusOuter_mm", "ArcRadiusInner_mm"}
    End Sub

End Class

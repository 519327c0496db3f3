Imports System.Xml
Imports Evriria.Configuration

''' <summary>
''' Holds a list of MultibeamSection objects, built on CollectionBase. It adds lookup by reference,
''' XML import and export, and conversion between references that begin with "P" and references that
''' begin with "M".
''' </summary>
Public Class MultibeamSections
    Inherits CollectionBase

    ''' <summary>
    ''' Owner object supplied by the caller. It is left out of XML serialization, and nothing in
    ''' this class reads it.
    ''' </summary>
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
    ''' <summary>
    ''' Chains to the empty constructor and then records the owner, so Parent is set before any
    ''' section is added.
    ''' </summary>
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As MultibeamSection
        Get
            Return Me.List.Item(index)
        End Get
    End Property
    ''' <summary>
    ''' Walks the list in order and returns the first section whose SectionReference equals the
    ''' argument, or Nothing when none matches. When references are duplicated, only the first of
    ''' them can be reached through this property.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sectionReference As String) As MultibeamSection
        Get
            Dim result As MultibeamSection = Nothing
            For Each aMultibeamSection As MultibeamSection In Me
                If aMultibeamSection.SectionReference = sectionReference Then
                    result = aMultibeamSection
                    Exit For
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Points the section's Parent back at this collection before appending it, so every section
    ''' added here or through Import knows its owner. Returns the index that List.Add reports.
    ''' </summary>
    Public Function Add(ByVal value As MultibeamSection) As Integer
        value.Parent = Me
        Return Me.List.Add(value)
    End Function

    ''' <summary>
    ''' Each node in the list becomes one new section, built from that node's child elements and
    ''' appended in document order. The caller must pass the per-section nodes, not the
    ''' MultibeamSections wrapper element.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        For Each aNode As XmlNode In sourceNodes
            With aNode
                Dim aMultibeamSection As New MultibeamSection
                aMultibeamSection.Import(.ChildNodes)
                Me.Add(aMultibeamSection)
            End With
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)

        ' An empty collection writes nothing, not even an empty MultibeamSections element, so a
        ' reader has to treat a missing wrapper as an empty list.
        If Me.Count > 0 Then

            With xmlTextWriter
                .WriteStartElement("MultibeamSections")

                For Each aMultibeamSection As MultibeamSection In Me
                    aMultibeamSection.Export(xmlTextWriter)
                Next

                .WriteEndElement()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Returns True as soon as any section's reference starts with "P", and False for an empty
    ''' collection. A section whose reference is Nothing makes StartsWith throw.
    ''' </summary>
    Public ReadOnly Property HasMark3Sections() As Boolean
        Get
            For Each aMultibeamSection As MultibeamSection In Me
                If aMultibeamSection.SectionReference.StartsWith("P") Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs the same scan as HasMark3Sections, but looks for references that start with "M".
    ''' </summary>
    Public ReadOnly Property HasMark4Sections() As Boolean
        Get
            For Each aMultibeamSection As MultibeamSection In Me
                If aMultibeamSection.SectionReference.StartsWith("M") Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Converts without checking what the collection holds.
    ''' </summary>
    Public Function Mark3Reference(ByVal reference As String) As String

        Return Mark3Reference(reference, False)

    End Function
    ''' <summary>
    ''' Turns an "M" reference into the "P" form: "P", the three characters after the prefix, a
    ''' slash, and the last three characters. When checkForSections is True, it converts only if the
    ''' collection already holds a "P" section; any other reference comes back unchanged. Example:
    ''' "M265065220" gives depth "265" and length "220", so the result is "P265/220".
    ''' </summary>
    Public Function Mark3Reference(ByVal reference As String, ByVal checkForSections As Boolean) As String

        If reference.StartsWith("M") AndAlso (Not checkForSections OrElse HasMark3Sections) Then
            ' The reference needs at least four characters; a shorter reference that starts with
            ' "M" throws ArgumentOutOfRangeException.
            Dim depth As String = reference.Substring(1, 3)
            Dim length As String = reference.Substring(reference.Length - 3)
            Return "P" & depth & "/" & length
        Else
            Return reference
        End If

    End Function

    Public Function Mark4Reference(ByVal reference As String) As String

        Return Mark4Reference(reference, False)

    End Function
    ''' <summary>
    ''' Turns a "P" reference into "M" + three-digit depth + three-digit flange width + mapped
    ''' length, with no separator. When checkForSections is True, it converts only if an "M" section
    ''' already exists. Example: "P265/225" gives depth "265". The flange is "065" because 265 is
    ''' below 300, and the length is "220" because the depth is "265", so the result is
    ''' "M265065220". Converting that back gives "P265/220", so the two methods are not exact
    ''' inverses.
    ''' </summary>
    Public Function Mark4Reference(ByVal reference As String, ByVal checkForSections As Boolean) As String

        If reference.StartsWith("P") AndAlso (Not checkForSections OrElse HasMark4Sections) Then
            Dim depth As String = reference.Substring(1, 3)
            Dim length As String = reference.Substring(reference.Length - 3)

            Dim flangeWidth As String
            ' CInt throws if the three depth characters are not numeric. A depth of 300 or more
            ' yields "095" whatever the length; any lower depth yields "065".
            If CInt(depth) >= 300 Then
                If length = "225" OrElse length = "300" Then
                    flangeWidth = "095"
                Else
                    flangeWidth = "095"
                End If
            Else
                flangeWidth = "065"
            End If

            ' Lengths not listed here pass through unchanged. "225" is the only case that also
            ' depends on the depth.
            Select Case length
                Case "145"
                    length = "140"
                Case "155"
                    length = "150"
                Case "165", "170"
                    length = "160"
                Case "190"
                    length = "180"
                Case "225"
                    If depth = "265" Then
                        length = "220"
                    Else
                        length = "200"
                    End If
                Case "230"
                    length = "220"
                Case "255"
                    length = "250"
                Case "300"
                    length = "270"
            End Select

            ' With three-character parts the result is ten characters long, and unlike the "P"
            ' form it has no slash.
            Return "M" & depth & flangeWidth & length
        Else
            Return reference
        End If

    End Function

    ''' <summary>
    ''' Read once per instance, when the collection is created. The setting
    ''' MinimumSpanForP3xxSections_mm is fetched with "6100" passed alongside the key, and its Value
    ''' is converted with CDbl, so a non-numeric value makes construction throw. Existing instances
    ''' never see a later change to the setting.
    ''' </summary>
    Private _minimumSpanForP3xxSections_mm As Double = CDbl(ApplicationSettings.SharedInstance("MinimumSpanForP3xxSections_mm", "6100").Value)
    Public ReadOnly Property MinimumSpanForP3xxSections_mm() As Double
        Get
            Return _minimumSpanForP3xxSections_mm
        End Get
    End Property

End Class

''' <summary>
''' Exposes only the section count to a property editor. The TypeConverter attribute routes the
''' property listing through MultibeamSectionsUISort.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MultibeamSectionsUISort))> _
Public Class MultibeamSectionsUIAdaptor

    Private _multibeamSections As MultibeamSections

    <System.ComponentModel.DisplayName("Multibeam Count")> _
    Public ReadOnly Property Count() As Integer
        Get
            Return _multibeamSections.Count
        End Get
    End Property

    Public Sub New(ByVal multibeamSections As MultibeamSections)
        _multibeamSections = multibeamSections
    End Sub

End Class

Friend Class MultibeamSectionsUISort
    Inherits BaseSorter

    Public Sub New()
        Me.SortOrder = {"Count"}
    End Sub

End Class

''' <summary>
''' Property-editor view of a single MultibeamSection. Every property reads and writes straight
''' through to the wrapped section, so edits take effect on it at once. The TypeConverter makes the
''' editor list the properties in the order MultibeamSectionUISort gives.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(MultibeamSectionUISort))> _
Public Class MultibeamSectionUIAdaptor

    Private _multibeamSection As MultibeamSection

    <System.ComponentModel.Description("This section's reference")> _
    <System.ComponentModel.DisplayName("Section Reference")> _
    Public Property SectionReference() As String
        Get
            Return _multibeamSection.SectionReference
        End Get
        Set(ByVal value As String)
            _multibeamSection.SectionReference = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Section Depth (mm)")> _
    Public Property SectionDepth_mm() As Integer
        Get
            Return _multibeamSection.SectionDepth_mm
        End Get
        Set(ByVal value As Integer)
            _multibeamSection.SectionDepth_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Flange Width (mm)")> _
    Public Property FlangeWidth_mm() As Single
        Get
            Return _multibeamSection.FlangeWidth_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.FlangeWidth_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Middle Web Height (mm)")> _
    Public Property MiddleWebHeight_mm() As Single
        Get
            Return _multibeamSection.MiddleWebHeight_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.MiddleWebHeight_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Overall Gauge Thickness (mm)")> _
    Public Property OverallGaugeThickness_mm() As Single
        Get
            Return _multibeamSection.OverallGaugeThickness_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.OverallGaugeThickness_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Lip Width (mm)")> _
    Public Property LipWidth_mm() As Single
        Get
            Return _multibeamSection.LipWidth_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.LipWidth_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Lip Height (mm)")> _
    Public Property LipHeight_mm() As Single
        Get
            Return _multibeamSection.LipHeight_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.LipHeight_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Web Arc Radius Outer (mm)")> _
    Public Property WebArcRadiusOuter_mm() As Single
        Get
            Return _multibeamSection.WebArcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.WebArcRadiusOuter_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Web Arc Radius Inner (mm)")> _
    Public Property WebArcRadiusInner_mm() As Single
        Get
            Return _multibeamSection.WebArcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.WebArcRadiusInner_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Flange Arc Radius Outer (mm)")> _
    Public Property FlangeArcRadiusOuter_mm() As Single
        Get
            Return _multibeamSection.FlangeArcRadiusOuter_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.FlangeArcRadiusOuter_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Flange Arc Radius Inner (mm)")> _
    Public Property FlangeArcRadiusInner_mm() As Single
        Get
            Return _multibeamSection.FlangeArcRadiusInner_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.FlangeArcRadiusInner_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Web Indent (mm)")> _
    Public Property WebIndent_mm() As Single
        Get
            Return _multibeamSection.WebIndent_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.WebIndent_mm = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Outer Web Height (mm)")> _
    Public Property OuterWebHeight_mm() As Single
        Get
            Return _multibeamSection.OuterWebHeight_mm
        End Get
        Set(ByVal value As Single)
            _multibeamSection.OuterWebHeight_mm = value
        End Set
    End Property

    ''' <summary>
    ''' The wrapped section must not be Nothing, because every getter and setter dereferences it.
    ''' </summary>
    Public Sub New(ByVal multibeamSection As MultibeamSection)
        _multibeamSection = multibeamSection
    End Sub

End Class

Friend Class MultibeamSectionUISort
    Inherits BaseSorter

    Public Sub New()
        ' These strings must match the adaptor's property names exactly. A renamed property drops
        ' out of this order and is listed after the named ones.
        Me.SortOrder = {"SectionReference", "SectionDepth_mm", "FlangeWidth_mm", _
                        "MiddleWebHeight_mm", "OverallGaugeThickness_mm", "LipWidth_mm", _
                        "LipHeight_mm", "WebArcRadiusOuter_mm", "WebArcRadiusInner_mm", _
                        "FlangeArcRadiusOuter_mm", "FlangeArcRadiusInner_mm", "WebIndent_mm", "OuterWebHeight_mm"}
    End Sub

End Class

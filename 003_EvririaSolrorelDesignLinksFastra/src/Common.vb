Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports Evriria.Solrorel.Design.Projects
#Region "Project Level"

''' <summary>
''' Project References class
''' </summary>
<TypeConverter(GetType(ProjectReferencesUISort))> _
Public Class ProjectReferencesUIAdaptor
    ''' <summary>
    ''' The wrapped references object. Every property below reads through to it when called, so
    ''' the grid shows its current values. Nothing here writes back.
    ''' </summary>
    Private _projectReferences As ProjectReferences
    Public Sub New(ByVal projectReferences As ProjectReferences)
        Me._projectReferences = projectReferences
    End Sub


    ''' <summary>
    ''' DisplayName sets only the label shown in the property grid. The sorter below refers to
    ''' the property name, JobNumber, not this label.
    ''' </summary>
    <DisplayName("Job Number")> _
    Public ReadOnly Property JobNumber() As String
        Get
            Return _projectReferences.JobNumber
        End Get
    End Property

    <DisplayName("Title")> _
    Public ReadOnly Property Title() As String
        Get
            Return _projectReferences.Title
        End Get
    End Property

    <DisplayName("Structure")> _
    Public ReadOnly Property StructureDetails() As String
        Get
            Return _projectReferences.StructureDetails
        End Get
    End Property

    <DisplayName("Engineer")> _
    Public ReadOnly Property Engineer() As String
        Get
            Return _projectReferences.Engineer
        End Get
    End Property
End Class
''' <summary>
''' Supplies the fixed field order for the property grid that the TypeConverter attribute on
''' ProjectReferencesUIAdaptor points to.
''' </summary>
Friend Class ProjectReferencesUISort
    Inherits BaseSorter
    Public Sub New()
        ' The entries are the adaptor's property names in display order, so a renamed property
        ' must be renamed here too.
        Me.SortOrder = New String() {"JobNumber", "Title", _
            "StructureDetails", "Engineer"}
    End Sub
End Class

#End Region

#Region "Site Level"
'--------------------------------
' Site
'--------------------------------
#Region "Building Gaps"


''' <summary>
''' A single gap value in whole millimetres. Its text form in XML carries one decimal place.
''' </summary>
Public Class BuildingGap
    Public Property BuildingGap_mm() As Integer
End Class

''' <summary>
''' A typed list of BuildingGap items built on CollectionBase. In XML it appears as one
''' BuildingGaps element holding space-separated numbers.
''' </summary>
Public Class BuildingGaps
    Inherits CollectionBase

    ''' <summary>
    ''' Casts the stored item back to BuildingGap. An index outside 0 to Count-1 throws from the
    ''' underlying list.
    ''' </summary>
    Public ReadOnly Property Item(ByVal index As Integer) _
        As BuildingGap
        Get
            Return CType(Me.List(index), BuildingGap)
        End Get
    End Property

    ''' <summary>
    ''' Returns the position at which the item was placed, as IList.Add does.
    ''' </summary>
    Public Function Add(ByVal value As BuildingGap) As Integer
        Return (Me.List.Add(value))
    End Function

    ''' <summary>
    ''' Appends to whatever is already in the collection and does not clear it first, so each
    ''' call adds its gaps after the existing ones.
    ''' </summary>
    Friend Sub Import(ByVal innerText As String)
        Dim buildingGaps_mm As String
        Dim db As BuildingGap
        ' Trims the outer spaces and then splits on single spaces. For example, "50.0 100.0"
        ' yields the tokens "50.0" and "100.0".
        For Each buildingGaps_mm In _
                (Split(innerText.Trim, " "))
            If buildingGaps_mm.Length <> 0 Then
                db = New BuildingGap
                ' CInt accepts the "0.0" text that Export writes, so "100.0" is read back as 100.
                db.BuildingGap_mm = CInt(buildingGaps_mm)
                Me.Add(db)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes nothing at all when the collection is empty. SiteGroundLevels.Export behaves
    ''' differently and always writes its element.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        If Count > 0 Then
            Dim buildingGaps_mm As String = ""
            Dim db As BuildingGap
            For Each db In Me
                ' Each value is written with one decimal place and a trailing space. For
                ' example, gaps of 50 and 100 build "50.0 100.0 ", which TrimEnd reduces to
                ' "50.0 100.0".
                buildingGaps_mm = buildingGaps_mm & _
                    db.BuildingGap_mm.ToString("0.0") & " "
            Next
            xmlTextWriter.WriteElementString("BuildingGaps", _
               buildingGaps_mm.TrimEnd)
        End If
    End Sub

End Class

''' <summary>
''' A read-only property-grid view of one BuildingGap. The linked sorter fixes the order of its
''' fields.
''' </summary>
<TypeConverter(GetType(BuildingGapUISort))> _
Public Class BuildingGapUIAdaptor
    Private _buildingGap As BuildingGap
    Public Sub New(ByVal buildingGap As BuildingGap)
        _buildingGap = buildingGap
    End Sub

    <DisplayName("Building Gap (mm)")> _
Public ReadOnly Property BuildingGap_mm() As Integer
        Get
            Return _buildingGap.BuildingGap_mm
        End Get
    End Property
End Class
Friend Class BuildingGapUISort
    Inherits BaseSorter
    Public Sub New()
        Me.SortOrder = New String() {"BuildingGap_mm"}
    End Sub
End Class

#End Region
#Region "Site Details"

''' <summary>
''' Site details
''' </summary> 
Public Class SiteDetails
    Public Enum BuildingFaces
        Face1
        Face2
        Face3
        Face4
    End Enum

    ''' <summary>
    ''' These are auto-implemented properties, so VB creates the backing fields _location,
    ''' _postCode and so on. Import and Export use those fields directly.
    ''' </summary>
    Public Property Location() As String
    Public Property OrdnanceSurveyReference() As String
    Public Property PostCode() As String
    Public Property SiteOrientation_Degree() As Short

    Public Property Altitude_m() As Double

    ''' <summary>
    ''' Browsable(False) keeps the collection out of any property grid that shows this object.
    ''' SiteDetailsUIAdaptor does not expose it either.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property SiteGroundLevels() As SiteGroundLevels

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property BuildingGaps() As BuildingGaps

    ''' <summary>
    ''' Takes the child nodes of a Site element in any order and ignores unknown names. A
    ''' repeated scalar element overwrites the earlier value, but each repeated SiteGroundLevels
    ''' or BuildingGaps element appends more items.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim xmlNode As XmlNode
        For Each xmlNode In sourceNodes
            With xmlNode
                Select Case .Name
                    Case "Location"
                        _location = .InnerText
                    Case "OSReference"
                        _ordnanceSurveyReference = .InnerText
                    Case "PostCode"
                        _postCode = .InnerText
                    Case "SiteOrientation"
                        ' CShort and CDbl parse with the current culture, as do the ToString
                        ' calls in Export. Text that is not numeric throws, and the whole
                        ' import stops there.
                        _siteOrientation_Degree = CShort(.InnerText)
                    Case "Altitude"
                        _altitude_m = CDbl(.InnerText)
                    Case "SiteGroundLevels"
                        ' Relies on the constructor having created both collections.
                        _siteGroundLevels.Import(.InnerText)
                    Case "BuildingGaps"
                        _buildingGaps.Import(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes a Site element whose child order is fixed. The two collections write their own
    ''' elements inside it, before the closing tag.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("Site", Nothing)
            .WriteElementString("Location", Me._location)
            .WriteElementString("OSReference", Me._ordnanceSurveyReference)
            .WriteElementString("PostCode", Me._postCode)
            .WriteElementString("SiteOrientation", Me._siteOrientation_Degree.ToString)
            .WriteElementString("Altitude", Me._altitude_m.ToString)
            Me._siteGroundLevels.Export(xmlTextWriter)
            Me._buildingGaps.Export(xmlTextWriter)
            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Creating both collections here means Import and Export never meet a Nothing collection
    ''' on a new object.
    ''' </summary>
    Public Sub New()

        _siteGroundLevels = New SiteGroundLevels
        _buildingGaps = New BuildingGaps

    End Sub

End Class

''' <summary>
''' User Interface Class for the Fastrak Site object
''' </summary>
<TypeConverter(GetType(SiteDetailsUISort))> _
Public Class SiteDetailsUIAdaptor
    ''' <summary>
    ''' The wrapped SiteDetails. Only its scalar fields are shown, and the ground levels and
    ''' gaps stay hidden.
    ''' </summary>
    Private _siteDetails As SiteDetails

    Public Sub New(ByVal siteDetails As SiteDetails)
        Me._siteDetails = siteDetails
    End Sub

    <DisplayName("Location")> _
    Public ReadOnly Property Location() As String
        Get
            Return _siteDetails.Location
        End Get
    End Property

    <DisplayName("Ordnance Survey Reference")> _
    Public ReadOnly Property OrdnanceSurveyReference() As String
        Get
            Return _siteDetails.OrdnanceSurveyReference
        End Get
    End Property

    <DisplayName("Post Code")> _
    Public ReadOnly Property PostCode() As String
        Get
            Return _siteDetails.PostCode
        End Get
    End Property

    <DisplayName("Site Orientation (Degrees)")> _
    Public ReadOnly Property SiteOrientation_Degree() As Short
        Get
            Return _siteDetails.SiteOrientation_Degree
        End Get
    End Property

    <DisplayName("Altitude (m)")> _
    Public ReadOnly Property Altitude_m() As Double
        Get
            Return _siteDetails.Altitude_m
        End Get
    End Property

End Class
''' <summary>
''' Lists the SiteDetailsUIAdaptor properties in the order the grid shows them.
''' </summary>
Friend Class SiteDetailsUISort
    Inherits BaseSorter
    Public Sub New()
        Me.SortOrder = New String() {"Location", _
            "OrdnanceSurveyReference", _
            "PostCode", _
            "SiteOrientation_Degree", _
            "Altitude_m"}
    End Sub
End Class

#End Region
#Region "Site Ground Levels"
''' <summary>
''' One ground level in whole millimetres. It is exported with one decimal place, the same way
''' as BuildingGap.
''' </summary>
Public Class SiteGroundLevel
    Public Property GroundLevel_mm() As Integer
End Class

Public Class SiteGroundLevels
    Inherits CollectionBase

    Public ReadOnly Property Item(ByVal index As Integer) _
        As SiteGroundLevel
        Get
            Return CType(Me.List(index), SiteGroundLevel)
        End Get
    End Property

    Public Function Add(ByVal value As SiteGroundLevel) As Integer
        Return (Me.List.Add(value))
    End Function

    ''' <summary>
    ''' Appends to the existing levels. Empty tokens are skipped. For example, " 0  -150 " trims
    ''' to "0  -150", splits into "0", "" and "-150", and adds only 0 and -150.
    ''' </summary>
    Friend Sub Import(ByVal innerText As String)
        For Each obj As String In Split(innerText.Trim, " ")
            If obj.Length <> 0 Then
                Dim sgl As New SiteGroundLevel
                sgl.GroundLevel_mm = CInt(obj)
                Me.Add(sgl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Always writes a SiteGroundLevels element, even an empty one when there are no levels.
    ''' Import reads that empty element back as zero levels.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        Dim oneString As String = ""
        Dim sgl As SiteGroundLevel
        For Each sgl In Me
            oneString = oneString & sgl.GroundLevel_mm.ToString("0.0") & " "
        Next
        xmlTextWriter.WriteElementString("SiteGroundLevels", oneString.TrimEnd)
    End Sub

End Class


''' <summary>
''' A read-only property-grid view of one SiteGroundLevel. The linked sorter fixes the order of
''' its fields.
''' </summary>
<TypeConverter(GetType(SiteGroundLevelUISort))> _
Public Class SiteGroundLevelUIAdaptor
    Private _siteGroundLevel As SiteGroundLevel
    Public Sub New(ByVal siteGroundLevel As SiteGroundLevel)
        _siteGroundLevel = siteGroundLevel
    End Sub

    <DisplayName("Ground Level (mm)")> _
    Public ReadOnly Property GroundLevel_mm() As Integer
        Get
            Return _siteGroundLevel.GroundLevel_mm()
        End Get
    End Property
End Class
Friend Class SiteGroundLevelUISort
    Inherits BaseSorter
    Public Sub New()
        Me.SortOrder = New String() {"GroundLevel_mm"}
    End Sub
End Class


#End Region

''' <summary>
''' Basic Snow Data
''' </summary>
Public Class BasicSnowData
    Public Property MethodCode() As String
    Public Property BasicSnowLoad_kNm2() As Double

    ''' <summary>
    ''' Reads the children of a Snow element. Only Code and Sb are recognised, and later
    ''' duplicates overwrite earlier ones.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim xmlNode As XmlNode
        For Each xmlNode In sourceNodes
            With xmlNode
                Select Case .Name
                    Case "Code"
                        _methodCode = .InnerText
                    Case "Sb"
                        _basicSnowLoad_kNm2 = CDbl(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes a Snow element with Code before Sb. Sb is written using the current culture's
    ''' number format.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("Snow", Nothing)
            .WriteElementString("Code", Me._methodCode)
            .WriteElementString("Sb", Me._basicSnowLoad_kNm2.ToString)
            .WriteEndElement()
        End With
    End Sub

End Class

''' <summary>
''' A read-only grid view of the snow data. Each property reads the wrapped object when it is
''' called.
''' </summary>
<TypeConverter(GetType(BasicSnowDataUISort))> _
Public Class BasicSnowDataUIAdaptor
    Private _basicSnowData As BasicSnowData
    Public Sub New(ByVal basicSnowData As BasicSnowData)
        _basicSnowData = basicSnowData
    End Sub

    <DisplayName("Method Code")> _
    Public ReadOnly Property MethodCode() As String
        Get
            Return _basicSnowData.MethodCode
        End Get
    End Property

    <DisplayName("Basic Snow Load (kN/m²)")> _
    Public ReadOnly Property BasicSnowLoad_kNm2() As Double
        Get
            Return _basicSnowData.BasicSnowLoad_kNm2
        End Get
    End Property
End Class
Friend Class BasicSnowDataUISort
    Inherits BaseSorter
    Public Sub New()
        Me.SortOrder = New String() {"MethodCode", "BasicSnowLoad_kNm2"}
    End Sub
End Class
''' <summary>
''' Basic Wind Data
''' </summary>
Public Class BasicWindData
    Public Property MethodCode() As String
    Public Property BasicWindSpeedVb_ms() As Double
    ''' <summary>
    ''' Hidden from property grids. The wind adaptor shows only the method code and the basic
    ''' speed, and each Direction has its own adaptor.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property DirectionalData() As DirectionalData

    ''' <summary>
    ''' Reads the children of a Wind element. Each DirectionalData child becomes one new
    ''' Direction appended to the collection, so several such elements give several directions.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim xmlNode As XmlNode
        For Each xmlNode In sourceNodes
            With xmlNode
                Select Case .Name
                    Case "Code"
                        _methodCode = .InnerText
                    Case "Vb"
                        _basicWindSpeedVb_ms = CDbl(.InnerText)
                    Case "DirectionalData"
                        _directionalData.Import(.ChildNodes)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes Code and Vb and then one DirectionalData element per Direction, which is the same
    ''' shape that Import reads.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("Wind", Nothing)
            .WriteElementString("Code", Me._methodCode)
            .WriteElementString("Vb", Me._basicWindSpeedVb_ms.ToString)
            Me._directionalData.Export(xmlTextWriter)
            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Creating the collection here lets Import and Export use it without a check for Nothing.
    ''' </summary>
    Public Sub New()
        _directionalData = New DirectionalData
    End Sub
End Class


''' <summary>
''' A read-only grid view of the wind data, limited to the method code and the basic wind speed.
''' </summary>
<TypeConverter(GetType(BasicWindDataUISort))> _
Public Class BasicWindDataUIAdaptor
    Private _basicWindData As BasicWindData
    Public Sub New(ByVal basicWindData As BasicWindData)
        _basicWindData = basicWindData
    End Sub

    <DisplayName("Method Code")> _
    Public ReadOnly Property MethodCode() As String
        Get
            Return _basicWindData.MethodCode
        End Get
    End Property

    <DisplayName("Vb - Basic Wind Speed (m/s)")> _
    Public ReadOnly Property BasicWindSpeedVb_ms() As Double
        Get
            Return _basicWindData.BasicWindSpeedVb_ms
        End Get
    End Property
End Class
Friend Class BasicWindDataUISort
    Inherits BaseSorter
    Public Sub New()
        Me.SortOrder = New String() {"MethodCode", "BasicWindSpeedVb_ms"}
    End Sub
End Class

''' <summary>
''' One wind direction's site factors. Its XML element names are the short codes used in the
''' Select below, such as Ho, Xo, Sa and Sp.
''' </summary>
Public Class Direction
    Public Enum GroundRoughnessTypes
        Sea
        Country
        Town
    End Enum


    Public Property WindDirection_Degree() As Short
    ''' <summary>
    ''' Starts as Sea, the first enum member and the default when the GroundRoughness element is
    ''' missing.
    ''' </summary>
    Public Property GroundRoughness() As GroundRoughnessTypes
    Public Property ObstructionHeight_Ho_m() As Integer
    Public Property ObstructionSpacing_Xo_m() As Integer
    Public Property DistanceToSea_km() As Integer
    Public Property DistanceToTown_km() As Integer
    Public Property AltitudeFactor_Sa() As Double
    Public Property SeasonalFactor_Ss() As Double
    Public Property ProbabilityFactor_Sp() As Double
    Public Property TopographicIncrement_Sh() As Double

    ''' <summary>
    ''' Reads the children of one DirectionalData element. Unknown names are ignored, and
    ''' integer and floating values are parsed with CInt and CDbl.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim xmlNode As XmlNode
        For Each xmlNode In sourceNodes
            With xmlNode
                Select Case .Name
                    Case "WindDirection"
                        _windDirection_Degree = CShort(.InnerText)
                    Case "GroundRoughness"
                        ' Only the exact texts Sea, Country and Town match. Any other text
                        ' leaves the current roughness unchanged.
                        Select Case .InnerText
                            Case "Sea"
                                _groundRoughness = GroundRoughnessTypes.Sea
                            Case "Country"
                                _groundRoughness = GroundRoughnessTypes.Country
                            Case "Town"
                                _groundRoughness = GroundRoughnessTypes.Town
                        End Select
                    Case "Ho"
                        _obstructionHeight_Ho_m = CInt(.InnerText)
                    Case "Xo"
                        _obstructionSpacing_Xo_m = CInt(.InnerText)
                    Case "DistToSea"
                        _distanceToSea_km = CInt(.InnerText)
                    Case "DistToTown"
                        _distanceToTown_km = CInt(.InnerText)
                    Case "Sa"
                        _altitudeFactor_Sa = CDbl(.InnerText)
                    Case "Ss"
                        _seasonalFactor_Ss = CDbl(.InnerText)
                    Case "Sp"
                        _probabilityFactor_Sp = CDbl(.InnerText)
                    Case "Sh"
                        _topographicIncrement_Sh = CDbl(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes the fields in a fixed order inside one DirectionalData element.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("DirectionalData", Nothing)
            .WriteElementString("WindDirection", _
               Me._windDirection_Degree.ToString)
            ' The enum name, such as Town, is the same text that Import matches, so the value
            ' round-trips.
            .WriteElementString("GroundRoughness", _
               Me._groundRoughness.ToString)
            .WriteElementString("Ho", Me._obstructionHeight_Ho_m.ToString)
            .WriteElementString("Xo", Me._obstructionSpacing_Xo_m.ToString)
            .WriteElementString("DistToSea", Me._distanceToSea_km.ToString)
            .WriteElementString("DistToTown", Me._distanceToTown_km.ToString)
            .WriteElementString("Sa", Me._altitudeFactor_Sa.ToString)
            .WriteElementString("Ss", Me._seasonalFactor_Ss.ToString)
            .WriteElementString("Sp", Me._probabilityFactor_Sp.ToString)
            .WriteElementString("Sh", Me._topographicIncrement_Sh.ToString)
            .WriteEndElement()
        End With
    End Sub
End Class

''' <summary>
''' A typed list of Direction items, with one item for each DirectionalData element.
''' </summary>
Public Class DirectionalData
    Inherits CollectionBase

    Public ReadOnly Property Item(ByVal index As Integer) _
        As Direction
        Get
            Return CType(Me.List(index), Direction)
        End Get
    End Property

    Public Function Add(ByVal value As Direction) As Integer
        Return (Me.List.Add(value))
    End Function

    ''' <summary>
    ''' Builds exactly one Direction from the given child nodes and appends it. The caller
    ''' passes the children of a single DirectionalData element.
    ''' </summary>
    Friend Sub Import(ByVal sourceNodes As XmlNodeList)
        Dim db As Direction = New Direction
        db.Import(sourceNodes)
        Me.Add(db)
    End Sub

    ''' <summary>
    ''' Each Direction writes its own DirectionalData element. An empty collection writes
    ''' nothing.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            Dim db As Direction
            For Each db In Me
                db.Export(xmlTextWriter)
            Next
        End With
    End Sub

End Class


''' <summary>
''' A read-only grid view of one Direction. Each property reads the wrapped object when it is
''' called.
''' </summary>
<TypeConverter(GetType(DirectionUISort))> _
Public Class DirectionUIAdaptor
    Private _direction As Direction
    Public Sub New(ByVal direction As Direction)
        _direction = direction
    End Sub

    <DisplayName("Wind Direction (Degrees)")> _
    Public ReadOnly Property WindDirection_Degree() As Short
        Get
            Return _direction.WindDirection_Degree
        End Get
    End Property

    <DisplayName("Ground Roughness")> _
    Public ReadOnly Property GroundRoughness() As Direction.GroundRoughnessTypes
        Get
            ' Returned as the enum, so the grid shows its member name.
            Return _direction.GroundRoughness
        End Get
    End Property

    <DisplayName("Ho - Obstruction Height (m)")> _
    Public ReadOnly Property ObstructionHeight_Ho_m() As Integer
        Get
            Return _direction.ObstructionHeight_Ho_m
        End Get
    End Property

    <DisplayName("Xo - Obstruction Spacing (m)")> _
    Public ReadOnly Property ObstructionSpacing_Xo_m() As Integer
        Get
            Return _direction.ObstructionSpacing_Xo_m
        End Get
    End Property

    <DisplayName("Distance To Sea (km)")> _
    Public ReadOnly Property DistanceToSea_km() As Integer
        Get
            Return _direction.DistanceToSea_km
        End Get
    End Property

    <DisplayName("Distance To Town (km)")> _
    Public ReadOnly Property DistanceToTown_km() As Integer
        Get
            Return _direction.DistanceToTown_km
        End Get
    End Property

    <DisplayName("Sa - Altitude Factor")> _
    Public ReadOnly Property AltitudeFactor_Sa() As Double
        Get
            Return _direction.AltitudeFactor_Sa
        End Get
    End Property

    <DisplayName("Ss - Seasonal Factor")> _
    Public ReadOnly Property SeasonalFactor_Ss() As Double
        Get
            Return _direction.SeasonalFactor_Ss
        End Get
    End Property

    <DisplayName("Sp - Probability Factor")> _
    Public ReadOnly Property ProbabilityFactor_Sp() As Double
        Get
            Return _direction.ProbabilityFactor_Sp
        End Get
    End Property

    <DisplayName("Sh - Topographic Increment")> _
    Public ReadOnly Property TopographicIncrement_Sh() As Double
        Get
            Return _direction.TopographicIncrement_Sh
        End Get
    End Property
End Class
''' <summary>
''' Sets the order of the DirectionUIAdaptor fields shown in the grid.
''' </summary>
Friend Class DirectionUISort
    Inherits BaseSorter
    Public Sub New()
        ' The entries are adaptor property names in display order. A property must be added
        ' here by name to gain a fixed position.
        Me.SortOrder = New String() {"WindDirection_Degree", _
            "GroundRoughness", _
            "ObstructionHeight_Ho_m", _
            "ObstructionSpacing_Xo_m", _
            "DistanceToSea_km", _
            "DistanceToTown_km", _
            "AltitudeFactor_Sa", _
            "SeasonalFactor_Ss", _
            "ProbabilityFactor_Sp", _
            "TopographicIncrement_Sh"}
    End Sub
End Class


#End Region

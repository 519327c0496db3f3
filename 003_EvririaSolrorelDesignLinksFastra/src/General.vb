Imports System.Xml

''' <summary>
''' Groups the project-wide parts of a transfer: change control, references, site, loads, wind and
''' snow. Each part maps to its own child element under a General XML element.
''' </summary>
Public Class General
  Private _parent As PortalTransfer
  ''' <summary>
  ''' The parts are created at construction so Import fills them in place and Export works on a
  ''' fresh instance.
  ''' </summary>
  Private _changeControl As ChangeControl = New ChangeControl
  Private _projectReferences As ProjectReferences = New ProjectReferences
  Private _siteDetails As SiteDetails = New SiteDetails
  Private _buildingLoads As BuildingLoads = New BuildingLoads
  Private _basicWindData As BasicWindData = New BasicWindData
  Private _basicSnowData As BasicSnowData = New BasicSnowData

  Public Property Parent() As PortalTransfer
    Get
      Return _parent
    End Get
    Set(ByVal Value As PortalTransfer)
      _parent = Value
    End Set
  End Property

  Public Property ChangeControl() As ChangeControl
    Get
      Return _changeControl
    End Get
    Set(ByVal Value As ChangeControl)
      _changeControl = Value
    End Set
  End Property

  Public Property ProjectReferences() As ProjectReferences
    Get
      Return _projectReferences
    End Get
    Set(ByVal Value As ProjectReferences)
      _projectReferences = Value
    End Set
  End Property

  Public Property SiteDetails() As SiteDetails
    Get
      Return _siteDetails
    End Get
    Set(ByVal Value As SiteDetails)
      _siteDetails = Value
    End Set
  End Property

  Public Property BuildingLoads() As BuildingLoads
    Get
      Return _buildingLoads
    End Get
    Set(ByVal Value As BuildingLoads)
      _buildingLoads = Value
    End Set
  End Property

  Public Property BasicWindData() As BasicWindData
    Get
      Return _basicWindData
    End Get
    Set(ByVal Value As BasicWindData)
      _basicWindData = Value
    End Set
  End Property

  Public Property BasicSnowData() As BasicSnowData
    Get
      Return _basicSnowData
    End Get
    Set(ByVal Value As BasicSnowData)
      _basicSnowData = Value
    End Set
  End Property

  ''' <summary>
  ''' Stores the owning transfer, then hands each child element to the part whose name it carries.
  ''' ChangeControl reads the element's attributes, while the other parts read its child elements.
  ''' Unknown names are skipped, and a repeated name imports into the same part again.
  ''' </summary>
  Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)
    Dim sourceNode As XmlNode

    _parent = parent
    For Each sourceNode In sourceNodes
      With sourceNode
        Select Case .Name
          Case "ChangeControl"
            _changeControl.Import(.Attributes)
          Case "References"
            _projectReferences.Import(.ChildNodes)
          Case "Site"
            _siteDetails.Import(.ChildNodes)
          Case "Loads"
            _buildingLoads.Import(.ChildNodes)
          Case "Wind"
            _basicWindData.Import(.ChildNodes)
          Case "Snow"
            _basicSnowData.Import(.ChildNodes)
        End Select
      End With
    Next sourceNode
  End Sub

  ''' <summary>
  ''' Each part writes its own element inside General in this fixed order. BuildingLoads and
  ''' ProjectReferences write the Loads and References names that Import looks for. Parent is not
  ''' written.
  ''' </summary>
  Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
    With xmlTextWriter
      .WriteStartElement("General")
      _changeControl.Export(xmlTextWriter)
      _projectReferences.Export(xmlTextWriter)
      _siteDetails.Export(xmlTextWriter)
      _buildingLoads.Export(xmlTextWriter)
      _basicWindData.Export(xmlTextWriter)
      _basicSnowData.Export(xmlTextWriter)
      .WriteEndElement()
    End With
  End Sub

End Class

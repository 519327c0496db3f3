Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Holds the dead, service and imposed area loads in kN/m² and copies them to and from the Loads
''' XML element.
''' </summary>
Public Class BuildingLoads
  Private _deadLoad_kNm2 As Double
  Private _serviceLoad_kNm2 As Double
  Private _imposedLoad_kNm2 As Double

  Public Property DeadLoad_kNm2() As Double
    Get
      Return _deadLoad_kNm2
    End Get
    Set(ByVal Value As Double)
      _deadLoad_kNm2 = Value
    End Set
  End Property

  Public Property ServiceLoad_kNm2() As Double
    Get
      Return _serviceLoad_kNm2
    End Get
    Set(ByVal Value As Double)
      _serviceLoad_kNm2 = Value
    End Set
  End Property

  Public Property ImposedLoad_kNm2() As Double
    Get
      Return _imposedLoad_kNm2
    End Get
    Set(ByVal Value As Double)
      _imposedLoad_kNm2 = Value
    End Set
  End Property

  ''' <summary>
  ''' Each value goes through CDbl, which parses with the current culture and throws
  ''' InvalidCastException on non-numeric text. Other element names are ignored, and an absent
  ''' element keeps its earlier value, which is 0 on a new object.
  ''' </summary>
  Friend Sub Import(ByVal sourceNodes As XmlNodeList)
    Dim sourceNode As XmlNode

    For Each sourceNode In sourceNodes
      With sourceNode
        Select Case .Name
          Case "Dead"
            _deadLoad_kNm2 = CDbl(.InnerText)
          Case "Service"
            _serviceLoad_kNm2 = CDbl(.InnerText)
          Case "Imposed"
            _imposedLoad_kNm2 = CDbl(.InnerText)
        End Select
      End With
    Next sourceNode
  End Sub

  Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
    With xmlTextWriter
      .WriteStartElement("Loads")
      ' ToString also uses the current culture, so a file reads back correctly only under a
      ' culture with the same decimal separator.
      .WriteElementString("Dead", _deadLoad_kNm2.ToString)
      .WriteElementString("Service", _serviceLoad_kNm2.ToString)
      .WriteElementString("Imposed", _imposedLoad_kNm2.ToString)
      .WriteEndElement()
    End With
  End Sub

End Class

''' <summary>
''' Read-only property-display view of a BuildingLoads object, labelled in kN/m².
''' </summary>
<TypeConverter(GetType(BuildingLoadsUISort))> _
Public Class BuildingLoadsUIAdaptor
  Private _buildingLoads As BuildingLoads

  Public Sub New(ByVal buildingLoads As BuildingLoads)
    _buildingLoads = buildingLoads
  End Sub

  <DisplayName("Dead Load (kN/m²)")> _
  Public ReadOnly Property DeadLoad_kNm2() As Double
    Get
      Return _buildingLoads.DeadLoad_kNm2
    End Get
  End Property

  <DisplayName("Service Load (kN/m²)")> _
  Public ReadOnly Property ServiceLoad_kNm2() As Double
    Get
      Return _buildingLoads.ServiceLoad_kNm2
    End Get
  End Property

  <DisplayName("Imposed Load (kN/m²)")> _
  Public ReadOnly Property ImposedLoad_kNm2() As Double
    Get
      Return _buildingLoads.ImposedLoad_kNm2
    End Get
  End Property

End Class

Class BuildingLoadsUISort
  Inherits BaseSorter

  Public Sub New()
    MyBase.New()
    ' An upper bound of 2 gives three entries, one per load.
    SortOrder = New String(2) {"DeadLoad_kNm2", "ServiceLoad_kNm2", "ImposedLoad_kNm2"}
  End Sub

End Class

Imports System.Xml

''' <summary>
''' Holds a project's job number, title, structure description and engineer as text, stored in a
''' References XML element.
''' </summary>
Public Class ProjectReferences
  Private _jobNumber As String
  Private _title As String
  Private _structureDetails As String
  Private _engineer As String

  Public Property JobNumber() As String
    Get
      Return _jobNumber
    End Get
    Set(ByVal Value As String)
      _jobNumber = Value
    End Set
  End Property

  Public Property Title() As String
    Get
      Return _title
    End Get
    Set(ByVal Value As String)
      _title = Value
    End Set
  End Property

  Public Property StructureDetails() As String
    Get
      Return _structureDetails
    End Get
    Set(ByVal Value As String)
      _structureDetails = Value
    End Set
  End Property

  Public Property Engineer() As String
    Get
      Return _engineer
    End Get
    Set(ByVal Value As String)
      _engineer = Value
    End Set
  End Property

  ''' <summary>
  ''' Copies the inner text of the JobNumber, Title, Structure and Engineer children, with
  ''' Structure feeding StructureDetails. Other elements are ignored, and a missing one leaves its
  ''' field unchanged.
  ''' </summary>
  Friend Sub Import(ByVal sourceNodes As XmlNodeList)
    Dim sourceNode As XmlNode

    For Each sourceNode In sourceNodes
      With sourceNode
        Select Case .Name
          Case "JobNumber"
            _jobNumber = .InnerText
          Case "Title"
            _title = .InnerText
          Case "Structure"
            _structureDetails = .InnerText
          Case "Engineer"
            _engineer = .InnerText
        End Select
      End With
    Next sourceNode
  End Sub

  Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
    With xmlTextWriter
      .WriteStartElement("References")
      ' A field still set to Nothing is written as an empty element, so it reads back as an
      ' empty string rather than Nothing.
      .WriteElementString("JobNumber", _jobNumber)
      .WriteElementString("Title", _title)
      .WriteElementString("Structure", _structureDetails)
      .WriteElementString("Engineer", _engineer)
      .WriteEndElement()
    End With
  End Sub

End Class

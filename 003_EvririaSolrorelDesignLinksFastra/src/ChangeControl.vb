Imports System.Xml

''' <summary>
''' Who last wrote a section of the exchange file and when. Each section holds one and writes it as
''' a ChangeControl element with ProgramName and TimeStamp attributes. A TimeStamp of
''' DateTime.MinValue means unset, which PortalTransfer's DateMin and DateMax skip.
''' </summary>
Public Class ChangeControl

    Private _programName As String = ""
    Private _timeStamp As Date = DateTime.MinValue

    Public Property ProgramName() As String
        Get
            Return _programName
        End Get
        Set(ByVal Value As String)
            _programName = Value
        End Set
    End Property

    Public Property TimeStamp() As Date
        Get
            Return _timeStamp
        End Get
        Set(ByVal Value As Date)
            _timeStamp = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the two attributes; a missing one keeps its value. TimeStamp is an XML dateTime.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection)
        For Each attribute As XmlAttribute In sourceAttributes
            With attribute
                Select Case .Name
                    Case "ProgramName" : _programName = .InnerText
                    Case "TimeStamp" : _timeStamp = XmlConvert.ToDateTime(.InnerText, XmlDateTimeSerializationMode.RoundtripKind)
                End Select
            End With
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteStartElement("ChangeControl")
            .WriteAttributeString("ProgramName", _programName)
            .WriteAttributeString("TimeStamp", XmlConvert.ToString(_timeStamp, XmlDateTimeSerializationMode.RoundtripKind))
            .WriteEndElement()
        End With
    End Sub

End Class

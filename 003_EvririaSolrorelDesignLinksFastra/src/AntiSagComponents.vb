Imports System.Xml

''' <summary>
''' The anti-sag components of a purlin or rail. The program does not interpret them: the
''' attributes of the AntiSagComponents element are kept as read and written back unchanged, and
''' a member that had no such element writes none.
''' </summary>
Public Class AntiSagComponents

    Private _imported As Boolean
    Private _attributes As New List(Of KeyValuePair(Of String, String))

    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection)
        _imported = True
        For Each attribute As XmlAttribute In sourceAttributes
            _attributes.Add(New KeyValuePair(Of String, String)(attribute.Name, attribute.InnerText))
        Next
    End Sub

    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        If _imported Then
            With xmlTextWriter
                .WriteStartElement("AntiSagComponents")
                For Each attribute As KeyValuePair(Of String, String) In _attributes
                    .WriteAttributeString(attribute.Key, attribute.Value)
                Next
                .WriteEndElement()
            End With
        End If
    End Sub

End Class

Imports System.Xml


''' <summary>
''' One grid line: a grid reference, a frame reference and a distance along the building in whole
''' millimetres. It is read from and written to a single XML element.
''' </summary>
Public Class GridLine
    Private _gridReference, _frameReference As String

    Private _distanceAlongBuilding_mm As Integer


    '* ------------------------------------------------------------------------------
    Public Property GridReference() As String

        Get
            Return _gridReference
        End Get

        Set(ByVal Value As String)
            _gridReference = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Public Property FrameReference() As String

        Get
            Return _frameReference
        End Get

        Set(ByVal Value As String)
            _frameReference = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Public Property DistanceAlongBuilding_mm() As Integer

        Get
            Return _distanceAlongBuilding_mm
        End Get

        Set(ByVal Value As Integer)
            _distanceAlongBuilding_mm = Value
        End Set
    End Property

    '* ------------------------------------------------------------------------------
    Friend Sub [Import](ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        ' Only the GridRef attribute is read and any other attribute is ignored. If it is missing,
        ' the reference stays as it was, Nothing on a new line.
        For Each attribute As XmlAttribute In sourceAttributes
            With attribute
                Select Case .Name
                    Case "GridRef"
                        _gridReference = .InnerText
                End Select
            End With
        Next

        For Each node As XmlNode In sourceNodes
            With node
                Select Case .Name
                    Case "FrameReference"
                        _frameReference = .InnerText

                    Case "DistAlongBuilding"
                        ' CInt converts the text and rounds any fraction to the nearest integer,
                        ' with halves going to even, so "2500.5" becomes 2500. Non-numeric text
                        ' raises InvalidCastException and leaves the remaining nodes unread.
                        _distanceAlongBuilding_mm = CInt(.InnerText)
                End Select
            End With
        Next
    End Sub

    '* ------------------------------------------------------------------------------
    Friend Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' Each grid line is written as its own element named GridLineList. The attribute and
            ' child names match the ones Import looks for, so the values read back under the same
            ' fields.
            .WriteStartElement("GridLineList")
            .WriteAttributeString("GridRef", _gridReference)
            .WriteElementString("FrameReference", _frameReference)
            .WriteElementString("DistAlongBuilding", _distanceAlongBuilding_mm.ToString)
            .WriteEndElement()
        End With
    End Sub
End Class

Imports System.Xml

Imports Evriria.Drawing

''' <summary>
''' One point of the exchange file in millimetres: x along the building, y across it, z up. It is
''' read from and written to the x, y and z attributes of a wrapper element (StartCoords, EndCoords,
''' CentreCoords) that the caller opens and closes.
''' </summary>
Public Class Coordinates

    Private _x As Double
    Private _y As Double
    Private _z As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal point As Point3DR)
        _x = point.X
        _y = point.Y
        _z = point.Z
    End Sub

    ''' <summary>
    ''' A point picked on a design surface of height h, with the model origin l from the left and t
    ''' down from the top, turned back into plan x and y; z is 0.
    ''' </summary>
    Public Sub New(ByVal screenPoint As System.Drawing.Point, ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal topMargin As Double)
        Me.New(Point3DR.FromPoint_OnScreenPlan(screenPoint, viewHeight, leftMargin, topMargin))
    End Sub

    Public Property x() As Double
        Get
            Return _x
        End Get
        Set(ByVal Value As Double)
            _x = Value
        End Set
    End Property

    Public Property y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property

    Public Property z() As Double
        Get
            Return _z
        End Get
        Set(ByVal Value As Double)
            _z = Value
        End Set
    End Property

    Public Function ToPoint3DR() As Point3DR
        Return New Point3DR(_x, _y, _z)
    End Function

    Public Function ToPoint2DR() As Point2DR
        Return New Point2DR(_x, _y)
    End Function

    Public Function ToPoint3DR_OnScreenPlan(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal topMargin As Double) As Point3DR
        Return ToPoint3DR().ToPoint3DR_OnScreenPlan(viewHeight, leftMargin, topMargin)
    End Function

    Public Function ToPoint3DR_OnScreenAcross(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal topMargin As Double) As Point3DR
        Return ToPoint3DR().ToPoint3DR_OnScreenAcross(viewHeight, leftMargin, topMargin)
    End Function

    Public Function ToPoint3DR_OnScreenAlong(ByVal viewHeight As Double, ByVal leftMargin As Double, ByVal topMargin As Double) As Point3DR
        Return ToPoint3DR().ToPoint3DR_OnScreenAlong(viewHeight, leftMargin, topMargin)
    End Function

    ''' <summary>
    ''' Reads the x, y and z attributes; a missing one keeps its value. Numbers are read with the
    ''' current culture, as Export writes them.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection)
        For Each attribute As XmlAttribute In sourceAttributes
            With attribute
                Select Case .Name
                    Case "x" : _x = CDbl(.InnerText)
                    Case "y" : _y = CDbl(.InnerText)
                    Case "z" : _z = CDbl(.InnerText)
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes the three attributes onto the element the caller has open.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            .WriteAttributeString("x", _x.ToString)
            .WriteAttributeString("y", _y.ToString)
            .WriteAttributeString("z", _z.ToString)
        End With
    End Sub

End Class

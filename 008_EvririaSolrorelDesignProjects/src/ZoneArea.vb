Imports Evriria.Drawing

''' <summary>
''' Holds the plan outline of a zone, as a Polygon2DF, alongside an untyped link back to its
''' owner.
''' </summary>
Public Class ZoneArea
    Public Sub New()
        _parent = Nothing
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me._parent = parent
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the back-reference out of XML serialization, so only the outline is
    ''' written.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Return _parent
        End Get
        Set(ByVal value As Object)
            _parent = value
        End Set
    End Property
    Private _parent As Object = Nothing

    ''' <summary>
    ''' The polygon is stored and returned as given, with no validation.
    ''' </summary>
    Public Property PlanPolygon() As Polygon2DF
        Get
            Return _planPolygon
        End Get
        Set(ByVal value As Polygon2DF)
            _planPolygon = value
        End Set
    End Property
    Private _planPolygon As Polygon2DF

End Class

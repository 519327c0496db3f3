Imports System.Xml


''' <summary>
''' A typed CollectionBase of GablePost items, holding one entry per post element read from the XML
''' and giving the overall extents of all posts in millimetres.
''' </summary>
Public Class GablePostList
    Inherits CollectionBase

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' Seeded with Double.MaxValue so the first post always replaces it, and an empty list
            ' returns it unchanged. Each post supplies its own minimum, so posts with minimum X of
            ' 6000 and 0 give 0.
            Dim X As Double = Double.MaxValue

            For Each gablePost As GablePost In Me
                X = Math.Min(X, gablePost.MinimumXCoordinate_mm)
            Next

            Return X
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim Y As Double = Double.MaxValue

            For Each gablePost As GablePost In Me
                Y = Math.Min(Y, gablePost.MinimumYCoordinate_mm)
            Next

            Return Y
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim Z As Double = Double.MaxValue

            For Each gablePost As GablePost In Me
                Z = Math.Min(Z, gablePost.MinimumZCoordinate_mm)
            Next

            Return Z
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            ' The mirror of the minimum properties. It is seeded with Double.MinValue, so an empty
            ' list reports a minimum larger than its maximum.
            Dim X As Double = Double.MinValue

            For Each gablePost As GablePost In Me
                X = Math.Max(X, gablePost.MaximumXCoordinate_mm)
            Next

            Return X
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim Y As Double = Double.MinValue

            For Each gablePost As GablePost In Me
                Y = Math.Max(Y, gablePost.MaximumYCoordinate_mm)
            Next

            Return Y
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim Z As Double = Double.MinValue

            For Each gablePost As GablePost In Me
                Z = Math.Max(Z, gablePost.MaximumZCoordinate_mm)
            Next

            Return Z
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Default Public ReadOnly Property GablePost(ByVal index As Integer) As GablePost
        Get
            ' The cast is needed because CollectionBase stores items as Object. An index outside 0
            ' to Count - 1 raises ArgumentOutOfRangeException from the underlying list.
            Return CType(List(index), GablePost)
        End Get
    End Property


    '* ------------------------------------------------------------------------------
    Public Function Add(ByVal value As GablePost) As Integer
        ' Returns the zero-based position at which the post was appended, which is Count - 1 after
        ' the call.
        Return (List.Add(value))
    End Function


    '* ------------------------------------------------------------------------------
    Friend Sub Import(ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        ' Each call turns one XML element, passed as its attributes and child nodes, into a new
        ' post and appends it. Posts therefore keep the order in which the elements were read.
        Dim gablePost As New GablePost()

        gablePost.Import(sourceAttributes, sourceNodes)
        Add(gablePost)
    End Sub

    '* ------------------------------------------------------------------------------
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' Posts are written one after another at the writer's current position, so the caller
            ' has to open and close any enclosing element.
            For Each gablePost As GablePost In Me
                gablePost.Export(xmlTextWriter)
            Next
        End With
    End Sub
End Class

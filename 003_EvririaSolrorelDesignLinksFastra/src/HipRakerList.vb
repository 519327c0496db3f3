Imports System.Xml

Imports Evriria.Drawing
''' <summary>
''' A typed CollectionBase of HipRaker items, with overall extents, lookup by member identifier and
''' lookup by position within a bay.
''' </summary>
Public Class HipRakerList : Inherits CollectionBase

    '* ------------------------------------------------------------------------------
    Friend Sub [Import](ByVal sourceAttributes As XmlAttributeCollection, ByVal sourceNodes As XmlNodeList)
        ' Each call turns one XML element into a new raker appended at the end, so the list keeps
        ' the order of the source.
        Dim hipRaker As New HipRaker()

        hipRaker.Import(sourceAttributes, sourceNodes)
        Add(hipRaker)
    End Sub

    '* ------------------------------------------------------------------------------
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter
            ' Writes every raker in list order as sibling elements at the writer's current
            ' position; the caller opens and closes any enclosing element.
            For Each frame As HipRaker In Me
                frame.Export(xmlTextWriter)
            Next
        End With
    End Sub

    ' *  Properties (geometry)
    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            ' All six extents use the same seeding: minima start at Double.MaxValue and maxima at
            ' Double.MinValue, so an empty list reports a minimum above its maximum. Two rakers
            ' with minimum X of 0 and 6000 give 0.
            Dim X As Double = Double.MaxValue

            For Each hipRaker As HipRaker In Me
                X = Math.Min(X, hipRaker.MinimumXCoordinate_mm)
            Next

            Return X
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim Y As Double = Double.MaxValue

            For Each hipRaker As HipRaker In Me
                Y = Math.Min(Y, hipRaker.MinimumYCoordinate_mm)
            Next

            Return Y
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim Z As Double = Double.MaxValue

            For Each hipRaker As HipRaker In Me
                Z = Math.Min(Z, hipRaker.MinimumZCoordinate_mm)
            Next

            Return Z
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim X As Double = Double.MinValue

            For Each hipRaker As HipRaker In Me
                X = Math.Max(X, hipRaker.MaximumXCoordinate_mm)
            Next

            Return X
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim Y As Double = Double.MinValue

            For Each hipRaker As HipRaker In Me
                Y = Math.Max(Y, hipRaker.MaximumYCoordinate_mm)
            Next

            Return Y
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim Z As Double = Double.MinValue

            For Each hipRaker As HipRaker In Me
                Z = Math.Max(Z, hipRaker.MaximumZCoordinate_mm)
            Next

            Return Z
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    '*  Properties (collection)
    '* ------------------------------------------------------------------------------
    Default Public ReadOnly Property HipRaker(ByVal index As Integer) As HipRaker
        Get
            ' An out-of-range index throws ArgumentOutOfRangeException from the underlying list.
            Return CType(List(index), HipRaker)
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Default Public ReadOnly Property HipRaker(ByVal memberId As String) As HipRaker
        Get
            ' Returns the first raker in list order whose MemberId equals the given text, so later
            ' rakers with a duplicate identifier are never returned here. Nothing means no match.
            For Each raker As HipRaker In Me
                If raker.MemberId = memberId Then Return raker
            Next

            Return Nothing
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    Default Public ReadOnly Property HipRaker(ByVal Origin_mm As Point3DF, ByVal frameWidth_mm As Single, ByVal bayOrigin_mm As Point3DF, ByVal bayPosition As Projects.BayPurlin.BayPositions, ByVal alongTheBuilding As Boolean) As HipRaker
        Get
            ' The flag only chooses which orientation is compared with bayPosition,
            ' BayPositionAlong or BayPositionAcross. The position test that follows is identical
            ' in both branches.
            If alongTheBuilding Then
                For Each raker As HipRaker In Me
                    With raker
                        If .BayPositionAlong = bayPosition Then
                            ' The start must lie strictly within 2 mm of the bay origin in x. Both
                            ' ends must lie in y from 1 mm before the bay origin to 1 mm past
                            ' Origin_mm.Y plus frameWidth_mm. With bayOrigin (6000, 0),
                            ' Origin_mm.Y 0 and a frame width of 12000, a raker starting at x
                            ' 6001.5 and running from y 0 to 6000 matches, while one starting at x
                            ' 6002 does not.
                            If Math.Abs(.StartCoordinates_mm.x - bayOrigin_mm.X) < 2.0 AndAlso _
                               .StartCoordinates_mm.y >= (bayOrigin_mm.Y - 1.0F) AndAlso _
                               .StartCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F) AndAlso _
                               .EndCoordinates_mm.y >= (bayOrigin_mm.Y - 1.0F) AndAlso _
                               .EndCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F) Then

                                Return raker
                            End If
                        End If
                    End With
                Next
            Else
                For Each raker As HipRaker In Me
                    With raker
                        If .BayPositionAcross = bayPosition Then
                            If Math.Abs(.StartCoordinates_mm.x - bayOrigin_mm.X) < 2.0 AndAlso _
                               .StartCoordinates_mm.y >= (bayOrigin_mm.Y - 1.0F) AndAlso _
                               .StartCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F) AndAlso _
                               .EndCoordinates_mm.y >= (bayOrigin_mm.Y - 1.0F) AndAlso _
                               .EndCoordinates_mm.y <= (Origin_mm.Y + frameWidth_mm + 1.0F) Then

                                Return raker
                            End If
                        End If
                    End With
                Next
            End If

            ' Reached only when no raker passes both the orientation test and the position test.
            Return Nothing
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    '*  Methods
    '* ------------------------------------------------------------------------------
    Public Function Add(ByVal value As HipRaker) As Integer
        ' Returns the zero-based index of the appended raker.
        Return (List.Add(value))
    End Function
End Class

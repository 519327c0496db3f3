Imports System.Drawing
Imports System.Globalization
Imports System.Text

Namespace Drawing

    ''' <summary>
    ''' Writes the parts of an ASCII DXF drawing (AutoCAD R12 group codes) as text: the header,
    ''' the opening of the entities section, LINE and TEXT entities, rectangles as four LINEs, the
    ''' end of a section and the end of the file. A whole file is CreateHeader, CreateEntities,
    ''' the entities, CreateEndSection and CreateEndOfFile, in that order. Every entity lies on
    ''' layer 0 at Z 0, with the nearest AutoCAD colour index to the given colour.
    ''' </summary>
    Public NotInheritable Class DXFExport

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The AutoCAD colour indices 1 to 9 and their colours; index 7 prints black on a white
        ''' sheet and white on a black screen, so black maps to it.
        ''' </summary>
        Private Shared ReadOnly _colourIndices As Color() = {Color.Red, Color.Yellow, Color.Lime, Color.Cyan, Color.Blue, Color.Magenta, Color.Black, Color.FromArgb(128, 128, 128), Color.FromArgb(192, 192, 192)}

        ''' <summary>
        ''' HEADER section giving the drawing version, R12 (AC1009).
        ''' </summary>
        Public Shared Function CreateHeader() As String
            Return Pairs(0, "SECTION", 2, "HEADER", 9, "$ACADVER", 1, "AC1009", 0, "ENDSEC")
        End Function

        ''' <summary>
        ''' Opens the ENTITIES section; close it with CreateEndSection.
        ''' </summary>
        Public Shared Function CreateEntities() As String
            Return Pairs(0, "SECTION", 2, "ENTITIES")
        End Function

        Public Shared Function CreateEndSection() As String
            Return Pairs(0, "ENDSEC")
        End Function

        Public Shared Function CreateEndOfFile() As String
            Return Pairs(0, "EOF")
        End Function

        Public Shared Function CreateLine(ByVal colour As Color, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As String
            Return Pairs(0, "LINE", 8, "0", 62, ColourIndex(colour), 10, x1, 20, y1, 30, 0, 11, x2, 21, y2, 31, 0)
        End Function

        ''' <summary>
        ''' Four LINEs round the rectangle that has the segment from startPoint to endPoint as one
        ''' side and extends width to its left (counter-clockwise from the direction of travel).
        ''' For example, (0,0) to (100,0) with width 10 gives the corners (0,0), (100,0),
        ''' (100,10) and (0,10).
        ''' </summary>
        Public Shared Function CreateRectangle(ByVal colour As Color, ByVal startPoint As PointF, ByVal endPoint As PointF, ByVal width As Single) As String
            Dim length As Single = Line2DF.LengthF(startPoint, endPoint)
            Dim offset As New PointF(0, 0)
            If length > 0 Then
                offset = New PointF(-(endPoint.Y - startPoint.Y) / length * width, (endPoint.X - startPoint.X) / length * width)
            End If
            Dim corners As PointF() = {startPoint, endPoint, New PointF(endPoint.X + offset.X, endPoint.Y + offset.Y), New PointF(startPoint.X + offset.X, startPoint.Y + offset.Y)}
            Dim s As New StringBuilder
            For i As Integer = 0 To 3
                Dim a As PointF = corners(i)
                Dim b As PointF = corners((i + 1) Mod 4)
                s.Append(CreateLine(colour, a.X, a.Y, b.X, b.Y))
            Next
            Return s.ToString()
        End Function

        ''' <summary>
        ''' TEXT with its insertion point at the bottom left, height in drawing units and rotation
        ''' in degrees counter-clockwise.
        ''' </summary>
        Public Shared Function CreateText(ByVal colour As Color, ByVal x As Single, ByVal y As Single, ByVal height As Single, ByVal text As String, ByVal rotation As Single) As String
            Return Pairs(0, "TEXT", 8, "0", 62, ColourIndex(colour), 10, x, 20, y, 30, 0, 40, height, 1, text, 50, rotation)
        End Function

        Private Shared Function ColourIndex(ByVal colour As Color) As Integer
            Dim best As Integer = 7
            Dim bestDistance As Integer = Integer.MaxValue
            For i As Integer = 0 To _colourIndices.Length - 1
                Dim c As Color = _colourIndices(i)
                Dim distance As Integer = (CInt(colour.R) - c.R) ^ 2 + (CInt(colour.G) - c.G) ^ 2 + (CInt(colour.B) - c.B) ^ 2
                If distance < bestDistance Then
                    best = i + 1
                    bestDistance = distance
                End If
            Next
            Return best
        End Function

        ''' <summary>
        ''' Writes group code and value pairs, one per line, with numbers in invariant culture.
        ''' </summary>
        Private Shared Function Pairs(ByVal ParamArray codesAndValues As Object()) As String
            Dim s As New StringBuilder
            For i As Integer = 0 To codesAndValues.Length - 1
                s.Append(Convert.ToString(codesAndValues(i), CultureInfo.InvariantCulture)).Append(ControlChars.CrLf)
            Next
            Return s.ToString()
        End Function

    End Class

End Namespace

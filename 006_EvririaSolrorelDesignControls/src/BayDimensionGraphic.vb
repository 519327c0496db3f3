Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a horizontal dimension across a bay: two vertical extension lines, a dimension line
''' halfway down them with an arrowhead at each end, and a caption written vertically.
''' </summary>
Public Class BayDimensionGraphic
    Inherits DimensionGraphic

    ''' <summary>
    ''' Nothing for an Integer is 0, and the constructor sets the real value.
    ''' </summary>
    Private _dimensionHeight As Integer = Nothing
    Private _textsize As SizeF

    Public Property DimensionHeight() As Integer
        Get
            Return _dimensionHeight
        End Get
        Set(ByVal Value As Integer)
            _dimensionHeight = Value
        End Set
    End Property

    Public Property TextSize() As SizeF
        Get
            Return _textsize
        End Get
        Set(ByVal Value As SizeF)
            _textsize = Value
        End Set
    End Property

    Public Sub New(ByVal text As String, ByVal font As Font, ByVal textColor As Color, ByVal textSize As SizeF, ByVal dimensionHeight As Integer, ByVal dimensionWidth As Integer, ByVal posX As Integer, ByVal posY As Integer, ByVal rotation As Single)
        MyBase.New(text, font, textColor, posX, posY, dimensionWidth, Nothing, rotation)
        ' Height covers the caption length, half the extension lines and a further 20; for
        ' example, a text width of 300 and a dimensionHeight of 1000 give 820.
        Me.Height = textSize.Width + (dimensionHeight / 2) + 20
        Me._dimensionHeight = dimensionHeight
    End Sub


    Public Overrides Sub Draw(ByVal g As Graphics)
        If _visible Then
            Dim origin As GraphicsContainer
            origin = g.BeginContainer

            ' CInt rounds halves to even, so a Width of 4001 places the caption at X + 2000.
            Dim x As Integer = CInt((Me.Width / 2) + Me.Position.X)
            Dim y As Integer = CInt((_dimensionHeight / 2) + Me.Position.Y)

            ' The caption runs vertically, starting 10 units below the dimension line at the
            ' horizontal middle.
            Using textBrush As New SolidBrush(_textColor), textFormat As New StringFormat(StringFormatFlags.DirectionVertical)
                g.DrawString(_text, _font, textBrush, x, (y + 10), textFormat)
            End Using

            Using linePen As New Pen(Color.Black, 6)
            g.DrawLine(linePen, Me.Position.X, Me.Position.Y, Me.Position.X, Me.Position.Y + _dimensionHeight)
            g.DrawLine(linePen, Me.Position.X + Me.Width, Me.Position.Y, Me.Position.X + Me.Width, Me.Position.Y + _dimensionHeight)

            ' The arrowheads are a fixed 200 long and 150 wide and do not scale with Width; their
            ' tips sit on the extension lines and point outwards.
            g.FillPolygon(Brushes.Black, New Point() {New Point(Me.Position.X, y), New Point(Me.Position.X + 200, y + 75), New Point(Me.Position.X + 200, y - 75)})

            g.DrawLine(linePen, Me.Position.X, y, Me.Position.X + Me.Width, y)
            End Using

            g.FillPolygon(Brushes.Black, New Point() {New Point(Me.Position.X + Me.Width, y), New Point(Me.Position.X + Me.Width - 200, y + 75), New Point(Me.Position.X + Me.Width - 200, y - 75)})

            g.EndContainer(origin)
        End If
    End Sub


    Public Overrides Function ToDXF() As String
        Dim sTemp As String
        Return sTemp
    End Function

End Class

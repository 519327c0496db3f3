Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a vertical dimension for a frame height: horizontal extension lines across Width at the
''' top and bottom, a centred vertical line between them with arrowheads, and the caption beside its
''' middle.
''' </summary>
Public Class FrameDimensionGraphic
    Inherits DimensionGraphic

    Public Sub New(ByVal text As String, ByVal font As Font, ByVal textColor As Color, ByVal posX As Integer, ByVal posY As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Single)
        MyBase.New(text, font, textColor, posX, posY, width, height, rotation)
    End Sub


    Public Overrides Sub Draw(ByVal g As Graphics)
        If _visible Then
            Dim origin As GraphicsContainer
            origin = g.BeginContainer

            ' The caption sits 10 units right of the dimension line at half Height, and since
            ' DrawString places text by its top-left corner, the top edge of the text lies at
            ' mid-height.
            Dim y As Integer = CInt(Me.Position.Y + (Me.Height / 2))

            Using textBrush As New SolidBrush(_textColor)
                g.DrawString(_text, _font, textBrush, CInt((Me.Position.X + (Me.Width / 2)) + 10), y)
            End Using

            Using linePen As New Pen(Color.Black, 6)
            g.DrawLine(linePen, Me.Position.X, Me.Position.Y, (Me.Position.X + Me.Width), Me.Position.Y)
            g.DrawLine(linePen, Me.Position.X, (Me.Position.Y + Me.Height), (Me.Position.X + Me.Width), (Me.Position.Y + Me.Height))

            ' The top arrowhead's tip touches the top extension line and spreads 150 down and 75
            ' to each side, and the bottom arrowhead mirrors it; these vertical positions use
            ' Size.Height, while the extension lines use Height.
            g.FillPolygon(Brushes.Black, New Point() {New Point(CInt((Me.Width / 2) + Me.Position.X), Me.Position.Y), New Point(CInt((Me.Width / 2) + Me.Position.X) + 75, Me.Position.Y + 150), New Point(CInt((Me.Width / 2) + Me.Position.X) - 75, Me.Position.Y + 150)})

            g.DrawLine(linePen, CInt((Me.Width / 2) + Me.Position.X), Me.Position.Y, CInt((Me.Width / 2) + Me.Position.X), (Me.Position.Y + Me.Size.Height))
            End Using

            g.FillPolygon(Brushes.Black, New Point() {New Point(CInt((Me.Width / 2) + Me.Position.X), Me.Position.Y + Me.Size.Height), New Point(CInt((Me.Width / 2) + Me.Position.X) + 75, (Me.Position.Y + Me.Size.Height) - 150), New Point(CInt((Me.Width / 2) + Me.Position.X) - 75, (Me.Position.Y + Me.Size.Height) - 150)})

            g.EndContainer(origin)

        End If
    End Sub

End Class

Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Base class for dimension markers: it adds caption text, font and colour to GraphicObject's
''' position, size and rotation, and its own Draw draws nothing, so subclasses supply the marks.
''' </summary>
Public Class DimensionGraphic
    Inherits GraphicObject

    Protected _text As String = String.Empty
    Protected _font As Font = Nothing
    Protected _textColor As Color = Color.Black

    Public Overridable Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return _textColor
        End Get
        Set(ByVal Value As Color)
            _textColor = Value
        End Set
    End Property

    Public Sub New(ByVal text As String, ByVal font As Font, ByVal textColor As Color, ByVal posX As Integer, ByVal posY As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Single)
        ' GraphicObject handles position, size and rotation, and only the caption fields are kept
        ' here.
        MyBase.New(posX, posY, width, height, rotation)
        Me._text = text
        Me._font = font
        Me._textColor = textColor
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)

    End Sub


    ''' <summary>
    ''' Path outlines the marker's bounding box from m_position and m_size rather than the drawn
    ''' lines and arrowheads, and it ignores rotation.
    ''' </summary>
    Public Overrides Function Path() As GraphicsPath
        Dim dimensionPath As New GraphicsPath
        Dim r As New Rectangle(m_position.X, m_position.Y, m_size.Width, m_size.Height)
        With dimensionPath
            .StartFigure()
            .AddRectangle(r)
            .CloseFigure()
        End With
        Return dimensionPath
    End Function

    Public Overrides Function ToDXF() As String
        Dim sTemp As String
        Return sTemp
    End Function

End Class

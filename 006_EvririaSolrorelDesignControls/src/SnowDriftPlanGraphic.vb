Imports Evriria.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Plan-view polygon for one snow drift zone, tagged with a drift number. It draws like
''' OverlayGraphic except that antialiasing depends on the rotation.
''' </summary>
Public Class SnowDriftPlanGraphic
    Inherits PolygonGraphic

    ' Fields
    Protected _driftNumber As Integer

    ' Properties
    Public Property DriftNumber() As Integer
        Get
            Return _driftNumber
        End Get
        Set(ByVal Value As Integer)
            _driftNumber = Value
        End Set
    End Property

    ' Constructors
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The drift's origin on screen is its Position, so that a drag moves the origin.
    ''' </summary>
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
        m_position = Point.Round(graphicCoordinates_mm.ToPointF())
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF, ByVal driftNumber As Integer)
        Me.New(graphicCoordinates_mm)
        _graphicPolygon = graphicPolygon
        ' Only this overload takes a drift number; the rotation overloads leave it at 0.
        _driftNumber = driftNumber
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal rotation As Single)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
        Me.Rotation = rotation
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF, ByVal Rotation As Single)
        Me.New(graphicCoordinates_mm, Rotation)
        _graphicPolygon = graphicPolygon
    End Sub

    ' Drawing
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Create a new graphics container.
        Dim gContainer As GraphicsContainer = g.BeginContainer()
        ' Set the smoothing mode.
        If m_rotation Mod 90 = 0 Then
            ' Multiples of 90 degrees, including 0, keep the polygon edges axis-aligned, so
            ' antialiasing is turned off for crisp lines. For example 180 Mod 90 = 0 gives None,
            ' while 45, or 90.5 (Mod 90 = 0.5), gives HighQuality.
            g.SmoothingMode = SmoothingMode.None
        Else
            g.SmoothingMode = SmoothingMode.HighQuality
        End If
        ' Perform rotation (if required)
        Dim saveMatrix As Matrix
        saveMatrix = g.Transform
        If m_rotation <> 0 Then
            saveMatrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            ' The rotated copy must be written back because Graphics.Transform returns a copy. The
            ' pivot m_position is taken before any transform already on g.
            g.Transform = saveMatrix
        End If
        ' Declare the GraphicsPath object.
        Dim graphicPath As GraphicsPath
        ' Get the graphics path.
        graphicPath = Path()
        ' Fill and draw the path.
        FillAndDrawPath(g, graphicPath)
        graphicPath.Dispose()
        ' End the graphics container.
        g.EndContainer(gContainer)
    End Sub
End Class

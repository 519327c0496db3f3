Imports Evriria.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Polygon shape that draws through FillAndDrawPath, so unlike the channel section it shows the
''' highlight fill. Its coordinates and polygon are held by the base polygon graphic.
''' </summary>
Public Class OverlayGraphic
    Inherits PolygonGraphic

    ' Constructors
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF)
        Me.New(graphicCoordinates_mm)
        ' The polygon goes straight into the base field after the coordinates overload has run.
        _graphicPolygon = graphicPolygon
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal rotation As Single)
        Me.New()
        Me._graphicCoordinates_mm = graphicCoordinates_mm
        Me.Rotation = rotation
    End Sub
    Public Sub New(ByVal graphicCoordinates_mm As Point3DR, ByVal graphicPolygon As Polygon2DF, ByVal Rotation As Single)
        ' Chaining to the rotation overload sets the coordinates and the rotation before the
        ' polygon is stored.
        Me.New(graphicCoordinates_mm, Rotation)
        _graphicPolygon = graphicPolygon
    End Sub

    ''' <summary>
    ''' The container restores g's smoothing and transform afterwards. Smoothing is always high
    ''' quality here, and any rotation pivots about m_position after g's existing transform.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Create a new graphics container.
        Dim gContainer As GraphicsContainer = g.BeginContainer()
        ' Set the smoothing mode.
        g.SmoothingMode = SmoothingMode.HighQuality
        ' Perform rotation (if required)
        Dim saveMatrix As Matrix
        saveMatrix = g.Transform
        If m_rotation <> 0 Then
            saveMatrix.RotateAt(m_rotation, New PointF(m_position.X, m_position.Y), MatrixOrder.Prepend)
            g.Transform = saveMatrix
        End If
        saveMatrix.Dispose()
        ' Create a new GraphicsPath object.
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

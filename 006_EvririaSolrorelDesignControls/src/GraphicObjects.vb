Imports System.Collections.ObjectModel

''' <summary>
''' Ordered list of graphics, drawn first to last, so a later graphic lies on top of an earlier
''' one and is the one found at a point. The surface keeps its drawing and its selection in two of
''' these.
''' </summary>
Public Class GraphicObjects
    Inherits Collection(Of GraphicObject)

    ''' <summary>
    ''' Draws the visible graphics in order on g, scaled by zoom; g's own transform, such as the
    ''' scroll offset, stays under the scale. The clip is lifted while they draw: Mono shrinks a
    ''' clip by the zoom inside the container each graphic draws in.
    ''' </summary>
    Public Sub DrawObjects(ByVal g As Graphics, ByVal zoom As Single)
        Dim state As Drawing2D.GraphicsState = g.Save()
        g.ResetClip()
        g.ScaleTransform(zoom, zoom, Drawing2D.MatrixOrder.Prepend)
        For Each go As GraphicObject In Me
            If go.Visible Then go.Draw(g)
        Next
        g.Restore(state)
    End Sub

    ''' <summary>
    ''' The topmost visible graphic whose hit test takes pt (drawing units) at this zoom, or
    ''' Nothing.
    ''' </summary>
    Public Function FindObjectAtPoint(ByVal zoom As Single, ByVal pt As Point) As GraphicObject
        For i As Integer = Count - 1 To 0 Step -1
            If Item(i).Visible AndAlso Item(i).HitTest(zoom, pt) Then Return Item(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The first graphic, visible or not, whose Tag equals tag, or Nothing.
    ''' </summary>
    Public Function FindAnyObjectWithTag(ByVal tag As Object) As GraphicObject
        Return FindObjectsWithTags(New Object() {tag}, False, True)(0)
    End Function

    Public Function FindVisibleObjectWithTag(ByVal tag As Object) As GraphicObject
        Return FindObjectsWithTags(New Object() {tag}, True, True)(0)
    End Function

    ''' <summary>
    ''' The graphic at index; past the end, Nothing, as the surface's event handlers take item 0
    ''' of an empty selection to be.
    ''' </summary>
    Default Public Shadows Property Item(ByVal index As Integer) As GraphicObject
        Get
            If index >= Count Then Return Nothing
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As GraphicObject)
            MyBase.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Every graphic, in drawing order, whose Tag equals one of tags.
    ''' </summary>
    Public Function FindAnyObjectsWithTags(ByVal tags As Object()) As GraphicObjects
        Return FindObjectsWithTags(tags, False, False)
    End Function

    Public Function FindVisibleObjectsWithTags(ByVal tags As Object()) As GraphicObjects
        Return FindObjectsWithTags(tags, True, False)
    End Function

    Private Function FindObjectsWithTags(ByVal tags As Object(), ByVal visibleOnly As Boolean, ByVal firstOnly As Boolean) As GraphicObjects
        Dim found As New GraphicObjects
        For Each go As GraphicObject In Me
            If (go.Visible OrElse Not visibleOnly) AndAlso go.Tag IsNot Nothing AndAlso Array.IndexOf(tags, go.Tag) >= 0 Then
                found.Add(go)
                If firstOnly Then Exit For
            End If
        Next
        Return found
    End Function

End Class

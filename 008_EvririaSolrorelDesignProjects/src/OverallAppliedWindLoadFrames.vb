Imports System
Imports System.Xml.Serialization
Imports System.Collections
''' <summary>
''' Keeps one load frame for each building-dimensions frame of the project. Calculate builds the
''' list again only when the frame counts differ; otherwise it recalculates the existing frames
''' in place. Add numbers frames from 1, and each frame's faces and zones are worked out in
''' turn.
''' </summary>
Public Class OverallAppliedWindLoadFrames
    Inherits CollectionBase
    Private _parent As Object = Nothing

    ' Collection Class Specific Code
#Region "Class properties and methods"
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As OverallAppliedWindLoadFrame
        Get
            Return DirectCast(List.Item(index), OverallAppliedWindLoadFrame)
        End Get
    End Property

    Public Function Add(ByVal value As OverallAppliedWindLoadFrame) As Integer
        value.Parent = Me
        Dim index As Integer = List.Add(value)
        ' Frame numbers are one-based: the first frame, at position 0, gets FrameNumber 1.
        value.FrameNumber = index + 1
        Return index
    End Function

    Public Sub Calculate(ByVal parentProject As Project)
        ' Only the counts are compared, so frames that changed but kept the same count reuse
        ' their load objects and are only recalculated.
        If Me.Count <> parentProject.BuildingDimensions.BuildingDimensionsFrames.Count Then
            ' Buildingdimensions modified, rebuild collection
            Me.Clear()
            For Each dimensionsFrame As BuildingDimensionsFrame In parentProject.BuildingDimensions.BuildingDimensionsFrames
                Dim loadFrame As New OverallAppliedWindLoadFrame(Me)
                ' Added before it is calculated, so that FrameNumber is set by the time its
                ' faces use it.
                Me.Add(loadFrame)
                loadFrame.Calculate(parentProject)
            Next
        Else
            ' Recalculate existing load frames
            For Each dimensionsFrame As BuildingDimensionsFrame In parentProject.BuildingDimensions.BuildingDimensionsFrames
                ' dimensionsFrame.Index must be a valid zero-based position in this list, or
                ' the indexer fails with an ArgumentOutOfRangeException.
                Me.Item(dimensionsFrame.Index).Calculate(parentProject)
            Next
        End If
    End Sub


#End Region
End Class

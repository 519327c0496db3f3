Imports GenesisIT.ComponentModel

''' <summary>
''' The zoom back and forward list of 006's design surface.
''' </summary>
Public Class ZoomHistoryTests

    <Fact>
    Public Sub StepsBackAndForwardAndDropsTheForwardEntriesOnAdd()
        Dim history As New ZoomHistory()
        Dim positions As New List(Of Integer)
        ' Every PositionChanged appends its new index, so positions records the whole walk through
        ' the history.
        AddHandler history.PositionChanged, Sub(sender, e) positions.Add(e.NewPosition)
        history.Add(1.0F, New Point(0, 0))
        history.Add(0.5F, New Point(10, 20))
        history.Add(0.25F, New Point(30, 40))
        ' At the last entry MoveNext answers False and raises no PositionChanged.
        Assert.False(history.MoveNext())
        Assert.True(history.MovePrevious())
        Assert.Equal(0.5F, history.ZoomLevel)
        Assert.Equal(New Point(10, 20), history.ScrollPosition)
        Assert.True(history.MovePrevious())
        Assert.False(history.MovePrevious())
        Assert.True(history.MoveNext())
        ' Adding at index 1 drops the entry at index 2 and appends the new one as current, so
        ' Count stays 3; the positions are 0, 1, 2 from the adds, 1, 0 back, 1 forward and 2 for
        ' this add.
        history.Add(2.0F, New Point(5, 5))
        Assert.Equal(3, history.Count)
        Assert.Equal(2.0F, history.ZoomLevel)
        Assert.Equal({0, 1, 2, 1, 0, 1, 2}, positions)
    End Sub

End Class

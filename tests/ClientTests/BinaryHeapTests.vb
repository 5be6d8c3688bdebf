Imports Xunit
Imports ORPGClient

Public Class BinaryHeapTests
    <Fact>
    Public Sub RootIsAlwaysTheLowestScore()
        Dim heap As New BinaryHeap
        heap.ResetHeap()
        heap.Add(7, 1, 1)
        heap.Add(3, 2, 2)
        heap.Add(9, 3, 3)
        heap.Add(5, 4, 4)
        ' Scores 7, 3, 9 and 5 go in; the root holds the lowest, 3, from the entry added with 2,
        ' 2. Each RemoveRoot brings up the next lowest, 5 then 7.
        Assert.Equal(4S, heap.Count)
        Assert.Equal(3S, heap.GetScore)
        Assert.Equal(2S, heap.GetX)
        heap.RemoveRoot()
        Assert.Equal(5S, heap.GetScore)
        heap.RemoveRoot()
        Assert.Equal(7S, heap.GetScore)
        Assert.Equal(2S, heap.Count)
    End Sub
End Class

''' <summary>
''' Keeps coordinate pairs (X, Y) in a 1-based min-heap ordered by Score, so the lowest score sits
''' at Heap(1) and slot 0 is never used. Add appends an item and bubbles it up. RemoveRoot moves the
''' last item to the root and sifts it down. GetX, GetY and GetScore read the current root, so
''' callers must check Count first: an empty heap holds only slot 0, and reading Heap(1) then fails.
''' </summary>
Public Class BinaryHeap
    Private lSize As Short
    Private Heap() As BinHeapData

    Public ReadOnly Property Count() As Short
        Get
            Return lSize
        End Get
    End Property
    Public ReadOnly Property GetX() As Short
        Get
            Return Heap(1).X
        End Get
    End Property
    Public ReadOnly Property GetY() As Short
        Get
            Return Heap(1).Y
        End Get
    End Property
    Public ReadOnly Property GetScore() As Short
        Get
            Return Heap(1).Score
        End Get
    End Property

    Public Sub ResetHeap()
        lSize = 0
        ReDim Heap(0)
    End Sub

    Public Sub RemoveRoot()
        Dim sChild, i As Short

        If lSize <= 1 Then
            lSize = 0
            ReDim Heap(0)
            Exit Sub
        End If
        Heap(1) = Heap(lSize) 'Move last Value to the Root
        lSize -= 1S
        ReDim Preserve Heap(lSize)
        sChild = 1
        i = 1
        While True
            i = sChild
            ' Both children exist, so the smaller score is picked. E.g. 9 at i with 4 and 6 below:
            ' sChild becomes 2i, stays there because 4 < 6, and 9 swaps with 4.
            If 2 * i + 1 <= lSize Then
                If Heap(i).Score >= Heap(2 * i).Score Then sChild = 2 * i
                If Heap(sChild).Score >= Heap(2 * i + 1).Score Then
                    sChild = 2 * i + 1
                End If
            Else
                If 2 * i <= lSize Then
                    If Heap(i).Score >= Heap(2 * i).Score Then sChild = 2 * i
                End If
            End If
            ' The loop stops once no child is smaller or the item has reached a leaf.
            If sChild <> i Then
                Dim Temp As BinHeapData = Heap(i) 'Swap the Current with the Child
                Heap(i) = Heap(sChild)
                Heap(sChild) = Temp
            Else
                Exit While
            End If
        End While
    End Sub
    Public Sub Add(ByVal inScore As Short, ByVal inX As Short, ByVal inY As Short)
        Dim i As Short

        lSize += 1S
        ReDim Preserve Heap(lSize)
        With Heap(lSize)
            .Score = inScore
            .X = inX
            .Y = inY
        End With
        i = lSize 'new item is inserted at the end of the array
        'bubble up the new value until getting to the proper place
        While i <> 1
            ' Because the test is <=, a new item whose score equals its parent's still moves above
            ' it.
            If Heap(i).Score <= Heap(i \ 2).Score Then
                Dim Temp As BinHeapData = Heap(i \ 2) 'Swap the Current with the Parent
                Heap(i \ 2) = Heap(i)
                Heap(i) = Temp
                i = i \ 2
            Else
                Exit Sub
            End If
        End While
    End Sub

End Class

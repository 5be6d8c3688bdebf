' Holds one heap entry: a Short score with X and Y coordinates.
#Region "Binary Heap"

Public Structure BinHeapData
    Friend Score As Short
    Friend X As Short
    Friend Y As Short
End Structure
#End Region

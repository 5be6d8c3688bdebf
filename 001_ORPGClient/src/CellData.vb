''' <summary>
''' Per-cell record of Short cost fields, parent X/Y and a wall flag.
''' </summary>
Public Structure CellData
    Public OCList, GCost, HCost, FCost, ParentX, ParentY As Short
    Public Wall As Boolean
End Structure

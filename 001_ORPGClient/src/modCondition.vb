''' <summary>
''' Defines Byte size limits for traveling, lines and parameters, plus codes 0 through 5 that tag a
''' statement variable's type.
''' </summary>
Module modCondition
    Public Const MAX_TRAVELING As Byte = 5
    Public Const MAX_LINES As Byte = 150
    Public Const MAX_PARAMETERS As Byte = 5


    ' Statement Var Types
    Public Const VAR_EMPTY As Byte = 0
    Public Const VAR_INT As Byte = 1
    Public Const VAR_STR As Byte = 2
    Public Const VAR_BOL As Byte = 3
    Public Const VAR_VEC As Byte = 4
    Public Const VAR_CON As Byte = 5
End Module

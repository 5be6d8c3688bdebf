' Declares an interface pairing a type-parameterised integer query with an
' integer-and-Type-to-string lookup.
Namespace selrivel.client.lib
Public Interface IVBDino
    Function GetEnumMax(Of a)() As Integer
    Function GetEnumName(a As Integer, b As Type) As String
End Interface
End Namespace

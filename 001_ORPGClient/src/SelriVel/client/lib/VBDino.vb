' Implements IVBDino with two System.Enum helpers: an enum's member count minus one, and the
' member name for an integer value.
Namespace SelriVel.client.lib
Friend Class VBDino
    Implements IVBDino

    Function GetEnumMax(Of T)() As Integer Implements IVBDino.GetEnumMax
        Return [Enum].GetValues(GetType(T)).Length - 1
    End Function


    Function GetEnumName(IndexOf As Integer, Type As Type) As String Implements IVBDino.GetEnumName
        Return [Enum].GetName(Type, IndexOf)
    End Function
End Class
End Namespace

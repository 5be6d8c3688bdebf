' Thin wrapper over Newtonsoft.Json: ToJSON writes any object as indented JSON text, and ToStruct
' parses text into type T, returned untyped as Object.
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Public Class clsJSON
    Private filePath As String
    Sub New(Optional ByVal nFilePath As String = "")
        filePath = nFilePath
    End Sub
    Public Function ToJSON(Value As Object)
        Return JsonConvert.SerializeObject(Value, Formatting.Indented)
    End Function

    Public Function ToStruct(Of T)(Value As String)
        Return JsonConvert.DeserializeObject(Value, GetType(T), New JsonSerializerSettings())
    End Function
End Class

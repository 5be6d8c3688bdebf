''' <summary>
''' Saves and loads one string at filePath with Visual Basic's numbered binary file I/O, opening and
''' closing the file within each call so no handle stays open between calls.
''' </summary>
Public Class clsBinary
    Public filePath As String
    Private F As Integer

    Public Sub New(ByVal nFilePath As String)
        filePath = nFilePath
    End Sub

    Public Sub SaveFile(ByVal Value As String)

        F = FreeFile()

        FileOpen(F, filePath, OpenMode.Binary, OpenAccess.Write)
        FilePutObject(F, Value)

        FileClose(F)

    End Sub

    Public Function LoadFile() As String
        Dim Value As String
        Value = New String("")

        F = FreeFile()

        FileOpen(F, filePath, OpenMode.Binary, OpenAccess.Read)

        FileGetObject(F, Value)

        FileClose(F)

        Return Value
    End Function

End Class

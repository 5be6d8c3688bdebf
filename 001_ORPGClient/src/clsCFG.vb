Imports System.IO

Public Class clsCFG
    Public filePath As String
    Private F As Integer
    ''' <summary>
    ''' SaveFile and LoadFile pass this same key to Simple3Des, so text saved here decrypts back on
    ''' load.
    ''' </summary>
    Private Const kCode As String = "CFGDSO"
    Public Sub New(ByVal nFilePath As String)
        filePath = nFilePath
    End Sub

    Public Sub SaveFile(ByVal Value As String)
        ' Encrypts first, then overwrites the whole file with the resulting text.
        File.WriteAllText(filePath, New Simple3Des(kCode).EncryptData(Value))
    End Sub

    Public Function LoadFile() As String
        Dim Value As String
        Value = New String("")

        Return New Simple3Des(kCode).DecryptData(File.ReadAllText(filePath))

    End Function
End Class

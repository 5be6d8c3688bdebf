' Reads and writes the global MinigameList as JSON inside a cfg file under the startup folder.
' Only JSON serialization errors are caught and reported. A missing file makes load return with
' the list unchanged, while save first creates an empty file and then writes.
Imports Newtonsoft.Json

Public Class Minigame
    Private FILEPATH As String = String.Format("{0}\data files\data\interface\minigame.cfg", Application.StartupPath)
    Public Sub load()
        Try
            'Init
            If Not IO.File.Exists(FILEPATH) Then Exit Sub

            MinigameList = New clsJSON("").ToStruct(Of MinigameListRec())(New clsCFG(FILEPATH).LoadFile)

            'Let's resize
            ReDim Preserve MinigameList(2)

            ' ReDim Preserve keeps existing values, so each of the three records ends with slots 0
            ' to 4, padding short ones and cutting longer ones.
            For minigameId As Integer = 0 To 2
                ReDim Preserve MinigameList(minigameId).slot(4)
            Next

        Catch ex As JsonSerializationException
            GetExceptionInfo(ex, True)
        End Try

    End Sub

    Public Sub save()
        Try
            'Init
            If Not FileExist(FILEPATH) Then
                IO.File.Create(FILEPATH).Dispose()
            End If
            Dim MinigameListJson As String = New clsJSON("").ToJSON(MinigameList)
            Dim Cfg As New clsCFG(FILEPATH)

            Cfg.SaveFile(MinigameListJson)

        Catch ex As JsonSerializationException
            GetExceptionInfo(ex, True)
        End Try
    End Sub

End Class

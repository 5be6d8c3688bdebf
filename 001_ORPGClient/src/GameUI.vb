' Loads and saves the minigame list as JSON in minigame.cfg under the game path. load leaves
' MinigameList unchanged when the file is absent; otherwise it replaces the list and resizes it to
' three entries of five slots, keeping existing values. save creates the file if needed and writes
' MinigameList back. Only JSON serialization errors are caught.
Imports Newtonsoft.Json

Public Class GameUI

    Public Class Minigame
        Private FILEPATH As String = String.Format("{0}\data files\data\interface\minigame.cfg", GAME_PATH)
        Public Sub load()
            Try
                If Not IO.File.Exists(FILEPATH) Then Return

                Dim jLoadFile = New clsCFG(FILEPATH).LoadFile
                Dim jData = New clsJSON().ToStruct(Of MinigameListRec())(jLoadFile)
                MinigameList = jData

                ReDim Preserve MinigameList(2)
                For i As Integer = 0 To 2
                    ReDim Preserve MinigameList(i).slot(4)
                Next
            Catch ex As JsonSerializationException
                GetExceptionInfo(ex)
            End Try
        End Sub
        Public Sub save()
            Try
                If Not FileExist(FILEPATH) Then IO.File.Create(FILEPATH).Dispose()

                Dim jFile As New clsCFG(FILEPATH)
                Dim jDataJson = New clsJSON()

                jFile.SaveFile(jDataJson.ToJSON(MinigameList))
            Catch ex As JsonSerializationException
                GetExceptionInfo(ex)
            End Try
        End Sub
    End Class

End Class

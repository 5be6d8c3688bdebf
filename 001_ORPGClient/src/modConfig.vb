' Loads and saves the client's options as JSON in "data files\config.json" under the application
' path, and upgrades older option sets one step at a time. Load_Options fills the shared Options
' record and passes volume, zoom and a remembered user name on to other globals.
' CheckClientSettingVersion applies per-version defaults to that record, and Save_Options writes
' it back.
Imports Newtonsoft.Json

Module modConfig

    Public Function Load_Options() As Boolean
        Try
            Dim sPath As String = String.Format("{0}\data files\config.json", GetAppPath())
            ' A missing file returns Nothing, which as a Boolean is False, so callers cannot tell
            ' it from a failed read; Options keeps its previous contents.
            If FileExist(sPath) = False Then Return Nothing

            Options = LoadJSON(Of OptionsRec)(sPath)
            soundVolume = Options.SVolume
            SetScreenZoom(Options.Zoom, False)

            If Options.SaveID = True AndAlso Options.Username <> vbNullString Then
                ' The saved name is copied into idDialogue only when it has no special characters
                ' and is at most 12 characters long; otherwise idDialogue is left as it was.
                If Not CheckSpecialChar(Options.Username) Then If Not Len(Options.Username) > 12 Then idDialogue = Options.Username
            End If
            ' Any other value, including ".png" in lower case or an empty string, is reset to
            ' ".PNG".
            If Options.ScreenShotFormat <> ".PNG" And Options.ScreenShotFormat <> ".JPG" Then Options.ScreenShotFormat = ".PNG"
            Return True
        Catch ex As Exception
            ' An exception after Options was assigned keeps the steps already applied but still
            ' reports False.
            Return False
        End Try
    End Function

    Public Sub Save_Options()
        Try
            Dim sPath As String = String.Format("{0}\data files\config.json", GetAppPath())
            ' The new file is disposed at once so its handle is released before SaveJSON writes to
            ' the same path.
            If Not IO.File.Exists(sPath) Then IO.File.Create(sPath).Dispose()

            SaveJSON(sPath, Options)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub CheckClientSettingVersion()
        ' Each pass raises the stored version by one and applies only that version's change. For
        ' example, a stored 0 against a current 2 sets pickupAnimation, then sets fpsLimit to 1.
        ' Versions without a Case only advance.
        While Options.clientSettingVersion < modTemp.clientSettingVersion
            Options.clientSettingVersion += Convert.ToUInt16(1)

            Select Case Options.clientSettingVersion
                Case 1
                    Options.Graphics.pickupAnimation = True
                Case 2
                    Options.window.fpsLimit = 1
            End Select
        End While
    End Sub

End Module

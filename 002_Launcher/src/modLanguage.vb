''' <summary>
''' Supplies the launcher's interface text for each Lang value in English or Spanish, and the
''' application folder that modFile joins with names read from data.bin to build file paths. GetText
''' sets Launcher.Language to "EN" at the start of every call, so each call takes the English
''' branch. Some messages insert the caller's Var, while others take the executable name, the
''' website or the version numbers from the shared Launcher and version fields at the moment of the
''' call.
''' </summary>
Module modLanguage

    ''' <summary>
    ''' Values start at 1 and count up, so OOf is 2 and titleOptions is 15; all fit in the Byte
    ''' index GetText takes.
    ''' </summary>
    Public Enum Lang
        ProcessActive = 1
        OOf
        Update
        ClientUpdated
        GameNotFound
        Extracting
        NoInternet
        LoadActive
        KillProcess
        clientCorrupt
        versionWrong
        versionCompare
        buttonSave
        buttonCancel
        titleOptions
    End Enum

    'default app path
    Function GetAppPath() As String
        ' StartupPath has no trailing separator, so paths joined directly with VersionDir or
        ' ErrorDir need those values to start with one, while Load_Data adds "\data.bin" itself.
        Return Application.StartupPath
    End Function

    ''' <summary>
    ''' An index of 0 or above 15 matches no case and returns the literal "Nothing", the same text
    ''' LoadActive gives in English.
    ''' </summary>
    Public Function GetText(ByVal Index As Byte, Optional ByVal Var As String = "") As String

        ' Replaces any language set elsewhere, so the Else branches below are not reached from
        ' this function.
        Launcher.Language = "EN"

        Select Case Index
            Case Lang.ProcessActive
                If Launcher.Language = "EN" Then
                    ' Var is inserted as the process name; with the default empty string the
                    ' sentence has a blank where the name goes.
                    Return String.Format("Unable to update DarkStory because {0} process is still running in background.", Var)
                Else
                    Return String.Format("No se ha podido actualizar el cliente debido a que el proceso {0} sigue ejecutandose.", Var)
                End If
            Case Lang.OOf
                If Launcher.Language = "EN" Then
                    Return "of"
                Else
                    Return "de"
                End If

            Case Lang.Update
                If Launcher.Language = "EN" Then
                    Return "Update"
                Else
                    Return "Actualización"
                End If

            Case Lang.ClientUpdated
                If Launcher.Language = "EN" Then
                    Return "Your client is up to date"
                Else
                    Return "Tu cliente esta actualizado"
                End If

            Case Lang.GameNotFound
                If Launcher.Language = "EN" Then
                    ' Takes the name from Launcher.Game.Executable, not Var; before Load_Data runs
                    ' that field is Nothing and String.Format leaves the name blank.
                    Return String.Format("Unable to find the {0} executable in your directory", Launcher.Game.Executable)
                Else
                    Return String.Format("No se puede encontrar el ejecutable {0} en la carpeta del juego", Launcher.Game.Executable)
                End If
            Case Lang.Extracting
                If Launcher.Language = "EN" Then
                    Return "Extracting"
                Else
                    Return "Extrayendo"
                End If
            Case Lang.NoInternet
                If Launcher.Language = "EN" Then
                    Return "Not internet conection"
                Else
                    Return "No hay conexion a Internet"
                End If
            Case Lang.LoadActive
                If Launcher.Language = "EN" Then
                    Return "Nothing"
                Else
                    Return "Nada"
                End If

            Case Lang.KillProcess
                If Launcher.Language = "EN" Then
                    Return String.Format("We need to delete the {0} process to execute the launcher, would you like to continue?", Var)
                Else
                    Return String.Format("Necesitamos terminar el proceso {0} para poder actualizar el juego, ¿Quieres continuar?", Var)
                End If

            Case Lang.clientCorrupt
                If Launcher.Language = "EN" Then
                    ' Website comes from the same data.bin record, so it is blank until Load_Data
                    ' has run.
                    Return String.Format("Your client is broken, try reinstalling the game. Download for free from: {0}", Launcher.Game.Website)
                Else
                    Return String.Format("Tu cliente esta corrupto, intenta reinstalar el juego. Descargarlo desde: {0}", Launcher.Game.Website)
                End If
            Case Lang.versionWrong
                If Launcher.Language = "EN" Then
                    Return "The version that you selected is not available!"
                Else
                    Return "¡La versión que has seleccionado no esta disponible!"
                End If
            Case Lang.versionCompare
                If Launcher.Language = "EN" Then
                    ' Reads both counters at call time, e.g. 12 and 15 give "Actual Version: [12]
                    ' | Last Version: [15]"; after Save_Version the first is never larger than the
                    ' second.
                    Return String.Format("Actual Version: [{0}] | Last Version: [{1}]", ClientVersion, LastVer)
                Else
                    Return String.Format("Versión actual: [{0}] | Última versión: [{1}]", ClientVersion, LastVer)
                End If
            Case Lang.buttonSave
                If Launcher.Language = "EN" Then
                    Return "Save"
                Else
                    Return "Guardar"
                End If

            Case Lang.buttonCancel
                If Launcher.Language = "EN" Then
                    Return "Cancel"
                Else
                    Return "Cancelar"
                End If

            Case Lang.titleOptions
                If Launcher.Language = "EN" Then
                    Return "Settings"
                Else
                    Return "Configuración"
                End If
        End Select

        ' Reached only when Index matches none of the cases above.
        Return "Nothing"
    End Function
End Module

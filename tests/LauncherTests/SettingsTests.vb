Imports System.IO
Imports Xunit
Imports Launcher

Public Class SettingsTests
    <Fact>
    Public Sub IniValuesAreWrittenIntoTheirSectionAndReadBackForTheTexts()
        Dim ini As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        File.WriteAllText(ini, "[GAME]" & vbLf & "Name=First" & vbLf & vbLf & "[NEWS]" & vbLf & "Active=True" & vbLf)
        modFile.PutVar(ini, "GAME", "Name", "Second")
        modFile.PutVar(ini, "GAME", "Executable", "Client.exe")
        Assert.Equal("Second", modFile.Getvar(ini, "GAME", "Name"))
        Assert.Equal("True", modFile.Getvar(ini, "NEWS", "Active"))
        Assert.Equal("none", modFile.INIRead(ini, "NEWS", "Executable", "none"))
        modGlobals.Launcher.Game.Executable = modFile.Getvar(ini, "GAME", "Executable")
        Assert.Equal("Unable to find the Client.exe executable in your directory", modLanguage.GetText(modLanguage.Lang.GameNotFound))
        File.Delete(ini)
    End Sub
End Class

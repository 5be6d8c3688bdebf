Imports System.IO
Imports Xunit
Imports Launcher

Public Class VersionFileTests
    <Fact>
    Public Sub SavedVersionIsClampedToTheServersAndReadBack()
        Dim name As String = "\test-version-" & Guid.NewGuid().ToString("N") & ".bin"
        modGlobals.Launcher.VersionDir = name
        ' ClientVersion is above LastVer: saving 5 against a server version of 3 is expected to
        ' store 3 and to record 3 in LastSave.
        modGlobals.LastVer = 3
        modGlobals.ClientVersion = 5
        modFile.Save_Version()
        ' Zeroing first means the 3 can only come from the file.
        modGlobals.ClientVersion = 0
        modFile.Load_Version()
        Assert.Equal(3, modGlobals.ClientVersion)
        Assert.Equal(3, modGlobals.LastSave)
        File.Delete(modLanguage.GetAppPath() & name)
    End Sub
End Class

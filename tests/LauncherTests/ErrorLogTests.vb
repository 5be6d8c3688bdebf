Imports System.IO
Imports Xunit
Imports Launcher

Public Class ErrorLogTests
    <Fact>
    Public Sub HandledErrorIsAppendedToTheErrorLog()
        modGlobals.Launcher.ErrorDir = "\test-errors-" & Guid.NewGuid().ToString("N") & ".txt"
        Try
            Throw New InvalidOperationException("disk full")
        Catch ex As Exception
            modTools.GetExceptionInfo(ex, "Save_Data", False)
        End Try
        Dim logged As String = File.ReadAllText(modLanguage.GetAppPath() & modGlobals.Launcher.ErrorDir)
        Assert.Contains("Save_Data", logged)
        Assert.Contains("disk full", logged)
        File.Delete(modLanguage.GetAppPath() & modGlobals.Launcher.ErrorDir)
    End Sub
End Class

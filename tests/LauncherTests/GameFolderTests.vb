Imports System.IO
Imports System.Text
Imports System.Threading
Imports Xunit

' The test folder is a game folder: the launcher and, through this project's reference, the client built beside it.
' Each test starts one of them there as its own process, as a user does, its web requests sent to a WebAnswer
' through http_proxy, and ends at last the programs of this folder that were started.
Public Class GameFolderTests
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly VersionFile As String = Path.Combine(Folder, "data files", "version.DSO")

    Private Shared Sub Start(program As String, web As WebAnswer)
        Dim info As New ProcessStartInfo("mono", Path.Combine(Folder, program)) With {.UseShellExecute = False}
        info.EnvironmentVariables("http_proxy") = web.Address
        Process.Start(info)
    End Sub

    Private Shared Sub StopStarted()
        For Each proc In Directory.GetDirectories("/proc")
            Try
                Dim args = File.ReadAllText(Path.Combine(proc, "cmdline")).Replace("\", "/").Split(ChrW(0))
                If args.Contains(Path.Combine(Folder, "Launcher.exe")) OrElse args.Contains(Path.Combine(Folder, "ORPGClient.exe")) Then
                    Process.GetProcessById(CInt(Path.GetFileName(proc))).Kill()
                End If
            Catch ex As Exception   ' not a process, or one that has ended
            End Try
        Next
    End Sub

    ' The launcher is up to date; Play, clicked in the middle of its button (629, 474 in the launcher's window under
    ' Mono), starts the client, which asks for the latest version. That request is left unanswered until the client
    ' is stopped, so the client goes no further.
    <Fact>
    Public Sub PlayStartsTheClient()
        Dim version = BitConverter.ToInt32(File.ReadAllBytes(VersionFile), 2)
        Dim asks = 0, clientAsked As New ManualResetEventSlim(), stopped As New ManualResetEventSlim()
        Using web As New WebAnswer(100, Function(url)
                                            If url.EndsWith("/version.txt") Then
                                                asks += 1
                                                If asks = 2 Then clientAsked.Set() : stopped.Wait(30000)
                                                Return Encoding.ASCII.GetBytes(CStr(version))
                                            End If
                                            Return Encoding.ASCII.GetBytes("False")
                                        End Function)
            Try
                Start("Launcher.exe", web)
                Dim click = Process.Start("xdotool", "search --sync --onlyvisible --name ^Launcher$ sleep 1 windowraise %1 mousemove --window %1 629 474 click 1")
                If Not click.WaitForExit(30000) Then click.Kill()
                Assert.True(clientAsked.Wait(30000), "the client did not start")
            Finally
                StopStarted()
                stopped.Set()
            End Try
        End Using
    End Sub

    ' The client is a version behind: it starts the launcher, which downloads and extracts the next patch and writes
    ' its version.
    <Fact>
    Public Sub ClientBehindStartsTheLauncherThatUpdatesIt()
        Dim saved = File.ReadAllBytes(VersionFile)
        Dim version = BitConverter.ToInt32(saved, 2)
        Dim patchDir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim patch = File.ReadAllBytes(UpdateTests.MakePatch(patchDir, "handoff.txt"))
        Dim extracted = Path.Combine(Folder, "handoff.txt")
        Using web As New WebAnswer(100, Function(url) If(url.EndsWith($"/{version + 1}.zip"), patch,
                                            Encoding.ASCII.GetBytes(If(url.EndsWith("/version.txt"), CStr(version + 1), "False"))))
            Try
                Start("ORPGClient.exe", web)
                Dim until = DateTime.Now.AddSeconds(30)
                Do Until (File.Exists(extracted) AndAlso BitConverter.ToInt32(File.ReadAllBytes(VersionFile), 2) = version + 1) OrElse DateTime.Now > until
                    Thread.Sleep(200)
                Loop
                Assert.True(File.Exists(extracted), "the patch was not extracted")
                Assert.Equal(version + 1, BitConverter.ToInt32(File.ReadAllBytes(VersionFile), 2))
            Finally
                StopStarted()
                File.WriteAllBytes(VersionFile, saved)
                File.Delete(extracted)
                Directory.Delete(patchDir, True)
            End Try
        End Using
    End Sub

    ' The launcher is at version 2 and its patch 3.zip arrives as patch, or not at all where that is Nothing; the
    ' version file is returned once it has changed, or 5 s after the patch was asked for.
    Private Shared Function VersionAfterPatch(patch As Byte()) As Integer
        Dim versionTwo = File.ReadAllBytes(VersionFile)
        BitConverter.GetBytes(2).CopyTo(versionTwo, 2)
        File.WriteAllBytes(VersionFile, versionTwo)
        Using web As New WebAnswer(100, Function(url) If(url.EndsWith("/3.zip"), patch,
                                            Encoding.ASCII.GetBytes(If(url.EndsWith("/version.txt"), "3", "False"))))
            Try
                Start("Launcher.exe", web)
                Dim until = DateTime.Now.AddSeconds(30)
                Do Until BitConverter.ToInt32(File.ReadAllBytes(VersionFile), 2) <> 2 OrElse DateTime.Now > until
                    If web.Asked.Contains("http://www.game.example/downloads/update/3.zip") AndAlso until > DateTime.Now.AddSeconds(5) Then until = DateTime.Now.AddSeconds(5)
                    Thread.Sleep(200)
                Loop
                Return BitConverter.ToInt32(File.ReadAllBytes(VersionFile), 2)
            Finally
                StopStarted()
                File.Delete(Path.Combine(Folder, "3.zip"))
            End Try
        End Using
    End Function

    ' A patch cut short after its first file: the launcher reports the damaged archive and does not record the version.
    ' A patch that cannot be downloaded is reported and leaves the version as it was.
    <Fact>
    Public Sub PatchThatFailsIsNotRecordedAsInstalled()
        Dim saved = File.ReadAllBytes(VersionFile)
        Dim patchDir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim whole = File.ReadAllBytes(UpdateTests.MakePatch(patchDir, "first.txt", "second.txt"))
        Dim cut = Encoding.GetEncoding(28591).GetString(whole).IndexOf("PK" & ChrW(3) & ChrW(4), 1) + 4
        Try
            Assert.NotEqual(3, VersionAfterPatch(whole.Take(cut).ToArray()))
            Assert.Equal(2, VersionAfterPatch(Nothing))
        Finally
            File.WriteAllBytes(VersionFile, saved)
            File.Delete(Path.Combine(Folder, "first.txt"))
            Directory.Delete(patchDir, True)
        End Try
    End Sub
End Class

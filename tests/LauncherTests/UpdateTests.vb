Imports System.IO
Imports System.Text
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit
Imports Launcher

Public Class UpdateTests
    ''' <summary>
    ''' Builds a zip named 2.zip in dir with one entry per name, each holding the UTF-8 text
    ''' "content of " plus its name, which the tests compare against the extracted files.
    ''' </summary>
    Friend Shared Function MakePatch(dir As String, ParamArray entries() As String) As String
        Dim zipPath As String = Path.Combine(dir, "2.zip")
        Using zip As New ZipOutputStream(File.Create(zipPath))
            For Each name In entries
                zip.PutNextEntry(New ZipEntry(name))
                Dim data = Encoding.UTF8.GetBytes("content of " & name)
                zip.Write(data, 0, data.Length)
            Next
        End Using
        Return zipPath
    End Function

    ' On an error the launcher stops at a message box, so the extract runs on its own thread and a stop fails the test.
    ' With closeMidway the user closes the launcher's window at the extract's first pause.
    Private Shared Sub Extract(zipPath As String, extractDir As String, Optional closeMidway As Boolean = False)
        ' A background thread left waiting at a message box does not keep the test process alive,
        ' and Join gives it 30 seconds.
        Dim worker As New Thread(Sub()
                                     ' The timer is enabled only with closeMidway, and a WinForms
                                     ' timer ticks only while messages are pumped, so it can fire
                                     ' only when the extract yields.
                                     Using form As New frmMain(), closer As New System.Windows.Forms.Timer With {.Interval = 1, .Enabled = closeMidway}
                                         AddHandler closer.Tick, Sub()
                                                                     ' Stopping the timer in its own handler makes the
                                                                     ' close happen once.
                                                                     closer.Stop()
                                                                     form.Dispose()
                                                                 End Sub
                                         form.ExtractArchive(zipPath, extractDir)
                                     End Using
                                 End Sub) With {.IsBackground = True}
        ' WinForms controls need a single-threaded apartment.
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
        Assert.True(worker.Join(30000), "the extract stopped at an error message")
    End Sub

    <Fact>
    Public Sub PatchIsExtractedIntoTheGameFolderAndTheVersionMovesOn()
        Dim game As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim zipPath = MakePatch(game, "data files/map.dat", "client.txt")
        ' A fresh version file name per test keeps tests from reading each other's saved version.
        modGlobals.Launcher.VersionDir = "\test-version-" & Guid.NewGuid().ToString("N") & ".bin"
        modGlobals.ClientVersion = 1
        modGlobals.LastVer = 2
        Extract(zipPath, game & "\")
        ' The nested entry must have created its "data files" folder.
        Assert.Equal("content of data files/map.dat", File.ReadAllText(Path.Combine(game, "data files", "map.dat")))
        Assert.Equal("content of client.txt", File.ReadAllText(Path.Combine(game, "client.txt")))
        Assert.False(File.Exists(zipPath))
        modGlobals.ClientVersion = 0
        ' ClientVersion is zeroed, so only a version written to the file during the extract can
        ' bring it back to 2, the LastVer set above.
        modFile.Load_Version()
        Assert.Equal(2, modGlobals.ClientVersion)
        File.Delete(modLanguage.GetAppPath() & modGlobals.Launcher.VersionDir)
        Directory.Delete(game, True)
    End Sub

    <Fact>
    Public Sub WindowClosedMidExtractKeepsTheVersionAndTheArchive()
        Dim game As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' 200 entries make the extract long enough for the close to land before the last file is
        ' written.
        Dim zipPath = MakePatch(game, Enumerable.Range(1, 200).Select(Function(i) $"file{i}.txt").ToArray())
        modGlobals.Launcher.VersionDir = "\test-version-" & Guid.NewGuid().ToString("N") & ".bin"
        modGlobals.ClientVersion = 1
        modGlobals.LastVer = 2
        Extract(zipPath, game & "\", closeMidway:=True)
        Assert.False(File.Exists(Path.Combine(game, "file200.txt")), "the window was closed after the extract")
        ' An interrupted update must keep the archive for another try and must write no version
        ' file.
        Assert.True(File.Exists(zipPath))
        Assert.False(File.Exists(modLanguage.GetAppPath() & modGlobals.Launcher.VersionDir))
        Directory.Delete(game, True)
    End Sub

    <Fact>
    Public Sub EntryThatWouldLeaveTheGameFolderIsNotWritten()
        Dim root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim game As String = Directory.CreateDirectory(Path.Combine(root, "game")).FullName
        ' The zip sits in root, so "../outside.txt" resolved against the game folder would land
        ' beside it in root.
        Dim zipPath = MakePatch(root, "../outside.txt", "inside.txt")
        modGlobals.Launcher.VersionDir = "\test-version-" & Guid.NewGuid().ToString("N") & ".bin"
        Extract(zipPath, game & "\")
        Assert.True(File.Exists(Path.Combine(game, "inside.txt")))
        Assert.False(File.Exists(Path.Combine(root, "outside.txt")))
        ' File.Delete does nothing if the version file was never written.
        File.Delete(modLanguage.GetAppPath() & modGlobals.Launcher.VersionDir)
        Directory.Delete(root, True)
    End Sub
End Class

' Supports the launcher's startup and update work: it fetches text and slider images from a web
' API, stops listed game processes, deletes numbered zip archives in the application folder, reads
' the installed .NET Framework release and starts the game. Download relies on Load_WebHTML for
' each slider field and on ResizeImage to fit the picture box. GetNetFrameworkVersion hands the
' registry value to CheckFor45DotVersion. Most failures are caught and turned into fallback values
' or Nothing rather than raised.
Imports System.Net
Imports System.Drawing.Drawing2D
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Module modUpdater

    ''' <summary>
    ''' Reads the whole response body at Url as one string. Any failure, such as a bad address or a
    ''' network error, yields Nothing instead of an exception.
    ''' </summary>
    Public Function Load_WebHTML(ByVal Url As String) As String

        Try

            Using webClient As WebClient = New WebClient
                Using Reader As StreamReader = New StreamReader(webClient.OpenRead(Url))
                    Load_WebHTML = Reader.ReadToEnd
                End Using
            End Using

            Return Load_WebHTML

        Catch ex As Exception
            Return vbNullString
        End Try
    End Function


    Public Sub CheckProcess(Optional ByVal ignoreProcess As String = "")
        Try

            Dim i As Integer = 0
            Dim arrProcess() As Process

            ' Walks Launcher.ProcessList from index 0. It stops at the first null or empty entry,
            ' or after index 255, so the list works as an empty-terminated array.
            Do Until String.IsNullOrEmpty(Launcher.ProcessList(i))

                ' A skipped name still advances the index through the AfterKill label.
                If ignoreProcess = Launcher.ProcessList(i) Then GoTo AfterKill

                arrProcess = Process.GetProcessesByName(Launcher.ProcessList(i))

                If arrProcess.Count > 0 Then
                    ' Every running instance with that name is killed, not just the first.
                    For Each ps As Process In arrProcess
                        ps.Kill()
                    Next
                End If
AfterKill:
                i = i + 1

                If i > Byte.MaxValue Then Exit Do
            Loop
        Catch ex As Exception
            ' Any failure logs the exception, shows message text 1 and disposes the main form.
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, False)
            MsgBox(GetText(1, ""))
            frmMain.Dispose()
        End Try
    End Sub


    Public Sub CleanFiles()
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(GetAppPath())

        progressFTP = "Clean files..."
        ' Only archives whose name without the four-character .zip extension is numeric are
        ' deleted. For example, 12.zip is removed and patch.zip stays.
        For Each zipFile As FileInfo In dirInfo.GetFiles("*.zip")
            ' An IOException, such as one from a locked file, skips that archive so the rest are
            ' still processed.
            Try
                If IsNumeric(zipFile.Name.Remove(zipFile.Name.Length - 4, 4)) Then File.Delete(String.Format("{0}\{1}", GetAppPath(), zipFile.Name))
            Catch ex As IOException
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Passes Var to a thread built with a parameterized start. Starting the same thread twice
    ''' throws.
    ''' </summary>
    Public Sub StartThread(ByRef tempThread As Threading.Thread, ByVal Var As Object)

        tempThread.Start(Var)

    End Sub


    ''' <summary>
    ''' Slot is zero-based while the API numbers slider entries from 1, so slot 0 requests entry 1.
    ''' </summary>
    Public Sub Download(ByVal Slot As Byte)
        Dim webclient As New WebClient

        Try


            Slider(Slot).Url = Load_WebHTML("http://api.example/main/office/api/sliderdso/text/orden/" & Slot + 1 & "/link")
            Slider(Slot).Title = Load_WebHTML("http://api.example/main/office/api/sliderdso/text/orden/" & Slot + 1 & "/titulo")
            ' The image field returns a URL, which is then downloaded. If that text lookup failed,
            ' DownloadData receives Nothing and throws, which leads to the fallback below.
            Dim bytearray As Byte() = webclient.DownloadData(Load_WebHTML("http://api.example/main/office/api/sliderdso/text/orden/" & Slot + 1 & "/imagen"))

            Dim stream As New MemoryStream(bytearray)
            Dim img As Image = Image.FromStream(stream)

            Slider(Slot).Texture = ResizeImage(img, frmMain.picSlider.Width, frmMain.picSlider.Height)

        Catch ex As Exception
            ' Any failure fills the slot with the error image, a default link and a notice, and
            ' sets Fail for callers to check.
            Slider(Slot).Texture = ResizeImage((sliderError), frmMain.picSlider.Width, frmMain.picSlider.Height)
            Slider(Slot).Url = "https://game.example"
            Slider(Slot).Title = "Image not loaded correctly. Don't worry, you still be able to play!"
            Fail = True

        End Try
    End Sub

    Public Sub GoToURL(ByVal Url As String)
        Dim target As Uri = Nothing
        ' Only absolute http or https addresses reach the shell. Relative paths and other schemes,
        ' such as file, are ignored silently.
        If Not Uri.TryCreate(Url, UriKind.Absolute, target) Then Return
        If target.Scheme <> Uri.UriSchemeHttp AndAlso target.Scheme <> Uri.UriSchemeHttps Then Return
        OpenWithShell(target.AbsoluteUri)
    End Sub

    ''' <summary>
    ''' Stretches img to exactly width by height without keeping its aspect ratio. The caller owns
    ''' the returned bitmap.
    ''' </summary>
    Public Function ResizeImage(ByVal img As Image, ByVal width As Integer, ByVal height As Integer) As Image

        Dim scaledimage As Bitmap = New Bitmap(width, height)

        Using graph = Graphics.FromImage(scaledimage)
            graph.SmoothingMode = SmoothingMode.HighQuality
            graph.InterpolationMode = InterpolationMode.HighQualityBicubic
            graph.PixelOffsetMode = PixelOffsetMode.HighQuality
            graph.DrawImage(img, New Rectangle(0, 0, width, height))
        End Using

        Return scaledimage

    End Function

    Public Function GetNetFrameworkVersion() As String
        Try

            ' Reads the 32-bit registry view. A missing key gives Nothing, and the resulting
            ' exception makes the function return Nothing. A missing Release value converts to 0
            ' and reports Outdated.
            Using ndpKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32).OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")
                Dim releaseKey As Integer = Convert.ToInt32(ndpKey.GetValue("Release"))
                Return CheckFor45DotVersion(releaseKey)
            End Using

        Catch ex As Exception
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Thresholds are checked from highest down, so the first match wins. For example, 394300 fails
    ''' 394802 but passes 394254 and returns 4.6.1.
    ''' </summary>
    Private Function CheckFor45DotVersion(ByVal releaseKey As Integer) As String
        If (releaseKey >= 461808) Then '4.7.2
            Return "4.7.2"
        ElseIf (releaseKey >= 461308) Then     '4.7.1
            Return "4.7.1"
        ElseIf (releaseKey >= 460798) Then     '4.7
            Return "4.7"
        ElseIf (releaseKey >= 394802) Then     '4.6.2
            Return "4.6.2"
        ElseIf (releaseKey >= 394254) Then     '4.6.1
            Return "4.6.1"
        ElseIf (releaseKey >= 393295) Then     '4.6
            Return "4.6"
        ElseIf (releaseKey >= 393273) Then     '4.6
            Return "4.6"
        ElseIf (releaseKey >= 379893) Then    '4.5.2
            Return "4.5.2"
        ElseIf (releaseKey >= 378675) Then    '4.5.1
            Return "4.5.1"
        ElseIf (releaseKey >= 378389) Then    '4.5
            Return "4.5"
        Else
            Return "Outdated"
        End If
    End Function


    Public Sub RunGame()

        ' A Steam install launches through the steam protocol handler. Any other AppName starts
        ' the configured executable from the application folder.
        Select Case ClientData.AppName
            Case "steam"
                System.Diagnostics.Process.Start("steam://rungameid/1020780")

            Case Else
                System.Diagnostics.Process.Start(Path.Combine(GetAppPath(), Launcher.Game.Executable))
        End Select

    End Sub


End Module

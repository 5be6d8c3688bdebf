Imports System.Threading
Imports System.IO
Imports System.Net
Imports Launcher.modUpdater
Imports Launcher.modFile
Imports Launcher.modZip
Imports Launcher.modGlobals
Imports Launcher.modTools
Imports Launcher.modLanguage

Public Class frmMain


    ''' <summary>
    ''' The single WebClient used for every update download; CheckUpdate starts each archive
    ''' download on it asynchronously, and ShowDownloadProgress and OnDownloadComplete report back
    ''' from it.
    ''' </summary>
    Private client As New WebClient
    ''' <summary>
    ''' Uploaded, YetFinish and NextUpdate form a handshake between Timer1 and Timer2: a full bar
    ''' sets Uploaded, the next Timer2 tick turns it into YetFinish, the one after into NextUpdate,
    ''' and Timer1 then starts the next version's download.
    ''' </summary>
    Private Uploaded As Boolean
    Private YetFinish As Boolean
    Private NextUpdate As Boolean
    ''' <summary>
    ''' Target width of the progress picture, derived from ProgressBar1.Value in Timer3; 494 is the
    ''' full width used everywhere in this form.
    ''' </summary>
    Private barProgress As Long = 0
    ''' <summary>
    ''' Width currently drawn for picBar; SetBarWidth moves it toward barProgress a step at a time,
    ''' and it is forced to 494 once the client is up to date.
    ''' </summary>
    Private barWidthProgress As Long

    'INI
    Public Function ReadINIFromData() As Boolean
        ' Returns False without touching any setting when data.ini is absent next to the
        ' application. NEWS Active must read as True or False, or Convert.ToBoolean throws and the
        ' error reaches Form1_Load's handler.
        Dim sFilePath As String = String.Format("{0}\data.ini", GetAppPath)

        'Check the file
        If File.Exists(sFilePath) Then
            Launcher.Game.Name = Getvar(sFilePath, "GAME", "Name")
            Launcher.Game.Executable = Getvar(sFilePath, "GAME", "Executable")
            Launcher.Game.Website = Getvar(sFilePath, "GAME", "Website")

            'Launcher
            Launcher.ConfigDir = Getvar(sFilePath, "LAUNCHER", "ConfigDir")
            Launcher.VersionFormat = Getvar(sFilePath, "LAUNCHER", "VersionFormat")
            ' A "#" in VersionDir is replaced by the VersionFormat text, so VersionFormat must be
            ' read first.
            Launcher.VersionDir = Getvar(sFilePath, "LAUNCHER", "VersionDir").Replace("#", Launcher.VersionFormat)
            Launcher.ResourcesDir = Getvar(sFilePath, "LAUNCHER", "ResourcesDir")
            Launcher.ErrorDir = Getvar(sFilePath, "LAUNCHER", "ErrorDir")
            ' Three color entries are read, numbered DownloadLabelColor[0] to [2].
            ReDim Launcher.DownloadLabelColor(0 To 2)

            For i As Integer = 0 To 2
                Launcher.DownloadLabelColor(i) = Getvar(sFilePath, "LAUNCHER", String.Format("DownloadLabelColor[{0}]", i))
            Next

            'Process
            ReDim Launcher.ProcessList(0 To 255)

            ' Reads consecutive ProcessList[n] keys and stops at the first empty one, so a gap
            ' ends the list; slots after it stay Nothing, and at most 256 names are kept.
            For i As Integer = 0 To 255
                ' Each key is read twice, once to test it and once to store it.
                If Not String.IsNullOrEmpty(Getvar(sFilePath, "PROCESS", String.Format("ProcessList[{0}]", i))) Then
                    Launcher.ProcessList(i) = Getvar(sFilePath, "PROCESS", String.Format("ProcessList[{0}]", i))
                Else
                    Exit For
                End If
            Next

            'News
            Launcher.News.Active = Convert.ToBoolean(Getvar(sFilePath, "NEWS", "Active"))
            Launcher.News.DefaultText = Getvar(sFilePath, "NEWS", "DefaultText")
            ReDim Launcher.News.LabelColor(0 To 2)
            Launcher.News.LabelColor(0) = Getvar(sFilePath, "NEWS", "LabelColor[0]")
            Launcher.News.LabelColor(1) = Getvar(sFilePath, "NEWS", "LabelColor[1]")
            Launcher.News.LabelColor(2) = Getvar(sFilePath, "NEWS", "LabelColor[2]")

            'FTP
            Launcher.FTP.ZipDir = Getvar(sFilePath, "FTP", "ZipDir")

            'Return
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Startup order matters: settings and images are loaded first, then the local version, then
    ''' the status and latest version; only after CanUpdate has decided whether to download are the
    ''' slider threads started and LauncherInit set, which is what lets the timers run.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sResources As String
        Dim sCmdLine As String() = Environment.GetCommandLineArgs

        Try
            'Change Security Protocol
            ServicePointManager.Expect100Continue = True
            ' Set before any WebClient request is made, so the update and slider downloads use
            ' these protocol settings.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3 Or SecurityProtocolType.Tls Or SecurityProtocolType.Tls12
            Dim myThread As Thread 'Thread for checklauncher

            'Parsing Commands for Steam (or other launcher)
            For i As Integer = 0 To UBound(sCmdLine)
                'Check for steam parameter
                If sCmdLine(i) = "steam" Then
                    ' A "steam" argument anywhere on the command line sets ClientData.AppName.
                    ClientData.AppName = "steam"
                End If
            Next

            'Set Backcolor for the button start
            picStart.BackColor = Color.FromArgb(38, 42, 51)

            'Add Tips
            Me.tltSlider.SetToolTip(Me.picWebsite, "Go to homepage")
            Me.tltSlider.SetToolTip(Me.lblScreenshotDirectory, "Go to screenshot directory")

            'Load Data
            If ReadINIFromData() Then
                ' When data.ini could be read, Save_Data is called; otherwise Load_Data is called
                ' instead.
                Save_Data()
            Else
                Load_Data()
            End If

            'Set Images
            sResources = String.Format("{0}{1}", GetAppPath, Launcher.ResourcesDir)
            ' Every image is optional: a missing file is skipped and its variable keeps whatever
            ' value it already had.
            If File.Exists(String.Format("{0}main.png", sResources)) Then Me.BackgroundImage = Image.FromFile(String.Format("{0}main.png", sResources))
            If File.Exists(String.Format("{0}gicon.ico", sResources)) Then Me.Icon = New Icon(String.Format("{0}gicon.ico", sResources))
            If File.Exists(String.Format("{0}bar.png", sResources)) Then barImg = Image.FromFile(String.Format("{0}bar.png", sResources))
            If File.Exists(String.Format("{0}play_off.png", sResources)) Then startImg(0) = Image.FromFile(String.Format("{0}play_off.png", sResources))
            If File.Exists(String.Format("{0}play_normal.png", sResources)) Then startImg(1) = Image.FromFile(String.Format("{0}play_normal.png", sResources))
            If File.Exists(String.Format("{0}play_hover.png", sResources)) Then startImg(2) = Image.FromFile(String.Format("{0}play_hover.png", sResources))
            If File.Exists(String.Format("{0}repair_off.png", sResources)) Then repairImg(0) = Image.FromFile(String.Format("{0}repair_off.png", sResources))
            If File.Exists(String.Format("{0}repair_normal.png", sResources)) Then repairImg(1) = Image.FromFile(String.Format("{0}repair_normal.png", sResources))
            If File.Exists(String.Format("{0}repair_hover.png", sResources)) Then repairImg(2) = Image.FromFile(String.Format("{0}repair_hover.png", sResources))
            If File.Exists(String.Format("{0}slider_left.png", sResources)) Then sliderLeftImg = Image.FromFile(String.Format("{0}slider_left.png", sResources))
            If File.Exists(String.Format("{0}slider_right.png", sResources)) Then sliderRightImg = Image.FromFile(String.Format("{0}slider_right.png", sResources))
            If File.Exists(String.Format("{0}maintenance.png", sResources)) Then sliderMaintenance = Image.FromFile(String.Format("{0}maintenance.png", sResources))
            If File.Exists(String.Format("{0}404.png", sResources)) Then sliderError = Image.FromFile(String.Format("{0}404.png", sResources))
            ' The controls start in their "off" state (index 0); CanUpdate switches them to index
            ' 1 when the client turns out to be current.
            picBar.Image = barImg
            picRepairClient.Image = repairImg(0)
            picStart.Image = startImg(0)
            picSliderLeft.Image = sliderLeftImg
            picSliderRight.Image = sliderRightImg
            Launcher.Language = "EN"

            'Check client process (for ensure client file not changed when is updated)
            CheckProcess("")
            ' Runs before the version is read and before any download begins.
            CleanFiles()
            Load_Version()

            Try
                ' A failure reading either value shows the error and leaves the form without
                ' LauncherInit, so all timers keep returning early and no update or slider thread
                ' is started.
                Maintenance = Load_GameStatus()
                LastVer = Convert.ToInt32(Load_GameVersion())
            Catch ex As Exception
                GetExceptionInfo(ex, "Cannot read the version file!", True)
                Exit Sub
            End Try

            ' May start a download, or may dispose the form when the stored version is out of
            ' range.
            CanUpdate()

            ' One thread per slider entry, each given its index as the start argument.
            For i As Integer = 0 To UBound(Slider)
                myThread = New Thread(AddressOf Download)
                myThread.Start(i)
            Next

            'check maintenance
            If Maintenance Then
                ' In maintenance the slider shows only the maintenance image, scaled to the
                ' picture box, and the arrows are hidden.
                picSlider.Image = ResizeImage(sliderMaintenance, picSlider.Width, picSlider.Height)
                picSliderLeft.Visible = False
                picSliderRight.Visible = False
            End If

            'Cooperation for slider arrow buttons 
            picSliderLeft.Parent = picSlider
            ' Parenting the arrows to picSlider makes the points below relative to the slider
            ' picture and lets them draw over it.
            picSliderRight.Parent = picSlider
            picSliderLeft.Location = New Point(5, 132)
            picSliderRight.Location = New Point(539, 132)

            lblDesc.Text = GetPCDetails()
            ' Set last, so the timers only start working after every step above has succeeded.
            LauncherInit = True
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try

    End Sub

    'Function will return your CPU and video controller Name
    Function GetPCDetails() As String
        ' Builds one sentence from the first CPU entry in the registry, the WMI video controllers
        ' and the value returned by GetNetFrameworkVersion; any failure along the way gives the
        ' fallback text instead.
        Dim objWMI As System.Management.ManagementObjectSearcher
        Dim objItem As System.Management.ManagementObject
        Dim colItems As System.Management.ManagementObjectCollection
        Dim CPUName As String
        Dim VideoProcName As String
        Dim result As String
        Dim NetFrameworkVer As String

        Try
            objWMI = New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_VideoController")
            CPUName = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\SYSTEM\CentralProcessor\0", "ProcessorNameString", Nothing))
            NetFrameworkVer = GetNetFrameworkVersion()

            colItems = objWMI.Get()

            ' With several video controllers, the value of the last one listed is kept.
            For Each objItem In colItems
                VideoProcName = CStr(objItem("VideoProcessor"))
            Next
            result = String.Format("Currently your CPU is {0}, your graphic card is {1}, and NetFramework version is {2}", Trim(CPUName), VideoProcName, NetFrameworkVer)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            result = "Unable to show your CPU details"
        End Try
        Return result
    End Function

    'Show download progress information
    Private Sub OnDownloadComplete(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Runs when the asynchronous download ends; the archive it extracts has the same name the
        ' download was saved under, one above ClientVersion.
        Dim sFilePath As String
        Dim sExtractLoc As String
        Try
            'A failed download is reported and not extracted
            If e.Error IsNot Nothing Then Throw e.Error
            sFilePath = String.Format("{0}\{1}.zip", GetAppPath, ClientVersion + 1)
            sExtractLoc = String.Format("{0}\", GetAppPath)
            ' LastDownload already equal to the target means this version was extracted before,
            ' and the status reads "Installing..." instead of the version text.
            If LastDownload <> ClientVersion + 1 Then
                progressFTP = String.Format("Extracting v{0}", ClientVersion + 1)
            Else
                progressFTP = "Installing..."
            End If

            'Extract Zip
            ExtractArchive(sFilePath, sExtractLoc)
            ' Recorded after ExtractArchive returns, whether or not the extract ran to its end.
            LastDownload = ClientVersion + 1
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' The download fills only the first half of the bar; ExtractArchive fills 50 to 100.
    ''' </summary>
    Private Sub ShowDownloadProgress(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Dim totalSize As Long
        Dim Received As Long

        Try
            If e.ProgressPercentage > 0 Then
                ' For example, 80 percent downloaded sets the bar to 40.
                ProgressBar1.Value = e.ProgressPercentage / 2
            End If
            Received = e.BytesReceived
            totalSize = e.TotalBytesToReceive
            ' Rounding to two places is lost on assignment to Long, so the text shows whole
            ' kilobytes: 1536 bytes gives 1.5, which becomes 2.
            totalSize = Math.Round(totalSize / 1024, 2)
            Received = Math.Round(Received / 1024, 2)
            progressFTP = String.Format("Update v{0}/{1} - {2}Kb of {3}Kb", ClientVersion + 1, LastVer, Received, totalSize)
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Decides what to do with the stored ClientVersion against LastVer: equal means ready to play,
    ''' a valid lower value starts the update chain, and anything else is corrected.
    ''' </summary>
    Public Sub CanUpdate()
        If ClientVersion = LastVer Then
            progressFTP = "Your client is up to date"
            IsUpdated = True
            If Not Maintenance Then
                picStart.Image = startImg(1)
                picRepairClient.Image = repairImg(1)
            End If
        Else
            ' A version of zero or below, or above the latest, is replaced by the latest and saved
            ' without downloading anything.
            If (ClientVersion <= 0) Or ClientVersion > LastVer Then
                ClientVersion = LastVer
                Save_Version()
                ' Disposing the form raises frmMain_Disposed, which exits the application.
                Me.Dispose()
            Else
                CheckUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads exactly one version step, ClientVersion+1; after it is extracted, the
    ''' Timer1/Timer2 handshake calls this again, until ClientVersion reaches LastVer and the else
    ''' branch marks the client up to date.
    ''' </summary>
    Public Sub CheckUpdate()
        Dim sPath As String = System.Windows.Forms.Application.StartupPath
        Dim di As New IO.DirectoryInfo(sPath)

        Try
            If ClientVersion <> LastVer Then
                IsUpdated = False
                ProgressBar1.Value = 0
                AddHandler client.DownloadProgressChanged, AddressOf ShowDownloadProgress
                AddHandler client.DownloadFileCompleted, AddressOf OnDownloadComplete
                ' The archive is saved next to the application as "<version>.zip", the same path
                ' OnDownloadComplete later extracts.
                client.DownloadFileAsync(New Uri("http://www.game.example/downloads/update/" + String.Format("{0}.zip", ClientVersion + 1)), String.Format("{0}\{1}.zip", GetAppPath, ClientVersion + 1))
            Else
                'Delete files and set status
                CleanFiles()
                ' Same end state as the up-to-date branch of CanUpdate, plus saving the version
                ' and resetting the handshake flags.
                progressFTP = "Your client is up to date"
                IsUpdated = True
                If Not Maintenance Then
                    picStart.Image = startImg(1)
                    picRepairClient.Image = repairImg(1)
                End If
                Save_Version()

                'Reset bar
                YetFinish = False
                Uploaded = False
                NextUpdate = False
                ' Full width, so the bar shows complete.
                barWidthProgress = 494
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Drives the update chain and shows the first slide once its image has arrived from a slider
    ''' thread.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            'Wait until data will be loaded with no errors
            If Not LauncherInit Then Exit Sub

            'remove arrows if maintenance
            If Fail Or Maintenance Then
                picSliderLeft.Visible = False
                picSliderRight.Visible = False
            End If

            'Detect time to write a new version
            If ProgressBar1.Value = 100 And YetFinish = False And NextUpdate = False Then
                ' Only counts as finished when no handshake is already under way; Timer2 takes it
                ' from here.
                Uploaded = True
            End If

            ' The next download waits until any running extraction has ended, and starts from an
            ' empty bar.
            If NextUpdate = True Then
                If WhileExtract = False Then
                    barWidthProgress = 0
                    ProgressBar1.Value = 0
                    CheckUpdate()
                    NextUpdate = False
                End If
            End If
            ' The first slide is shown only once its texture has been downloaded, and only while
            ' the slider is still on index 0.
            If IsNothing(Me.picSlider.Image) And Not IsNothing(Slider(sliderIndex).Texture) Then
                If sliderIndex = 0 Then
                    Me.picSlider.Image = Slider(sliderIndex).Texture
                    If Not Maintenance Then
                        Me.tltSlider.SetToolTip(Me.picSlider, Slider(sliderIndex).Title)
                    End If
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick moves the handshake one step: Uploaded becomes YetFinish, then YetFinish becomes
    ''' NextUpdate, so at least two ticks pass between a full bar and the next download.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If Not LauncherInit Then Exit Sub
        If Uploaded Then
            YetFinish = True
            Uploaded = False
        Else
            If YetFinish Then
                NextUpdate = True
                YetFinish = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Extracts every entry into ExtractDir and fills the bar from 50 to 100. WhileExtract is both
    ''' the busy flag and the abort signal: other code clears it to stop the loop, and only if it is
    ''' still set at the end does ClientVersion advance, get saved, and the archive get deleted.
    ''' </summary>
    Public Sub ExtractArchive(ByVal zipFileName As String, ByVal ExtractDir As String)
        Dim cnt As Integer
        Try
            'If file is not exists is made nothing
            If Not File.Exists(zipFileName) Then Exit Sub

            WhileExtract = True
            Dim s As Int32
            ' Entries are read one after another from the stream; the total count is taken
            ' separately so the bar can be scaled.
            Dim stream = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(New FileStream(zipFileName, FileMode.Open, FileAccess.Read))
            Dim strmWriter As FileStream
            Dim theEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry = stream.GetNextEntry
            System.IO.Directory.CreateDirectory(ExtractDir)
            strmWriter = Nothing

            'Calc the number of files in archive
            Dim countZip As Long = countsNumberOfFilesInZip(zipFileName)

            While Not theEntry Is Nothing
                ' Cleared from outside, for example by frmMain_Disposed, to stop between entries;
                ' DoEvents below is what lets that happen during the loop.
                If WhileExtract = False Then
                    Exit While
                End If
                ' Entries whose resolved path falls outside ExtractDir are skipped, though they
                ' still count toward the progress.
                If Not IsInsideFolder(ExtractDir, theEntry.Name) Then
                    'Entries that point outside the extract folder are not written
                ElseIf theEntry.IsDirectory Then
                    System.IO.Directory.CreateDirectory(String.Format("{0}\{1}", ExtractDir, theEntry.Name))
                Else
                    Dim b As Byte()
                    'If file is already exists, and is locked by another process because the extract need to be replaced
                    If File.Exists(String.Format("{0}\{1}", ExtractDir, theEntry.Name)) Then
                        Try
                            ' An existing file is deleted first, so OpenOrCreate below always
                            ' writes a new file.
                            File.Delete(String.Format("{0}\{1}", ExtractDir, theEntry.Name))
                        Catch ex As Exception
                            'For successful update for first time, and append this workaround 
                            If InStr(theEntry.Name, "launcher") > 0 Then
                                ' A locked file whose entry name contains "launcher" is left as it
                                ' is and its write is skipped, and extraction goes on with the
                                ' next entry.
                                GoTo Jump
                            Else
                                'If a file name is bug the client version for prevent the freeze of launcher to next open  
                                If ClientVersion > 1 Then
                                    ' Any other locked file steps the version back and aborts the
                                    ' extract, so the final block does not advance ClientVersion.
                                    ClientVersion -= 1
                                End If

                                WhileExtract = False
                                Exit While
                            End If
                        End Try
                    End If

                    If Not System.IO.Directory.Exists(ExtractDir & "\" _
                       & System.IO.Path.GetDirectoryName(theEntry.Name)) _
                       Then System.IO.Directory.CreateDirectory(ExtractDir _
                       & "\" & System.IO.Path.GetDirectoryName(theEntry.Name))
                    ' Data is copied in blocks of up to 4096 bytes until Read returns zero.
                    ReDim b(4096)
                    s = 0
                    strmWriter = New FileStream(String.Format("{0}\{1}", ExtractDir, theEntry.Name), FileMode.OpenOrCreate, FileAccess.Write)
                    s = stream.Read(b, 0, 4096)
                    While s > 0
                        strmWriter.Write(b, 0, s)
                        s = stream.Read(b, 0, 4096)
                    End While
Jump:
                    If Not IsNothing(strmWriter) Then strmWriter.Close()
                End If

                'Search for next file; a damaged archive fails the extract like a damaged entry does
                theEntry = stream.GetNextEntry

                If Not IsNothing(theEntry) Then
                    progressFTP = String.Format("Extracting {0}", theEntry.Name)
                End If

                'Progress bar change

                Dim caltotal As Integer
                cnt = cnt + 1
                ' Works out to round(cnt / countZip * 50): with 10 entries, the fifth sets the bar
                ' to 75 and the tenth to 100.
                caltotal = Math.Round(((cnt / 50) / (countZip / 50) * 50))
                If (50 + caltotal) <= 100 Then
                    ProgressBar1.Value = 50 + caltotal
                End If
                ' Lets the form repaint and process events while the loop runs on the UI thread.
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(1)

            End While

            If Not IsNothing(stream) Then
                stream.Close()
            End If
            If Not IsNothing(strmWriter) Then
                strmWriter.Close()
            End If
        Catch ex As Exception
            'Nothing happened to reach this point it's done by my failure :S (sorry)
            If ClientVersion > 1 Then
                ' Any exception steps the version back (but not below 1), saves it, and exits the
                ' application; WhileExtract is cleared, so the success block after this does not
                ' run.
                ClientVersion -= 1
            End If
            WhileExtract = False
            Save_Version()
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
            Windows.Forms.Application.Exit()
        End Try

        'Only an extract that ran to its end moves the version on and removes the archive
        If WhileExtract Then
            ' Reached with WhileExtract still set only when the loop ended because the entries ran
            ' out.
            ClientVersion += 1
            Save_Version()
            File.Delete(zipFileName)
        End If
        WhileExtract = False
    End Sub

    ''' <summary>
    ''' True when baseDir\entryName resolves to baseDir itself or a path inside it. Example: base
    ''' C:\Game with "..\x.dll" resolves to C:\x.dll\, which does not start with C:\Game\, so it is
    ''' False; a path that cannot be resolved also gives False.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal entryName As String) As Boolean
        Try
            ' Both paths end in a separator before comparing, so C:\GameX is not treated as inside
            ' C:\Game.
            Dim sBase As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim sTarget As String = Path.GetFullPath(String.Format("{0}\{1}", baseDir, entryName))
            If Not sTarget.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sTarget &= Path.DirectorySeparatorChar
            Return sTarget.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves Width a tenth of the way toward MaxWidth, by at least 1, and changes only Width.
    ''' Example: MaxWidth 494 and Width 0 gives a step of 49.4, stored as 49.
    ''' </summary>
    Public Sub SetBarWidth(ByRef MaxWidth As Long, ByRef Width As Long)
        Dim sngTemp As Long
        Try
            If MaxWidth < Width Then
                sngTemp = (Width - MaxWidth) / 100 * 10
                If sngTemp < 1 Then sngTemp = 1
                Width = Width - sngTemp
            ElseIf MaxWidth > Width Then
                sngTemp = (MaxWidth - Width) / 100 * 10
                If sngTemp < 1 Then sngTemp = 1
                Width = Width + sngTemp
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, False)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the version label, the status text and the animated bar width several times over,
    ''' driven by the shared progress values.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        If Not LauncherInit Then Exit Sub
        lblVersion.Text = String.Format("Version {0}", ClientVersion)
        ' Maps the 0 to 100 bar value onto the 494-pixel width: a value of 50 gives 247 and 100
        ' gives 494.
        barProgress = (ProgressBar1.Value / 494 / 0.20242914979757085) * 494
        SetBarWidth(barProgress, barWidthProgress)
        ' Once up to date, the bar is drawn full at once, whatever the easing had reached.
        If IsUpdated = True Then barWidthProgress = 494
        picBar.Width = barWidthProgress
        lblStatus.Text = progressFTP
    End Sub

    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Image index 0 is the off picture and 1 the normal one; buttons only look active when the
        ' client is current and not in maintenance.
        picStart.Image = startImg(IIf((IsUpdated = True) And Not Maintenance, 1, 0))
        picRepairClient.Image = repairImg(IIf((IsUpdated = True) And Not Maintenance, 1, 0))
    End Sub

    ''' <summary>
    ''' Either starts the game or shows text 5 when its executable is missing; in both cases the
    ''' form is then disposed, which ends the launcher.
    ''' </summary>
    Private Sub picButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picStart.MouseDown
        If (IsUpdated = True) And Not Maintenance Then
            picStart.Image = startImg(2)
            If File.Exists(String.Format("{0}\{1}", GetAppPath, Launcher.Game.Executable)) Then
                RunGame()
            Else
                MsgBox(GetText(5, ""))
            End If
            Me.Dispose()
        End If
    End Sub

    Private Sub picButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picStart.MouseLeave
        If (IsUpdated = True) And Not Maintenance Then
            picStart.Image = startImg(1)
        End If
    End Sub

    Private Sub picButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picStart.MouseMove
        If (IsUpdated = True) And Not Maintenance Then
            picStart.Image = startImg(2)
        End If
    End Sub

    ''' <summary>
    ''' Steps back one slide, wrapping from the first to the last.
    ''' </summary>
    Private Sub picSliderLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSliderLeft.Click
        If sliderIndex > 0 Then
            sliderIndex -= 1
        Else
            sliderIndex = UBound(Slider)
        End If
        picSlider.Image = Slider(sliderIndex).Texture
        tltSlider.SetToolTip(picSlider, Slider(sliderIndex).Title)
    End Sub

    ''' <summary>
    ''' Steps forward one slide, wrapping from the last to the first.
    ''' </summary>
    Private Sub picSliderRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSliderRight.Click
        If sliderIndex < UBound(Slider) Then
            sliderIndex += 1
        Else
            sliderIndex = 0
        End If
        picSlider.Image = Slider(sliderIndex).Texture
        tltSlider.SetToolTip(picSlider, Slider(sliderIndex).Title)
    End Sub

    ''' <summary>
    ''' Auto-advances only after a slide is already showing, and never during maintenance or when
    ''' Fail is set.
    ''' </summary>
    Private Sub tmrSlider_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSlider.Tick
        If Maintenance Or Fail Then Exit Sub
        If Not IsNothing(Me.picSlider.Image) Then
            If sliderIndex + 1 <= UBound(Slider) Then
                sliderIndex += 1
            Else
                sliderIndex = 0
            End If
            Me.picSlider.Image = Slider(sliderIndex).Texture
            Me.tltSlider.SetToolTip(Me.picSlider, Slider(sliderIndex).Title)
        End If
    End Sub

    Private Sub lblScreenshotDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblScreenshotDirectory.Click
        Try
            Dim sScreenshot As String = String.Format("{0}\screenshots", GetAppPath)

            ' File.Exists is False for a folder, so CreateDirectory runs on each click; creating a
            ' folder that already exists does not fail.
            If Not File.Exists(sScreenshot) Then My.Computer.FileSystem.CreateDirectory(sScreenshot)

            OpenWithShell(String.Format("{0}\screenshots", GetAppPath))
        Catch ex As Exception
            GetExceptionInfo(ex, "Screenshot folder doesn't exist!", True)
        End Try
    End Sub

    Private Sub picWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picWebsite.Click
        GoToURL("https://www.game.example")
    End Sub

    ''' <summary>
    ''' Repair forces the current version to be downloaded again: with ClientVersion and LastVer
    ''' both 7, the version is saved as 6 and CanUpdate then fetches 7.zip. It only acts when the
    ''' client is current and not in maintenance.
    ''' </summary>
    Private Sub picRepairClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRepairClient.Click
        Dim lngLastVer As Integer
        If IsUpdated And ClientVersion = LastVer Then
            If Maintenance Then Exit Sub
            picRepairClient.Image = repairImg(0)
            picStart.Image = startImg(0)
            lngLastVer = ClientVersion
            If lngLastVer < 1 Or lngLastVer > LastVer Then
                MsgBox(GetText(11, ""))
                Me.Dispose()
            End If
            ' The lowered version is saved before CanUpdate runs, so the step-back persists even
            ' if the download is interrupted.
            ClientVersion = lngLastVer - 1
            Save_Version()
            LastSave = lngLastVer
            CleanFiles()
            CheckProcess("")
            CanUpdate()
        End If
    End Sub

    Private Sub picSlider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSlider.Click
        If Not String.IsNullOrEmpty(Slider(sliderIndex).Url) Then
            OpenWithShell(Slider(sliderIndex).Url)
        End If
    End Sub

    ''' <summary>
    ''' The automatic slide change pauses while the mouse is over the slider and resumes when it
    ''' leaves.
    ''' </summary>
    Private Sub picSlider_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSlider.MouseMove
        Me.tmrSlider.Enabled = False
    End Sub

    Private Sub picSlider_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSlider.MouseLeave
        Me.tmrSlider.Enabled = True
    End Sub

    ''' <summary>
    ''' Clearing WhileExtract makes a running ExtractArchive loop stop at its next entry without
    ''' advancing the version.
    ''' </summary>
    Private Sub frmMain_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        WhileExtract = False
        If IsUpdated Then CleanFiles()
        System.Windows.Forms.Application.Exit()
    End Sub

    Private Sub picRepairClient_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRepairClient.MouseLeave
        If IsUpdated = True And Not Maintenance Then
            picRepairClient.Image = repairImg(1)
        End If
    End Sub

    ''' <summary>
    ''' Polls the game status only while the client is current and nothing is being extracted, and
    ''' reacts only when the value changes.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMaintenance.Tick
        Dim bisMaintenance As Boolean
        If WhileExtract Then Exit Sub
        If Not ClientVersion = LastVer Then Exit Sub
        If IsUpdated = False Then Exit Sub
        bisMaintenance = Maintenance
        ' Entering maintenance disables the buttons and shows the maintenance image; Timer1 hides
        ' the arrows on its next tick.
        Maintenance = Convert.ToBoolean(Load_GameStatus())
        If Maintenance <> bisMaintenance Then
            Select Case Maintenance
                Case True
                    If bisMaintenance <> Maintenance Then
                        picStart.Image = startImg(0)
                        picRepairClient.Image = repairImg(0)
                        picSlider.Image = ResizeImage(sliderMaintenance, picSlider.Width, picSlider.Height)
                    End If
                Case False
                    If bisMaintenance <> Maintenance Then
                        picSliderLeft.Visible = True
                        picSliderRight.Visible = True
                        'reset slider
                        picSlider.Image = Slider(sliderIndex).Texture
                        Me.tltSlider.SetToolTip(Me.picSlider, Slider(sliderIndex).Title)
                        ' Leaving maintenance reloads the latest version; if it has moved on,
                        ' CheckUpdate starts downloading the next step.
                        LastVer = Load_GameVersion()
                        CheckUpdate()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Index 2 is the hover picture, shown only while the buttons are active.
    ''' </summary>
    Private Sub picRepairClient_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRepairClient.MouseMove
        If (IsUpdated = True) And Not Maintenance Then
            picRepairClient.Image = repairImg(2)
        End If
    End Sub
End Class

Imports System.IO

Module modFile
    ''
    ' The type to hold the information
    Public ClientData As ClientDataRec

    ''' <summary>
    ''' Holds only AppName; ClientData is the single shared instance.
    ''' </summary>
    Public Structure ClientDataRec
        Dim AppName As String
    End Structure

    ''
    ' Writes a var to a text file (in place of the kernel32 call of the same name); Nothing deletes the key
    Private Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Dim lines As New List(Of String)
        If File.Exists(lpFileName) Then lines.AddRange(File.ReadAllLines(lpFileName))
        Dim iSection As Integer = -1, iInsert As Integer = lines.Count
        For i As Integer = 0 To lines.Count - 1
            Dim sLine As String = lines(i).Trim()
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                If iSection >= 0 Then Exit For
                If String.Equals(sLine.Substring(1, sLine.Length - 2), lpApplicationName, StringComparison.OrdinalIgnoreCase) Then iSection = i : iInsert = i + 1
            ElseIf iSection >= 0 AndAlso sLine.Contains("=") AndAlso String.Equals(sLine.Split("="c)(0).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                lines.RemoveAt(i)
                iInsert = i
                Exit For
            ElseIf iSection >= 0 AndAlso sLine <> "" Then
                iInsert = i + 1
            End If
        Next
        If iSection < 0 Then lines.Add("[" & lpApplicationName & "]") : iInsert = lines.Count
        If lpString IsNot Nothing Then lines.Insert(iInsert, lpKeyName & "=" & lpString)
        File.WriteAllLines(lpFileName, lines)
        Return 1
    End Function

    ''
    ' Gets a var from a text file (in place of the kernel32 call of the same name)
    Private Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim sSection As String = ""
        lpReturnedString = If(lpDefault, "")
        If File.Exists(lpFileName) Then
            For Each sLine As String In File.ReadAllLines(lpFileName)
                sLine = sLine.Trim()
                If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                    sSection = sLine.Substring(1, sLine.Length - 2)
                ElseIf sLine.Contains("=") AndAlso String.Equals(sSection, lpApplicationName, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(sLine.Split("="c)(0).Trim(), lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    lpReturnedString = sLine.Substring(sLine.IndexOf("="c) + 1).Trim()
                    Exit For
                End If
            Next
        End If
        If lpReturnedString.Length >= nSize Then lpReturnedString = lpReturnedString.Substring(0, nSize - 1)
        Return lpReturnedString.Length
    End Function

    ''
    ' Load the version file
    '
    Public Sub Load_Version()
        Dim fileNum As Integer = 0
        Try
            ' VersionDir comes from data.bin and is joined to the app path with no separator, so
            ' Load_Data must run first and the stored VersionDir must start with one.
            Dim FilePath As String = String.Format("{0}{1}", modLanguage.GetAppPath, Launcher.VersionDir)

            fileNum = FreeFile()
            FileOpen(fileNum, FilePath, OpenMode.Binary, OpenAccess.Read)

            ' Read with FileGetObject because Save_Version writes with FilePutObject; the two
            ' calls must stay paired or the stored layout no longer matches.
            FileGetObject(fileNum, ClientVersion)
            FileClose()
        Catch ex As Exception
            ' On any failure the main form is disposed and ClientVersion keeps whatever value it
            ' had before.
            If fileNum > 0 Then FileClose(fileNum)
            frmMain.Dispose()
            Return
        End Try
    End Sub

    ''
    ' Save the version file
    '
    Public Sub Save_Version()

        Try
            ' Clamps to the server's latest version so the file never records a newer one, e.g.
            ' ClientVersion 12 with LastVer 10 saves 10.
            If ClientVersion > LastVer Then
                ClientVersion = LastVer
            End If

            Dim FilePath As String = String.Format("{0}{1}", modLanguage.GetAppPath, Launcher.VersionDir)

            Dim fileNum As Integer = FreeFile()
            FileOpen(fileNum, FilePath, OpenMode.Binary, OpenAccess.Write)

            FilePutObject(fileNum, ClientVersion)
            FileClose()

            ' Records the value actually written, after clamping.
            LastSave = ClientVersion

        Catch ex As Exception
            ' Unlike the load path, a failed save exits the whole application.
            Application.Exit()
            Return
        End Try
    End Sub

    Public Sub Save_CleanVersion()

        ' Builds its path from VersionFormat, not VersionDir, and has no Try, so any error here
        ' reaches the caller.
        Dim FilePath As String = String.Format("{0}/version{1}", modLanguage.GetAppPath, Launcher.VersionFormat)

        Dim fileNum As Integer = FreeFile()

        FileOpen(fileNum, FilePath, OpenMode.Binary, OpenAccess.Write)

        ' Written as Integer so Load_Version can read it back into the Integer ClientVersion.
        FilePutObject(fileNum, CInt(1))

        FileClose()

    End Sub


    ''
    ' Load the launcher binary file
    '
    Public Sub Load_Data()
        Dim fileNum As Integer = 0
        Try
            'get full app path
            Dim Data As String = String.Format("{0}\data.bin", modLanguage.GetAppPath)

            If Not File.Exists(Data) Then
                Application.Exit()
            End If

            'get free file
            fileNum = FreeFile()
            ' Each FileGetObject consumes the next stored value, so the reads below must follow
            ' exactly the same order and counts as the writes in Save_Data.
            FileOpen(fileNum, Data, OpenMode.Binary, OpenAccess.Read)

            FileGetObject(fileNum, Launcher.Game.Name)
            FileGetObject(fileNum, Launcher.Game.Website)
            FileGetObject(fileNum, Launcher.Game.Executable)
            FileGetObject(fileNum, Launcher.ConfigDir)
            FileGetObject(fileNum, Launcher.VersionFormat)
            FileGetObject(fileNum, Launcher.VersionDir)
            FileGetObject(fileNum, Launcher.ResourcesDir)
            FileGetObject(fileNum, Launcher.ErrorDir)

            Dim i As Integer = 0

            ' The arrays are sized before reading because FileGetObject fills existing elements;
            ' (2) gives three entries, indices 0 to 2.
            ReDim Launcher.DownloadLabelColor(2)

            For i = 0 To 2
                FileGetObject(fileNum, Launcher.DownloadLabelColor(i))
            Next

            ' 256 entries, indices 0 to MaxProcesses (255); MaxProcesses is a Byte, so the loop
            ' can never pass this bound.
            ReDim Launcher.ProcessList(255)

            For i = 0 To MaxProcesses
                FileGetObject(fileNum, Launcher.ProcessList(i))
            Next i

            FileGetObject(fileNum, Launcher.News.Active)
            FileGetObject(fileNum, Launcher.News.DefaultText)

            ' Three Byte entries, read in the same position Save_Data writes them.
            ReDim Launcher.News.LabelColor(2)
            For i = 0 To 2
                FileGetObject(fileNum, Launcher.News.LabelColor(i))
            Next

            FileGetObject(fileNum, Launcher.FTP.ZipDir)

            FileClose(fileNum)
        Catch ex As Exception
            If fileNum > 0 Then FileClose(fileNum)
            frmMain.Dispose()
            Return
        End Try
    End Sub

    ''
    ' Save the launcher binary file
    '
    Public Sub Save_Data()
        Dim fileNum As Integer = 0
        Try
            Dim Data As String = String.Format("{0}\data.bin", modLanguage.GetAppPath)

            fileNum = FreeFile()
            ' Field order must match Load_Data. The arrays must already hold 3, 256 and 3 entries,
            ' as Load_Data leaves them; otherwise indexing throws and the Catch disposes the form.
            FileOpen(fileNum, Data, OpenMode.Binary, OpenAccess.Write)

            FilePutObject(fileNum, Launcher.Game.Name)
            FilePutObject(fileNum, Launcher.Game.Website)
            FilePutObject(fileNum, Launcher.Game.Executable)
            FilePutObject(fileNum, Launcher.ConfigDir)
            FilePutObject(fileNum, Launcher.VersionFormat)
            FilePutObject(fileNum, Launcher.VersionDir)
            FilePutObject(fileNum, Launcher.ResourcesDir)
            FilePutObject(fileNum, Launcher.ErrorDir)

            Dim i As Integer = 0
            For i = 0 To 2
                FilePutObject(fileNum, Launcher.DownloadLabelColor(i))
            Next

            For i = 0 To MaxProcesses
                FilePutObject(fileNum, Launcher.ProcessList(i))
            Next i

            FilePutObject(fileNum, Launcher.News.Active)
            FilePutObject(fileNum, Launcher.News.DefaultText)
            For i = 0 To 2
                FilePutObject(fileNum, Launcher.News.LabelColor(i))
            Next

            FilePutObject(fileNum, Launcher.FTP.ZipDir)

            FileClose(fileNum)
        Catch ex As Exception
            If fileNum > 0 Then FileClose(fileNum)
            frmMain.Dispose()
            Return
        End Try
    End Sub


    ''
    ' Obtains the contents off a file
    '
    ' @param FullPath Specifies the full path to the file
    ' @param ErrInfo Optional variable for catch err Msg
    ' @return A string with the file's contents
    Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        ' On failure returns Nothing and puts the message in ErrInfo; on success ErrInfo is left
        ' unchanged.
        Try
            Dim strContents As String
            Dim objReader As StreamReader
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            GetFileContents = Nothing
            ErrInfo = Ex.Message
        End Try
    End Function


    ''
    ' Reads a var from a text file
    '
    ' @param INIPath Specifies the literal path to the file
    ' @param SectionName Specifies the master group/header that the var is under
    ' @param KeyName Specifies the var to be read
    ' @param DefaultValue Specifies the value returned when the var is missing
    Function INIRead(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String
        Dim lgth As Integer, tmp As String
        ' 1024-character buffer; the API cuts longer values to fit and returns the shorter length.
        tmp = Space$(1024)
        ' The return value counts the characters copied, without the terminating null. A missing
        ' key copies DefaultValue instead.
        lgth = GetPrivateProfileString(SectionName, KeyName, DefaultValue, tmp, tmp.Length, INIPath)

        ' Zero means an empty value, or a missing key with an empty default; both give "".
        If lgth > 0 Then
            INIRead = tmp.Substring(0, lgth)
        Else
            INIRead = ""
        End If
    End Function

    ''
    ' Gets a var from a text file
    '
    ' @param INIPath The text file to be read from
    ' @param SectionName The master group/header that the var is under
    ' @param KeyName The var key to be read
    ' @return The value of the var
    Function Getvar(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String) As String
        ' With an empty default, a missing key and an empty value both return "".
        Getvar = INIRead(INIPath, SectionName, KeyName, "")
    End Function


    ''
    ' Writes a var to a text file
    '
    ' @param INIPath The text file to be written to
    ' @param SectionName The master group/header that the var is under
    ' @param KeyName The var key to be written
    ' @param TheValue The value to be written
    Sub PutVar(ByVal INIPath As String, ByVal SectionName As String, ByVal KeyName As String, ByVal TheValue As String)
        ' The API result is not checked. Passing Nothing as TheValue makes the API delete the key.
        WritePrivateProfileString(SectionName, KeyName, TheValue, INIPath)
    End Sub

    ''
    ' Appends a line to the error log that data.ini names ([LAUNCHER] ErrorDir)
    '
    ' @param Text The text to be written
    Sub AddTextToFile(ByVal Text As String)
        Try
            Dim FilePath As String = String.Format("{0}{1}", modLanguage.GetAppPath, Launcher.ErrorDir)
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
            File.AppendAllText(FilePath, Text & Environment.NewLine)
        Catch
        End Try
    End Sub

End Module

Partial Module modFiles

    ''' <summary>
    ''' Returns the whole text of a data file; the graphics (.DSO) and music (.ASM) files hold
    ''' Base64 text that the callers decode. trimText drops surrounding blanks and line ends. A
    ''' missing or unreadable file throws to the caller.
    ''' </summary>
    Public Function ReadFile(ByVal filePath As String, Optional ByVal trimText As Boolean = False) As String
        Dim text As String = System.IO.File.ReadAllText(filePath)
        If trimText Then text = text.Trim()
        Return text
    End Function

    ''' <summary>
    ''' Reads Key from [Section] of an INI file. Section and key match without regard to case or
    ''' surrounding blanks, so Str(65) (" 65") finds "65=". A missing file, section or key gives "".
    ''' </summary>
    Public Function ReadINI(ByVal filePath As String, ByVal section As String, ByVal key As String) As String
        Dim currentSection As String = ""
        If Not System.IO.File.Exists(filePath) Then Return ""
        For Each line As String In System.IO.File.ReadAllLines(filePath, System.Text.Encoding.Default)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                currentSection = line.Substring(1, line.Length - 2).Trim()
            ElseIf line.Contains("=") AndAlso String.Equals(currentSection, Trim(section), StringComparison.OrdinalIgnoreCase) Then
                If String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), Trim(key), StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(line.IndexOf("="c) + 1).Trim()
                End If
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Appends text as one line to a log file given relative to the application folder (e.g.
    ''' "\logs\errors.txt"), creating the folder when needed. It never throws, because
    ''' GetExceptionInfo logs through it from inside Catch blocks.
    ''' </summary>
    Public Sub AddTextToFile(ByVal text As String, ByVal relativePath As String)
        Try
            Dim filePath As String = GetAppPath() & relativePath
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(filePath))
            System.IO.File.AppendAllText(filePath, text & vbNewLine)
        Catch
        End Try
    End Sub

End Module

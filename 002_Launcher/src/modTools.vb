Imports System.IO
Imports System.Management
Imports System.Text

Module modTools

    ''
    ' Handles an internal error
    '
    ' @param ex The error
    ' @param subName Specifies the sub that caused the error
    Function GetExceptionInfo(ByVal ex As Exception, Optional ByVal subName As String = "", Optional ByVal showMessage As Boolean = False) As String
        Dim infoStr As String
        Dim strBuilder As New StringBuilder()
        Dim trace As New StackTrace(ex, True)

        strBuilder.Append(String.Format("{0} (0x{1}): {2}{3}{4}{5}",
                                        ex.GetType,
                                        Runtime.InteropServices.Marshal.GetHRForException(ex).ToString("X8"),
                                        ex.Message,
                                        Environment.NewLine,
                                        ex.StackTrace,
                                        Environment.NewLine))

        strBuilder.Append(String.Format("{0} {1} ", Date.Today.ToString("MMMM"), Now))

        For Each oSF As StackFrame In trace.GetFrames
            If (oSF.GetFileLineNumber > 0) Then
                strBuilder.Append(String.Format("Line: {0} Filename: {1}{2}",
                                                oSF.GetFileLineNumber,
                                                Path.GetFileName(oSF.GetFileName),
                                                Environment.NewLine))
            End If
        Next

        ' subName goes first; callers may pass a message rather than a sub name.
        infoStr = String.Format("{0} {1}", subName, strBuilder.ToString)

        ' Always logged; the message box appears only when showMessage is True.
        AddTextToFile(infoStr)

        If showMessage Then
            MsgBox(infoStr)
        End If

        Return infoStr
    End Function

    Public Function Load_GameVersion()
        Try
            Return Load_WebHTML("http://updates.example/downloads/update/version.txt")
        Catch ex As Exception
            ' Shows the error, disposes the main form and returns Nothing.
            GetExceptionInfo(ex, "Cannot read the version file!", True)
            frmMain.Dispose()
            Return Nothing
        End Try
    End Function

    Public Function Load_GameStatus() As Boolean
        Try
            ' The response must read "True" or "False" in any case. Other text, or a failed
            ' request, ends in the Catch and reports the game offline.
            Return Convert.ToBoolean(Load_WebHTML("http://status.example/main/office/api/gamestatus/text/darkstory"))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''
    ' Opens a web address or a folder with the desktop's handler. On Linux this is xdg-open, which
    ' Mono's shell execute does not reach, and the path takes "/" for "\".
    '
    ' @param target The address or folder
    Public Sub OpenWithShell(ByVal target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", String.Format("""{0}""", target.Replace("\", "/")))
        Else
            Process.Start(target)
        End If
    End Sub

End Module

''' <summary>
''' Splash form that shows itself, records the start tick count, captures the screen sizes and calls
''' InitClient unless Started is set. A timer copies LoadStatus into the status label. Disposing the
''' form calls DestroyGame unless GameDestroyed is set. If reading the tick count throws, a message
''' from exception.ini is shown. Answering Yes opens a URL from the same file and ends the process.
''' </summary>
Public Class frmLoad

    Private Sub frmLoad_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim stringpath As String = $"{Application.StartupPath}\data files\data\language\exception.ini"
        Me.Show()

        Try
            TimeToStart = GetTickCount()
        Catch ex As Exception
            ' A message containing "modGlobals" selects the VC2010 keys, and any other message
            ' selects the NETFRAME keys. Answering No falls through and loading continues.
            If InStr(ex.Message, "modGlobals") > 0 Then
                If MsgBox(ReplaceText(ReadINI(stringpath, "ENGLISH", "VC2010"), New String() {vbNewLine}), vbYesNo, "DarkStory Online") = vbYes Then
                    GoToURL(ReadINI(stringpath, "URL", "VC2010"))
                    End
                End If
            Else
                If MsgBox(ReplaceText(ReadINI(stringpath, "ENGLISH", "NETFRAME"), New String() {vbNewLine}), vbYesNo, "DarkStory Online") = vbYes Then
                    GoToURL(ReadINI(stringpath, "URL", "NETFRAME"))
                    End
                End If
            End If
        End Try

        myDesktopZoomSize = System.Windows.Forms.SystemInformation.PrimaryMonitorSize
        myDesktopSize = New Drawing.Size(GetScreenResolution.x, GetScreenResolution.y)

        If Not Started Then InitClient()

    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick

        ' An empty status leaves the label's last text in place.
        If Not String.IsNullOrEmpty(LoadStatus) Then
            Me.lblStatus.Text = LoadStatus
        End If

    End Sub

    Private Sub frmLoad_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If Not GameDestroyed Then DestroyGame()
    End Sub
End Class

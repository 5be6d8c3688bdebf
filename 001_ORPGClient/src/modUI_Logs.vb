''' <summary>
''' Queues server announcements and shows them one at a time as a translucent banner near the top of
''' the game view. CreateServerAnnouncement adds to the shared ServerAnnouncement list and starts
''' its timer only when the timer is idle. Each call to DrawServerAnnouncement draws the first
''' message until 20000 ticks have passed. It then removes that message and restarts the timer for
''' the next one, or sets the timer to zero so drawing stops.
''' </summary>
Module modUI_Logs
    Public Const MaxServerAnnouncement As Byte = 3

    Public Sub DrawServerAnnouncement()
        Dim MsgWidth As Integer
        Dim TextX As Integer, TextY As Integer
        Dim TimerLimit As Long = 20000

        Try
            If ServerAnnouncement.Timer = 0 Or IsNothing(ServerAnnouncement.Message) Then Exit Sub
            SetGameView(True, ScreenZoom)

            ' Centres the text: half the unzoomed view width minus half the text width, e.g.
            ' ScreenWidth 800, zoom 1 and text width 200 give 400 - 100 = 300.
            MsgWidth = ScreenWidth / (2 * ScreenZoom) - (GetFontWidth(ServerAnnouncement.Message(0), 3) / 2)
            TextX = MsgWidth
            TextY = 32

            If GetTickCount() < ServerAnnouncement.Timer + TimerLimit Then
                RenderTexture(Tex_White, 0, TextY, 0, 0, ScreenWidth, 27, ScreenWidth, 27, ColorRGBA(255, 255, 255, 175), GameWindow)
                DrawFonte(ServerAnnouncement.Message(0), ColorRGBA(0, 0, 0, 255), TextX, TextY + 5, Len(Trim$(ServerAnnouncement.Message(0))), GameWindow, False, 3)
            Else
                ' An expired head message is removed. The timer restarts from now if more remain,
                ' so each message gets a full window, otherwise zero makes the early exit above
                ' apply.
                ServerAnnouncement.Message.RemoveAt(0)
                ServerAnnouncement.Timer = IIf(ServerAnnouncement.Message.Count > 0, GetTickCount(), 0)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        ' The early exit returns before the view is switched, so this restore only runs after
        ' SetGameView(True) was called.
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub CreateServerAnnouncement(ByVal Msg As String)
        If IsNothing(ServerAnnouncement.Message) Then ServerAnnouncement.Message = New List(Of String)
        ServerAnnouncement.Message.Add(Msg)
        ' A running timer is left alone so a new message does not shorten the one already on
        ' screen.
        If ServerAnnouncement.Timer = 0 Then ServerAnnouncement.Timer = GetTickCount()
    End Sub

End Module

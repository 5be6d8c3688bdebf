''' <summary>
''' Handles clicks on the context menu for another player, window 57, running the action of
''' whichever of its seven buttons was released against the player found from
''' RightPlayer_SelectedPlayer. Handle 1 passes the press to the window's shared press handling, and
''' handle 2 with the left button resolves the release. After the button scan the menu is closed,
''' unless the close button took the click or the store action exited because the player is busy.
''' </summary>
Module modUI_RightPlayer
    Public Sub Input_RightPlayer(ByVal myButton As Byte, ByVal handle As Byte)

        Dim buttonhover As Boolean

        Select Case handle
            Case 1
                HandleMouseDownByWindow(57, 50)

            Case 2
                If myButton = 1 Then
                    If Input_CloseButton(UIEnum.RIGHTPLAYER, True) Then Exit Sub
                    'Get The Player Index
                    Dim x As UShort = FindPlayer(RightPlayer_SelectedPlayer)

                    For i As Integer = 1 To 50
                        ' Each slot's result is compared against window 57's button ids; the scan
                        ' stops at the first slot for which buttonhover comes back True.
                        Select Case HandleMouseUpByWindow(57, i, buttonhover)
                            Case GUIWindow(57).button(1)
                                'Info
                                Send_GetPlayerInfo(x, Player(x).Pos)
                            Case GUIWindow(57).button(2)
                                'Store
                                If Choice.Max = 0 Then
                                    If x = MyIndex Then
                                        'Open Drop Store
                                        If IsPlayerBusy(True) Then Exit Sub
                                        If GUIWindow(78).Visible = False Then
                                            UI_PlayerStore.Open(4)
                                            UI_PlayerStore.Update(MyIndex, "", 0, PlayerStoreData)
                                        End If
                                    Else
                                        'Open Other Store
                                        If Not String.IsNullOrEmpty(Player(x).Temp.store.Title) Then
                                            Send_Button(UIEnum.PLAYERSTORE, 4, x, Nothing, 0)
                                        Else
                                            CheckLogMsg(GetText(685), getColor.Red)
                                        End If
                                    End If
                                Else
                                    CheckLogMsg(GetText(685), getColor.Red)
                                End If
                            Case GUIWindow(57).button(3)
                                SendTradeRequest(x)
                            Case GUIWindow(57).button(4)
                                SendPartyRequest(x)
                            Case GUIWindow(57).button(5)
                                'Report
                                Send_ReportPlayer(Player(x).GetName)
                            Case GUIWindow(57).button(6)
                                'Block
                                If IsPlayerBlocked(Player(x).GetName(), False) Then
                                    Send_PlayerCommand("/unblock", 0, Player(x).GetName())
                                Else
                                    Send_PlayerCommand("/block", 0, Player(x).GetName())
                                End If
                            Case GUIWindow(57).button(7)
                                'Friend
                                AddPlayerBuddies(x, Nothing)
                        End Select

                        If buttonhover Then Exit For
                    Next

                    ' Reached after any resolved release, including one that missed every button.
                    CloseUI(UIEnum.RIGHTPLAYER)
                End If
        End Select

    End Sub
End Module

' Sets up the main game window and turns a line typed into the chat box into an action: a store
' title, a chat message, a whisper, a slash command or an emoticon. HandlePressEnter reads the
' pending text from UnicodeText and tests it against the active chat mode in MoveChat. It then
' branches on the first character of the text. Apart from the store-title path, it closes the chat
' box only after a slash command. Small helpers test one direction bit in a block byte, map item
' ids to skull kinds and check that a value lies in 1..MaxValue. All of them work on module-level
' state such as MyIndex, Player, OnChat, MoveChat and PlayerWhisper.
#Region "Imports"
Imports SFML.Graphics
Imports System.Math

#End Region

Partial Module modGameLogic

#Region "isValid..."

    ''' <summary>
    ''' blockvar is read as a bit set with one bit per direction, where bit Dir set means that
    ''' direction is blocked. The result is True only when that bit is set, and a zero byte blocks
    ''' nothing.
    ''' </summary>
    Public Function isDirBlocked(ByRef blockvar As Byte, ByRef Dir As Byte) As Boolean
        isDirBlocked = False
        If blockvar = 0 Then
            isDirBlocked = isDirBlocked
            Exit Function
        End If

        ' Not blockvar has bit Dir set exactly when blockvar lacks it, so a nonzero And means the
        ' direction is open. Example: blockvar = 5 (binary 101) and Dir = 2 give 4; Not 5 clears
        ' bit 2, the And is 0, so the direction is blocked. With Dir = 1 the mask is 2, bit 1 is
        ' set in Not 5, so it is not blocked.
        If ((Not blockvar And CLng(2 ^ Dir)) <> 0) Then
            isDirBlocked = False
        Else
            isDirBlocked = True
        End If

    End Function

#End Region

#Region "Client Input Handling"
    ''' <summary>
    ''' Main game window setup.
    ''' </summary>
    Public Sub LoadGame()

        ' Resets chat state so the game opens with the chat box closed and the minimap shown.
        With frmMainGame
            OnChat = False
            MiniMapOn = True

            ' Both branches keep a fixed single border. Full screen differs only by maximizing the
            ' window, so the form is never made borderless.
            If FullScreen = False Then
                .FormBorderStyle = FormBorderStyle.FixedSingle

            ElseIf FullScreen = True Then
                .FormBorderStyle = FormBorderStyle.FixedSingle
                .WindowState = FormWindowState.Maximized
            End If

            OnChat = False
            chatShowLine = "|"
            ' The game picture box is pinned to the form's top-left corner.
            .picscreen.Left = 0
            .picscreen.Top = 0
        End With

        ' Don't let them load the game again
        loadMainGame = False
    End Sub

    ''' <summary>
    ''' The text comes from the shared UnicodeText rather than a parameter. Each path ends by
    ''' returning early, sending the text, or falling through to the chat-closing step at the
    ''' bottom.
    ''' </summary>
    Public Sub HandlePressEnter()
        Try
            Dim hack_Ms As String() = Nothing
            Dim Amount As Integer
            Dim Msg As String
            Dim newWord As String = UnicodeText

            'Change the store title if = True
            If SetPlayerStoreTitle And modUI_PlayerStore.PlayerStore.Vendor = MyIndex Then
                Player(MyIndex).Temp.store.Title = newWord 'Update with the new name
                SetPlayerStoreTitle = False 'Change to Chat
                CloseChat()
                Exit Sub
            End If

            ' Empty input does nothing and leaves the chat box open.
            If Len(newWord) = 0 Then
                Exit Sub
            End If

            ' The text is wrapped as others will see it, "name: text", at width 300. Amount is
            ' read back after the call, and any value above 1 rejects the message, so it must fit
            ' on a single wrapped line including the name prefix.
            WrapSFMLText(String.Format("{0}: {1}", Player(MyIndex).GetName, newWord), 300, Amount, 13)
            If Amount > 1 Then
                CheckLogMsg(GetText(Lang.Text_ChatLongerMsg), getColor.Red)
                Exit Sub
            End If

            'ChatOptions
            Select Case MoveChat
                Case 1 '//Hardcode then can't talk.
                    ' Mode 1 refuses chat for players below level 10.
                    If Player(MyIndex).GetLevel < 10 Then
                        AddText(GetText(Lang.chat_RequireLevel), getColor.Red, Nothing, , ChatMod.Map)
                        Exit Sub
                    End If
                Case 2 'Text is OFF
                    ' Mode 2 resets the mode to 0 and lets this message through.
                    MoveChat = 0
                Case 3 '//Friends chat
                    ' Friends mode needs at least one of slots 1 to 50 with a name and status
                    ' True. The refusal is raised only when slot 50 is reached without finding
                    ' such a friend.
                    For n = 1 To 50
                        If Not String.IsNullOrEmpty(CPlayer.friends.allFriends(n).name) And CPlayer.friends.allFriends(n).status = True Then
                            Exit For
                        Else
                            If n = 50 Then
                                AddText(GetText(Lang.FriendChatUnkn), getColor.Red, Nothing, , ChatMod.Buddies)
                                Exit Sub
                            End If
                        End If
                    Next
                Case 4 '//Party
                    ' A Leader of 0 means the player has no party.
                    If Party.Leader = 0 Then
                        AddText(GetText(Lang.notInAParty), getColor.Red, Nothing, , ChatMod.Party)
                        Exit Sub
                    End If
                Case 5
                    If InTrade = False Then
                        AddText(GetText(Lang.TextTradeFailText3), getColor.Red, Nothing, , ChatMod.Trade)
                        Exit Sub
                    End If
                Case 6 '//Whispers
                    ' In whisper mode the text itself must start with "!" so that it names a
                    ' target.
                    If Not Left$(newWord, 1) = "!" Then
                        AddText(GetText(Lang.TextPartyTarget), getColor.Red, Nothing, , ChatMod.Whisper)
                        Exit Sub
                    End If
            End Select

            '//HandleChat
            If Left$(newWord, 1) = "/" Then '//Command Chat
                ' Splits on single spaces and only token 1 goes into Msg, so "/block Ann Lee"
                ' sends just "Ann".
                hack_Ms = Split(newWord, Space(1))
                Dim Comand As String = hack_Ms(0)
                If UBound(hack_Ms) > 0 Then
                    Msg = hack_Ms(1)
                End If

                Select Case Comand
                    ' Each editor checks CanOpenStaffEditor with its own number, and nothing is
                    ' printed when access is refused.
                    Case "/editor_language" : If CanOpenStaffEditor(1) Then OpenTranslationEditor()
                    Case "/editor_sound" : If CanOpenStaffEditor(2) Then OpenSoundEditor()
                    Case "/editor_art" : If CanOpenStaffEditor(3) Then OpenArtEditor()
                    Case "/editor_wiki" : If CanOpenStaffEditor(4) Then OpenWikiEditor()
                    Case "/blockhelp"
                        AddText("::Block Commands::", dfColor)
                        AddText("/blocklist - Get your block list", dfColor)
                        AddText("/block [Player] - Add player to your block list", dfColor)
                        AddText("/unblock [Player] - Remove player from your block list", dfColor)

                    Case "/help", "/commands", "/ayuda", "/comandos"
                        ' Every access level other than Player gets the staff list.
                        If GetPlayerAccess(MyIndex) <> AccessLevel.Player Then
                            AddText("::Game Commands::", dfColor)
                            AddText("/find [Player] - Get the map location.", dfColor)
                            AddText("/tp [Player] - Teleport to player location.", dfColor)
                            AddText("/earthquake - Make a earthquake.", dfColor)
                            AddText("/tpto [Map] - esia,seldom,gaia,goldum,taven,moles.", dfColor)
                            AddText("/emo - Kill yourself.", dfColor)
                            AddText("/who - Check the players connected in the past 12 hours.", dfColor)
                            AddText("/online - Check online players.", dfColor)
                        Else
                            AddText("::Game Commands::", dfColor)
                            AddText("/blockhelp - Player Block List.", dfColor)
                            AddText("/reloadtile - Reload the map textures.", dfColor)
                            AddText("/stats - Get your character stats.", dfColor)
                            AddText("/random - Get a random number.", dfColor)
                            AddText("/uptime - Get the server up time.", dfColor)
                            AddText("/epm - Get the Experience for minute.", dfColor)
                            AddText("/showstats - Hide your stat information.", dfColor)
                        End If

                    ' These commands send only the command word, and anything typed after it is
                    ' dropped.
                    Case "/random", "/uptime", "/showstats", "/blocklist", "/skullbonus", "/honor" : Send_PlayerCommand(hack_Ms(0), 0, Nothing)
                    Case "/block", "/unblock" : Send_PlayerCommand(hack_Ms(0), 0, Msg)
                    Case "/leaveparty" : LeaveParty()
                    Case "/createparty", "/kickparty", "/leaderparty" : Send_PlayerCommand(hack_Ms(0), 0, Msg)
                    ' The minor part of the version is always printed as 0.
                    Case "/version" : AddText(String.Format("Version {0}.{1}", GameVersion, 0), New Color())

                    Case "/epm"
                        If Player(MyIndex).GetLevel < MAX_LEVELS Then
                            ExpPerMinuteActive = True
                            ' Stores the current experience as the baseline and sets the timer to
                            ' 60 for a one-minute window.
                            ExpPerMinute = PlayerExperience
                            ExpPerMinuteTimer = 60
                            AddChatBubble(MyIndex, TargetType.Player, "You activate the experience per minute count, wait 1 minute to show the results.", getColor.Brown, Player(MyIndex).GetPosition, 5)
                        Else
                            AddText("You've already reach Max Level!", getColor.Red, , , ChatMod.Map)
                        End If

                    Case "/stats"
                        AddText(".:: Your stats ::.", dfColor)
                        AddText(String.Format("Lv.{0} Exp: {1}/{2} - {3}%", Player(MyIndex).GetLevel, PlayerExperience, TNL, GetPlayerExpPercentage), dfColor)
                        AddText(String.Format("HP: {0}/{1} MP: {2}/{3}", GetPlayerVital(MyIndex, Vitals.HP), GetPlayerMaxVital(MyIndex, Vitals.HP), GetPlayerVital(MyIndex, Vitals.MP), GetPlayerMaxVital(MyIndex, Vitals.MP)), dfColor)
                        AddText(String.Format("Defense: {0} Magic Defense: {1}", GetPlayerDefense(MyIndex, Defense.Phisic), GetPlayerDefense(MyIndex, Defense.Magic)), New Color())
                        AddText(String.Format("STR:{0} END:{1} INT:{2} AGI:{3} SPR:{4}", GetPlayerStat(MyIndex, Stats.strength), GetPlayerStat(MyIndex, Stats.endurance), GetPlayerStat(MyIndex, Stats.intelligence), GetPlayerStat(MyIndex, Stats.agility), GetPlayerStat(MyIndex, Stats.spirit)), dfColor)
                        AddText(String.Format("Critical Chance: {0}% Dodge Chance: {1}%", GetPlayerCriticalChance(MyIndex), GetPlayerDodge(MyIndex)), dfColor)
                        AddText(String.Format("Luminiscence: {0}%", GetPlayerLuminiscence(MyIndex)), dfColor)

                    ' Only raises the flag; the reload itself is not done here, and repeating the
                    ' command while the flag is set changes nothing.
                    Case "/reloadtile" : If ReloadingTiles = False Then ReloadingTiles = True
                    ' In this single-line If, everything after Then runs only for /reloadfont,
                    ' including Exit Select. Only /refresh therefore reaches the admin check and
                    ' the GUI rebuild.
                    Case "/reloadfont", "/refresh" : If Comand = "/reloadfont" Then Init_Fonts() : CreateLogMsg("Fonts reloaded!", dfColor) : Exit Select
                        If NotAdmin() = True Then Exit Select

                        InitialiseGUI(True)
                        AddText("UI Reloaded!", New Color())

                    Case "/info"
                        If GetPlayerAccess(MyIndex) = AccessLevel.Player Then
                            AddText("Not a valid command!", dfColor)
                            Exit Select
                        End If

                        ' The player name must be the second token.
                        If UBound(hack_Ms) < 1 Then
                            AddText("Usage: /info (name)", dfColor)
                            Exit Select
                        Else
                            Send_PlayerInfoRequest(hack_Ms(1))
                        End If
                    Case "/warpmeto"
                        If GetPlayerAccess(MyIndex) < AccessLevel.CharacterModifier Then
                            AddText("Not a valid command!", dfColor)
                            Exit Select
                        End If
                        If UBound(hack_Ms) < 1 Then
                            AddText("Usage: /warpmeto (name)", dfColor)
                            Exit Select
                        End If
                        ' A numeric second token is refused, so only a name is accepted.
                        If IsNumeric(hack_Ms(1)) Then
                            AddText("Usage: /warpmeto (name)", dfColor)
                            Exit Select
                        End If
                        WarpMeTo(hack_Ms(1))
                    Case "/tptome"
                        If GetPlayerAccess(MyIndex) = AccessLevel.Player Then
                            AddText("Not a valid command!", dfColor)
                            Exit Select
                        End If
                        If UBound(hack_Ms) < 1 Then
                            AddText("Usage: /tptome (name)", dfColor)
                            Exit Select
                        End If
                        WarpToMe(hack_Ms(1))
                    Case "/pos", "/loc", "/location"
                        If NotAdmin() = True Then Exit Select
                        ' Prints the map number, map name and tile coordinates in green.
                        AddText(String.Format("#{0} {1} X:{2} Y:{3}", GetPlayer(MyIndex).map, Map.Name, GetPlayer(MyIndex).Pos.X, GetPlayer(MyIndex).Pos.Y), getColor.Green)

                    Case "/saveversion"
                        If NotAdmin() = True Then Exit Select
                        ' A missing second token raises an exception, which the outer Catch
                        ' reports in a message box.
                        Switch_Version(Int(hack_Ms(1)))
                        MsgBox("Saved version " & Int(hack_Ms(1)))

                    Case "/addfriend"
                        ' A friend is added only when a name follows the command.
                        If UBound(hack_Ms) > 0 Then
                            AddPlayerBuddies(0, hack_Ms(1))
                        End If

                    Case Else
                        'Check if is a Emoji and send to play
                        For np = 1 To 255
                            ' The emoticon table is scanned from slot 1, and the first empty
                            ' command ends the search. Entries after a gap are never matched.
                            If String.IsNullOrEmpty(Emoticons(np).Command) Then Exit For
                            If Emoticons(np).Command = hack_Ms(0) Then
                                ' A match plays the emoticon locally and then sends the command.
                                ' Exit Select skips the developer fallback below.
                                ShowEmoji(MyIndex, np)
                                Send_PlayerCommand(hack_Ms(0), 0, Nothing)
                                Exit Select
                            End If
                        Next

                        'Developer command.
                        If (Player(MyIndex).IsDeveloper() Or Player(MyIndex).IsMentor) Then
                            ' Unmatched slash commands from developers or mentors are sent
                            ' unchanged through PlayerMsg, while everyone else gets the error
                            ' text.
                            PlayerMsg(newWord)
                        Else
                            AddText(GetText(Lang.ChatCmd), getColor.Red)
                        End If

                End Select
            ElseIf Left$(newWord, 1) = "!" Then '//Whispers

                hack_Ms = Split(newWord, Space(1))
                If UBound(hack_Ms) > 0 Then
                    Msg = hack_Ms(0)
                    If hack_Ms.Length > 1 Then
                        ' Example: for "!Bob hi there", Msg is "!Bob", the target is "Bob" and the
                        ' text is what follows "!Bob", left-trimmed to "hi there". PlayerWhisper
                        ' becomes "Bob " and the mode switches to whisper before returning.
                        Send_Whisper(Msg.Remove(0, 1), LTrim(newWord.Remove(0, Msg.Length)))
                        newWord = Nothing
                        PlayerWhisper = $"{Msg.Remove(0, 1)} "
                        MoveChat = ChatMod.Whisper
                        Exit Sub
                    End If
                End If

                ' Reached when "!" has no message after it, so the stored target is cleared. The
                ' error appears only if more than a bare "!" was typed.
                PlayerWhisper = ""

                If newWord.Length > 1 Then AddText(GetText(Lang.TextPartyTarget), getColor.Red, Nothing, , MoveChat)

            Else
                If Len(newWord) > 0 Then
                    ' A lone carriage return or line feed is ignored.
                    If newWord = vbCr Or newWord = vbLf Then
                        'Nothing
                    Else
                        PlayerMsg(newWord)
                    End If
                End If

                'Reset
                newWord = Nothing
                ' Plain messages return here, so the chat-closing step below never runs for them.
                Exit Sub
            End If
            newWord = Nothing 'Clear Up
            'Clear Chat
            If OnChat = True And Not IsNothing(hack_Ms) = True Then
                If Left$(hack_Ms(0), 1) = "/" Then CloseChat()
            End If
        Catch ex As Exception
            ' Any exception in the handler is shown in a message box instead of propagating.
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Item 1 maps to Normal and item 150 to Bronze. Any other id returns MySkulls.Count.
    ''' </summary>
    Public Function IsSkull(ByVal itemId As UShort) As MySkulls
        Select Case itemId
            Case 1 : Return MySkulls.Normal
            Case 150 : Return MySkulls.Bronze
            Case Else : Return MySkulls.Count
        End Select
    End Function

    ''' <summary>
    ''' True when Value is outside 1..MaxValue. For MaxValue = 10, a Value of 0 gives True, 10 gives
    ''' False and 11 gives True.
    ''' </summary>
    Public Function NotValid(ByVal Value As Integer, ByVal MaxValue As Integer) As Boolean
        Return Value <= 0 Or Value > MaxValue
    End Function

#End Region

End Module

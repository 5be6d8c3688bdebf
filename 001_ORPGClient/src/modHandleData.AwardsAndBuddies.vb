' Handlers that decode server packets for the client and apply them to shared module state such as
' Player, Awards, PlayerAwards, the friends list, events, UI windows and sounds. Each handler
' copies the raw bytes into a ByteBuffer, reads a leading Long packet id and leaves at once if it
' is not the expected ServerPackets value. Otherwise it reads fields in a fixed order, so reads
' must match the sender's write order exactly; one missing or extra read shifts every later field.
' Packet_Awards fills the award definitions that Packet_PlayerAwards compares progress against,
' and Packet_PlayerBuddies allocates the friend paperdoll arrays that Packet_BuddiesAction later
' writes into. Exceptions are caught per handler and passed to GetExceptionInfo, and some handlers
' also show the result in a message box.
Option Explicit On

Imports System.Threading

Partial Module modHandleData
    ''' <summary>
    ''' The server's effect code 4 is shown as effect 2 with the holy sound; every other code is
    ''' kept as sent with the earth sound. For example, byte 4 gives showEarthQuake = 2 and
    ''' holy_1.wav, while byte 1 stays 1 and plays earth_1.wav.
    ''' </summary>
    Private Sub Packet_Earthquake(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                ' A mismatched id exits before any field is read, so no shared state is changed;
                ' leaving the Using block still disposes the buffer.
                If buffer.ReadLong(True) <> ServerPackets.Earthquake Then Exit Sub
                showEarthQuake = buffer.ReadByte(True)
            End Using
            ' This runs after the buffer is disposed, so only the already-stored showEarthQuake
            ' value is used here.
            If showEarthQuake = 4 Then
                showEarthQuake = 2
                PlaySound("holy_1.wav")
            Else
                PlaySound("earth_1.wav")
            End If
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_EventRank(ByVal data() As Byte)
        Dim i As Byte

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SEventRank Then Exit Sub
                ' Only byte 1 means True; any other byte, including 0 and 2, gives False.
                EventRankingType = IIf(buffer.ReadByte(True) = 1, True, False)
                Events.Name = buffer.ReadStringArray()

                ' Exactly ten ranking rows are always read into slots 1 to 10, each as name, class
                ' byte, UShort level and Long score, so the packet must carry all ten.
                For i = 1 To 10
                    With Events.Players(i)
                        .name = buffer.ReadString(True)
                        .classes = buffer.ReadByte(True)
                        .level = buffer.ReadUShort(True)
                        .score = buffer.ReadLong(True)
                    End With

                Next
            End Using

            ' The window is built only after Events has been refilled, so it shows the new ranking
            ' rather than the previous one.
            initUI(UIEnum.EVENTS, -1)
            GUIAction(UIEnum.EVENTS, False, False)
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_TravelInfo(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.STravelInfo Then Exit Sub
                TravelActive = buffer.ReadBoolean(True)
            End Using
            ' The bell plays only when travel becomes inactive; turning travel on is silent.
            If Not TravelActive Then
                PlaySound("hawk_bell.wav")
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub


    Sub Packet_LoginBackOK(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SLOGINBACKOK Then Exit Sub
            End Using

            ' The menu switch happens only after the id check passes and the buffer is closed.
            Call BackToMenu()
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' The packet carries the award id, the account's total achievement points, then that award's
    ''' level, count and date string, and finally a flag saying whether to announce it.
    ''' </summary>
    Private Sub Packet_PlayerAwards(ByVal data() As Byte)
        Try
            Dim award As UShort
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerUpdateAchievement Then Exit Sub
                award = buffer.ReadUShort(True)
                Player(MyIndex).achievement.points = buffer.ReadUShort(True)
                PlayerAwards(award).Level = buffer.ReadUShort(True)
                PlayerAwards(award).Count = buffer.ReadInteger(True)
                PlayerAwards(award).GetDate = buffer.ReadString(True)
                If buffer.ReadBoolean(True) Then
                    ' The award counts as fully completed when the player is at the last defined
                    ' level and the count exactly equals that level's Required value. For example,
                    ' with LevelCount 3 and level 3 Required 100, Level 3 with Count 100 triggers
                    ' the notice, but Count 99 or Level 2 does not.
                    If PlayerAwards(award).Level = Awards(award).LevelCount AndAlso PlayerAwards(award).Count = Awards(award).Level(Awards(award).LevelCount).Required Then
                        PlayerMaxAwards += 1
                        ' The notice uses the icon of the player's current level, which here is
                        ' the final level.
                        CreateRightLog(GetAwardName(award), GetText(186, Nothing), 0, Awards(award).Level(PlayerAwards(award).Level).Icon)
                        signalAchievement = True
                    End If
                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_Awards(ByVal data() As Byte)
        Try
            Dim i, x, y As Integer
            Dim award As UShort
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                ' Both branches below use the same per-award layout (three strings, Blocked, Type,
                ' LevelCount, then LevelCount level records), so a layout change must be made in
                ' both.
                If buffer.ReadLong(True) <> ServerPackets.SAwards Then Exit Sub
                award = buffer.ReadUShort(True)
                ' Award id 0 means the whole table of 255 awards follows in order; any other id
                ' updates only that one entry.
                If award = 0 Then
                    For i = 1 To 255
                        With Awards(i)
                            .Name = buffer.ReadString(True)
                            .ESName = buffer.ReadString(True)
                            .Desc = buffer.ReadString(True)
                            .Blocked = buffer.ReadBoolean(True)
                            .Type = buffer.ReadByte(True)
                            .LevelCount = buffer.ReadByte(True)
                            ' Levels are 1-based, and a LevelCount of 0 reads no level records, so
                            ' the next award's name follows immediately.
                            For y = 1 To Awards(i).LevelCount
                                .Level(y).Icon = buffer.ReadUShort(True)
                                .Level(y).Required = buffer.ReadInteger(True)
                                .Level(y).AP = buffer.ReadByte(True)
                                .Level(y).Calaveras = buffer.ReadInteger(True)
                            Next
                        End With
                    Next
                Else
                    Awards(award).Name = buffer.ReadString(True)
                    Awards(award).ESName = buffer.ReadString(True)
                    Awards(award).Desc = buffer.ReadString(True)
                    Awards(award).Blocked = buffer.ReadBoolean(True)
                    Awards(award).Type = buffer.ReadByte(True) 'tipo
                    Awards(award).LevelCount = buffer.ReadByte(True) 'cantidad de niveles
                    ' Each level record is UShort icon, Integer required count, Byte AP and
                    ' Integer Calaveras, in that order.
                    For x = 1 To Awards(award).LevelCount
                        Awards(award).Level(x).Icon = buffer.ReadUShort(True)
                        Awards(award).Level(x).Required = buffer.ReadInteger(True)
                        Awards(award).Level(x).AP = buffer.ReadByte(True)
                        Awards(award).Level(x).Calaveras = buffer.ReadInteger(True)
                    Next
                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_CharacterConfirm(ByVal data() As Byte)
        Try
            ' These two values are reset before the id check, so they are reset even when the id
            ' does not match.
            AtenuarType = 1
            MontoAtenuar = 0

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SCharacterConfirm Then Exit Sub
            End Using

            ' The daily check state is cleared only after the id has been confirmed.
            lastDailyCheckAccount = ""
            forceOpenDailyCheck = False

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_OpenUI(ByVal data() As Byte)
        Try
            Dim UI As Integer
            Dim index As Integer
            Dim value As String
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SOpenUI Then Exit Sub
                ' UI, index and value are always read, but what index and value mean depends on
                ' which UI case is chosen below.
                UI = buffer.ReadUShort(True)
                index = buffer.ReadInteger(True)
                value = buffer.ReadString(True)
            End Using

            Select Case CType(UI, UIEnum)
                Case UIEnum.STECH
                    initUI(UIEnum.STECH, -1)
                    GUIAction(UIEnum.STECH, False, False)
                Case UIEnum.CALENDAR
                    GUIAction(UIEnum.CALENDAR, False, False)
                Case UIEnum.FORGE
                    ' Only forge ids 1 to 350 are accepted; 0 or anything larger leaves the window
                    ' closed and InForge unchanged.
                    If index = 0 Or index > 350 Then Exit Sub
                    GUIAction(UIEnum.FORGE, False, False)
                    InForge = index
                Case UIEnum.GUI_TOPO
                    GUIAction(UIEnum.GUI_TOPO, False, False)
                Case UIEnum.TRADE
                    ' For trade, index is the other player's index; the trade texture is reloaded
                    ' and previous trade, currency dialog and dialogue text are cleared before the
                    ' window opens and InTrade is set.
                    Tex_UI(220).Default = True
                    loadUITexture(220)
                    ClearTrade()
                    UI_Currency.Close()
                    Tradername = Player(index).GetName
                    MoveChat = 5
                    GUIAction(UIEnum.TRADE, False, False)
                    InTrade = True
                    UnicodeText = Nothing
                    sDialogue = Nothing
                Case UIEnum.MASTERSKILL
                    ' The window is opened only if it is hidden, but MasterSkill is updated either
                    ' way, so a repeat packet just changes the selection.
                    If Not GUIWindow(UIEnum.MASTERSKILL).Visible Then
                        GUIAction(UIEnum.MASTERSKILL, False, False)
                    End If
                    MasterSkill = index
                Case UIEnum.RANK
                    If Not GUIWindow(UIEnum.RANK).Visible Then
                        GUIAction(UIEnum.RANK, False, False)
                    End If
                Case UIEnum.BACKGROUND
                    If Not GUIWindow(UIEnum.BACKGROUND).Visible Then
                        GUIAction(UIEnum.BACKGROUND, False, False)
                    End If
                    BackgroundBox = index
                Case UIEnum.BESTIARY
                    ' On non-Steam clients this case does nothing; otherwise the card lookup runs
                    ' on its own thread with CashShopPopUpCard, index and value passed as one
                    ' tuple.
                    If Not IsSteam Then Exit Sub
                    Dim cardThread As New Thread(AddressOf GetGameCard)
                    StartThread(cardThread, New Tuple(Of Byte, Integer, String)(CashShopPopUpCard, index, value))
                Case UIEnum.URL
                    PromotionURL = value
                    ' PromotionURL is overwritten even when empty, but an empty or null value
                    ' keeps the window closed.
                    If Not String.IsNullOrEmpty(PromotionURL) Then
                        GUIAction(UIEnum.URL, False, False)
                    End If
                Case UIEnum.DUNGEON
                    initUI(UIEnum.DUNGEON, -1)
                    If Not GUIWindow(UIEnum.DUNGEON).Visible Then
                        GUIAction(UIEnum.DUNGEON, False, False)
                    End If
                Case UIEnum.STRENGTHGAME
                    interfaceStrengthGameInstance = New StrengthGame
                    interfaceStrengthGameInstance.Start()
                Case UIEnum.SPINNERWHEEL
                    interfaceSpinnerWheelInstance = New SpinnerWheel
                    ' value must be numeric text from 0 to 255 for CByte; anything else throws and
                    ' is caught below without the wheel starting.
                    interfaceSpinnerWheelInstance.Start(CByte(value))
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    Private Sub Packet_LogOutOK(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SLOGOUTOK Then Exit Sub
            End Using
            ' Logout runs only after the id check passes.
            PlayerLogOut()
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_PlayerScore(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerScore Then Exit Sub
                ' The score is stored and nothing is redrawn here.
                MySoccerScore = buffer.ReadInteger(True)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_PartyQuestInfo(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPartyQuestInfo Then Exit Sub
                ' Only the party quest time is replaced; other PartyQuest fields keep their
                ' values.
                Party.PartyQuest.time = buffer.ReadInteger(True)
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_DemoUpdateQuest(ByVal data() As Byte)
        Try

            Dim QuestTask As Integer
            Dim showQuest As Boolean
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SDemoUpdateQuest Then Exit Sub
                DemoQuest.QuestTask = buffer.ReadInteger(True)
                DemoQuest.ItemCount = buffer.ReadInteger(True)
                DemoQuest.NpcCount = buffer.ReadInteger(True)
                ' The fourth integer goes to the local QuestTask, not to DemoQuest.QuestTask, and
                ' is passed to ShowDemoQuest together with the show flag.
                QuestTask = buffer.ReadInteger(True)
                DemoQuest.stageState = buffer.ReadBoolean(True)
                showQuest = buffer.ReadBoolean(True)
            End Using
            ShowDemoQuest(QuestTask, showQuest)
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_CashInvUpdate(ByVal data() As Byte)
        Try
            Dim value As Vector2
            Dim index As UShort
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SCashInvUpdate Then Exit Sub
                index = buffer.ReadUShort(True)
                ' The slot, item UShort and Long amount are read in full before validation; CInt
                ' throws if the Long does not fit an Integer, which the Catch absorbs.
                value = New Vector2(buffer.ReadUShort(True), CInt(buffer.ReadLong(True)))
            End Using

            ' Only slots 1 to 400 are applied; 0 or larger values are dropped after being read.
            If index = 0 Or index > 400 Then Exit Sub

            SetPlayerCashInvItem(index, value.x, value.y)


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The packet carries the target player's index, seven favourite award ids with descriptions, a
    ''' success flag, and, only in debug view, an extra block of six profession records and 49
    ''' inventory pairs.
    ''' </summary>
    Private Sub Packet_PlayerInfo(ByVal data() As Byte)
        Dim i, index As UShort
        Dim success As Boolean
        Dim awards(6) As Integer
        Dim desc(6) As String
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerInfoGet Then Exit Sub
                index = buffer.ReadUShort(True)
                If MyIndex = index Then
                    ' When the packet is about the local player, the favourite flags are reset to
                    ' 256 empty entries and then refilled from the nonzero ids below.
                    ReDim PlayerFavAwards(255)
                End If
                For i = 0 To 6
                    awards(i) = buffer.ReadUShort(True)
                    desc(i) = buffer.ReadString(True)
                    If awards(i) > 0 AndAlso MyIndex = index Then
                        PlayerFavAwards(awards(i)) = True
                    End If
                Next
                success = buffer.ReadBoolean(True)
                ' ClearPlayerInfo runs before the debug decision, so the decision sees freshly
                ' cleared settings.
                ClearPlayerInfo()
                ' A developer viewing someone else, or a mentor viewing a non-mentor, gets debug
                ' view; other users get False. A developer viewing themself, or a mentor viewing
                ' another mentor, keeps whatever value ClearPlayerInfo left.
                If Player(MyIndex).IsDeveloper Then
                    If MyIndex <> index Then
                        PlayerInfo.settings.debug = True
                    End If
                ElseIf Player(MyIndex).IsMentor Then
                    If Not Player(index).IsMentor Then
                        PlayerInfo.settings.debug = True
                    End If
                Else
                    PlayerInfo.settings.debug = False
                End If
                ' The extra block is read only when debug is set, so this role decision has to
                ' match whether the sender included the block.
                If PlayerInfo.settings.debug Then
                    For i = 0 To 5
                        PlayerInfoExtra.profession(i).level = buffer.ReadByte(True)
                        PlayerInfoExtra.profession(i).points = buffer.ReadByte(True)
                        PlayerInfoExtra.profession(i).exp = buffer.ReadInteger(True)
                        PlayerInfoExtra.profession(i).times = buffer.ReadLong(True)
                        PlayerInfoExtra.profession(i).earned = buffer.ReadUInteger(True)
                    Next
                    For i = 1 To 49
                        PlayerInfoExtra.inv(i).num = buffer.ReadUShort(True)
                        PlayerInfoExtra.inv(i).value = buffer.ReadUShort(True)
                    Next
                End If
            End Using

            ' The window opens only if the player is online, GetPlayerInfo reports success and the
            ' window is hidden; texture 178 is loaded before the window is shown.
            If IsPlaying(index) Then
                If CBool(GetPlayerInfo(index, awards, desc, success)) Then
                    If Not GUIWindow(UIEnum.PLAYERINFO).Visible Then
                        Tex_UI(178).Default = True
                        loadUITexture(178)
                        GUIAction(UIEnum.PLAYERINFO, False, False)
                    End If
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_PlayerHonor(ByVal data() As Byte)
        Dim index As UShort
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerHonor Then Exit Sub
                index = buffer.ReadUShort(True)
                ' The honor value and date are stored on the player record first and then mirrored
                ' into PlayerInfo.
                Player(index).honor = buffer.ReadUShort(True)
                Player(index).honorDate = buffer.ReadDate(True)
            End Using
            ' The open info panel is refreshed only when it is showing the same player.
            If PlayerInfo.Index = index Then
                PlayerInfo.Honor = Player(index).honor
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_PlayerBuddies(ByVal data() As Byte)
        Try
            Dim i As Byte
            Dim p As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerBuddies Then Exit Sub
                ' Fifty-one slots, 0 to 50, are read, each holding a friend entry followed by a
                ' block-list name at the same index.
                For i = 0 To 50
                    With CPlayer.friends.allFriends(i)
                        .name = buffer.ReadString(True)
                        ' An empty name means no further friend fields follow for that slot, so
                        ' its other fields keep their earlier values. This record order, with date
                        ' before class, differs from Packet_BuddiesAction.
                        If Not String.IsNullOrEmpty(.name) Then
                            .date = buffer.ReadString(True)
                            .class = buffer.ReadByte(True)
                            .sex = buffer.ReadByte(True)
                            .sprite = buffer.ReadUShort(True)
                            .hair = buffer.ReadUShort(True)
                            .hairColor = buffer.ReadString(True).ConvStringToRGBA
                            .status = buffer.ReadBoolean(True)
                            ' The paperdoll array is reallocated with Count + 1 entries, but only
                            ' indices 1 to Count - 1 are read; index 0 and the last index stay
                            ' default.
                            ReDim .paperdoll(0 To CharacterEnum.aPaperdoll_Count)
                            For p = 1 To CharacterEnum.aPaperdoll_Count - 1
                                .paperdoll(p).sprite = buffer.ReadUShort(True)
                                .paperdoll(p).color = buffer.ReadString(True).ConvStringToRGBA()
                            Next
                        End If

                        ' The block-list entry is read for every slot, whether or not a friend
                        ' name was present.
                        PlayerBlocklist(i) = buffer.ReadString(True)

                    End With
                Next
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_BuddiesAction(ByVal data() As Byte)
        Dim action As Byte
        Dim index As Byte
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SPlayerBuddiesAction Then Exit Sub
                ' The action code comes first and the slot index second, and both are read before
                ' the Select decides the rest of the layout.
                CheckPacket(buffer, action, False)
                CheckPacket(buffer, index, False)
                Select Case action
                    ' Actions 1 and 3 fill the slot, with date after hairColor unlike the full
                    ' list packet; any other action just clears the slot and reads nothing more.
                    Case 1, 3
                        With CPlayer.friends.allFriends(index)
                            .name = buffer.ReadString(True)
                            .class = buffer.ReadByte(True)
                            .sex = buffer.ReadByte(True)
                            .sprite = buffer.ReadUShort(True)
                            .hair = buffer.ReadUShort(True)
                            .hairColor = buffer.ReadString(True).ConvStringToRGBA
                            .date = buffer.ReadString(True)
                            .status = buffer.ReadBoolean(True)
                            ' This writes into the slot's existing paperdoll array without
                            ' reallocating it.
                            For i As Integer = 1 To CharacterEnum.aPaperdoll_Count - 1
                                .paperdoll(i).sprite = buffer.ReadUShort(True)
                                .paperdoll(i).color = buffer.ReadString(True).ConvStringToRGBA()
                            Next
                            ' Action 3 also posts an online notice, but only when the friend's
                            ' status is True.
                            If action = 3 Then
                                If .status Then
                                    CreateRightLog(GetText(162, {.name}), _
                                                   GetText(255, Nothing),
                                                   RightChatEnum.Player, .class)
                                End If
                            End If
                        End With
                    Case Else : CPlayer.friends.allFriends(index).Clear()
                End Select
            End Using
            ' Actions 1 and 2 signal the buddies window, action 3 does not, and the selection is
            ' reset for every action.
            If action < 3 Then
                UI_Buddies.Signal = True
            End If

            BuddiesSelected = 0
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub


    Private Sub Packet_DrillBreak(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.STopoBreak Then Exit Sub
            End Using
            ' Drilling is allowed again once this packet's id is confirmed.
            canDrill = True
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_CouponStatus(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SCouponStatus Then Exit Sub
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_ArenaBonus(ByVal data() As Byte)
        Try
            Dim success As Boolean = True
            Dim period As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.arenaBonus Then Exit Sub
                success = buffer.ReadBoolean(True)
                period = buffer.ReadByte(True)
            End Using


        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_NpcBuffInfo(ByVal data() As Byte)
        Try
            Dim j As Integer
            Dim i As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.NpcBuffInfo Then Exit Sub
                ' The first byte is the map NPC slot and the second is the buff passed to Clear on
                ' that NPC's buffs.
                j = buffer.ReadByte(True)
                i = buffer.ReadByte(True)
            End Using
            MapNpc(j).buffs.Clear(i)
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_Announcer(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.Announcer Then Exit Sub

            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

End Module

' Decodes incoming server packets for the game client: the bulk game-data load, the player high
' index, targeting, the character list, magic shields, quests, time of day, solar values,
' invitations, party state and boss announcements. Each handler copies the raw bytes into a
' ByteBuffer and reads the leading id with ReadLong. If the id does not match the expected
' ServerPackets value, the handler returns. Otherwise it reads fields in a fixed order that must
' mirror the sender's write order. Results go into shared module state such as Player,
' PlayerQuest, Party and ServerOption, and several handlers then set LoadingStrings to report load
' progress.
Imports ORPGClient.modEnumerations
Imports ORPGClient.modTypes
Imports SFML.System
Imports SFML.Graphics

Partial Module modHandleData

#Region "Incoming Packets"
    ''' <summary>
    ''' Handles the one large startup packet. Everything after the id is decompressed into a second
    ''' buffer. Most blocks then follow one pattern: a UShort count, then for each entry a UShort
    ''' slot number, and the matching *Data reader consumes that entry's fields. The block order
    ''' must match the sender exactly, because any reader that consumes too few or too many bytes
    ''' shifts every later field.
    ''' </summary>
    Private Sub Packet_GameData(ByVal data() As Byte)
        Dim i As Integer
        Dim x As Integer
        Dim r As Integer
        Dim z As Integer

        Try
            Using bf As New ByteBuffer
                bf.WriteBytes(data)
                If Not bf.ReadLong = ServerPackets.SGameData Then Exit Sub

                ' Takes the payload after the id (Count minus 8 bytes) so that only the compressed
                ' body reaches Decompress.
                data = bf.ReadBytes(bf.Count - 8, True)
                data = modDataBase.Decompress(data)
            End Using
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ServerOption.Demo = buffer.ReadBoolean

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    PuzzleData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    AnimationData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    NpcData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    ShopData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    SpellData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    ResourceData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    MoralData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    ProjectileData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    CardData(buffer, r)
                Next

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    CraftingData(buffer, r)
                Next

                ' The counter is reset before the quest block, so a repeated GameData packet
                ' recounts from zero rather than adding to the old total.
                modQuests.AvailableQuestCount = 0
                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    QuestData(buffer, r)
                    ' Counts only quests whose Status is set. For example, 5 quests where 3 have
                    ' Status set leave AvailableQuestCount at 3.
                    If Quest(r).Status Then AvailableQuestCount += 1
                Next

                ' The marker byte is consumed in every case, but the condition count and entries
                ' are present only when it equals 4. Any other value skips straight to the
                ' emoticon count.
                If buffer.ReadByte = 4 Then
                    x = buffer.ReadUShort
                    For i = 1 To x
                        r = buffer.ReadUShort
                        ConditionData(buffer, r)
                    Next
                End If

                x = buffer.ReadUShort
                For i = 1 To x
                    r = buffer.ReadUShort
                    EmoticonData(buffer, r)
                Next

                ' The loop runs from 0 to x inclusive, so it reads x+1 pins. A count of 3 fills
                ' Pins(0) through Pins(3).
                x = buffer.ReadUShort
                For i = 0 To x
                    Pins(i).Item = buffer.ReadUShort
                    Pins(i).Desc = buffer.ReadString
                Next

                ProfessionData(buffer)

                NewspaperData(buffer)

                ServerOption.EventItem = buffer.ReadUShort

                For i = 0 To 1
                    Newspaper.WorldBoss(i) = buffer.ReadDate()
                Next

                ' GetEnumMax returns the highest MyServerMod value, and the inclusive loop reads
                ' one Value/Timer pair for every mode from 0 up to it.
                x = GetEnumMax(Of MyServerMod)()
                For i = 0 To x
                    ServerOption.Mode(i).Value = buffer.ReadDouble
                    ' The server sends minutes remaining. These are turned into an absolute tick
                    ' deadline: 5 becomes GetTickCount() + 300000 ms.
                    ServerOption.Mode(i).Timer = GetTickCount() + (buffer.ReadInteger * 60 * 1000)
                Next

                ServerGlobalVar = buffer.ReadInteger
                dailyCheckDate = buffer.ReadDate

                ' The bless details follow only when the active flag is true. If it is false, the
                ' next field read is the speed formula.
                WorldBless.active = buffer.ReadBoolean()
                If WorldBless.active Then
                    WorldBless.type = buffer.ReadByte()
                    WorldBless.owner = buffer.ReadString()
                    WorldBless.classes = buffer.ReadByte
                    WorldBless.sprite = buffer.ReadUShort
                    WorldBless.hair = buffer.ReadUShort
                    WorldBless.hairtint = ConvStringToRGBA(buffer.ReadString)
                    ' ReDim to 16 gives 17 slots, 0 through 16, matching the 17 sprite/colour
                    ' pairs read below.
                    ReDim WorldBless.paperdoll(16)
                    For i = 0 To 16
                        WorldBless.paperdoll(i).sprite = buffer.ReadUShort
                        WorldBless.paperdoll(i).color = ConvStringToRGBA(buffer.ReadString)
                    Next
                    WorldBless.time = buffer.ReadInteger
                    WorldBless.value = buffer.ReadDouble
                End If

                Formula.Speed.Normal = buffer.ReadDouble
                Formula.Speed.Buff = buffer.ReadDouble
                Formula.Speed.Mount = buffer.ReadDouble

                ' The two trailing bytes are kept so the selection rule below can run after the
                ' buffer is disposed.
                z = buffer.ReadByte
                Selected = buffer.ReadByte
            End Using

            ' Adjusts Selected by mode z. With mode 3, a selection of 0 becomes 1. With mode 4 in
            ' demo, it is forced to 1. Any other mode keeps the value as sent.
            Select Case z
                Case 3
                    If Selected = 0 Then Selected += 1
                Case 4
                    If ServerOption.Demo Then Selected = 1
            End Select

            LoadingStrings = "load gameData"

        Catch ex As Exception
            Call GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the highest player index in use. A mismatched id returns before LoadingStrings is
    ''' set, but an exception is shown in a message box and LoadingStrings is still updated
    ''' afterwards.
    ''' </summary>
    Private Sub Packet_HighIndex(ByVal data() As Byte)

        Try
            Dim buffer As ByteBuffer
            Using bf As New ByteBuffer
                bf.WriteBytes(data)
                buffer = bf
                If Not buffer.ReadLong = ServerPackets.SHighIndex Then Exit Sub

                Player_HighIndex = buffer.ReadUShort
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try

        LoadingStrings = "load player-Index"
    End Sub

    ''' <summary>
    ''' Sets the local target from a slot number and a TargetType byte. A Clear type zeroes both
    ''' values. A player slot must pass NotValid against MAX_PLAYERS. An NPC slot must pass NotValid
    ''' against MapNpc_HighIndex and must hold a non-zero NPC number. If any check fails, the
    ''' handler returns and the previous target is kept.
    ''' </summary>
    Private Sub Packet_Target(ByVal data() As Byte)

        Try
            Dim tNum As UShort
            Dim x As Byte
            Dim npcNum As UShort

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If Not buffer.ReadLong = ServerPackets.STarget Then Exit Sub

                tNum = buffer.ReadUShort
                x = buffer.ReadByte
            End Using

            If x = TargetType.Clear Then
                tNum = 0
                x = 0
            ElseIf x = TargetType.Player Then
                ' it's a player
                If NotValid(tNum, MAX_PLAYERS) Then Exit Sub
            ElseIf x = TargetType.Npc Then
                ' it's a npc
                If NotValid(tNum, MapNpc_HighIndex) Then Exit Sub

                npcNum = MapNpc(tNum).Num

                If npcNum > 0 Then
                    ' Targeting a real NPC ends tutorial step 1. This happens before the target is
                    ' stored.
                    If tutorialIndex = 1 Then
                        Call ClearTutorial()
                    End If
                Else
                    Exit Sub
                End If
            End If

            MyTarget = tNum
            MyTargetType = x
        Catch ex As Exception
            Call modGameLogic.GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the three character-select slots. Each slot starts with a flag byte. A zero flag
    ''' clears that slot, and a non-zero flag is followed by the full appearance record. MenuGUIs is
    ''' set to GetCharacters before parsing. After the Try it switches to SelChar, which also
    ''' happens after an exception, but not when the id check returns early.
    ''' </summary>
    Private Sub Packet_CharData(ByVal data() As Byte)
        Dim tmp As Byte

        MenuGUIs = RenderState.GetCharacters
        AtenuarType = 1
        MontoAtenuar = 0

        Try

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If Not buffer.ReadLong() = ServerPackets.SCharData Then Exit Sub

                For i As Integer = 1 To 3
                    tmp = buffer.ReadByte()

                    If tmp > 0 Then
                        CharData(i).Name = buffer.ReadString(True)
                        CharData(i).Level = buffer.ReadUShort(True)
                        CharData(i).Classes = buffer.ReadByte(True)
                        CharData(i).Sex = buffer.ReadByte(True)
                        CharData(i).Sprite = buffer.ReadUShort(True)
                        CharData(i).Hair = buffer.ReadUShort(True)
                        CharData(i).HairTint = ConvStringToRGBA(buffer.ReadString(True))

                        ' Sixteen equipment slots are read, and the paperdoll texture for each
                        ' non-zero item is loaded now so the selection screen can draw it.
                        For z As Integer = 1 To 16
                            CharData(i).Equip(z) = buffer.ReadUShort(True)

                            If CharData(i).Equip(z) > 0 Then
                                loadPaperdollTexture(CharData(i).Equip(z))
                            End If
                        Next

                        ' Each of the 12 cash-equipment slots comes as an item number paired with
                        ' its own invisibility flag.
                        For z As Integer = 1 To 12
                            CharData(i).CashEquip(z) = buffer.ReadUShort(True)
                            CharData(i).Invisible(z) = buffer.ReadBoolean(True)
                        Next

                        CharData(i).notHair = buffer.ReadBoolean(True)
                    Else
                        ClearChar(i)
                    End If
                Next

            End Using

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

        ' Only runs after the Try block, so the selection screen opens with the first character
        ' chosen and the notice text cleared even if parsing failed partway.
        MenuGUIs = RenderState.SelChar
        GameNotify.Text = ""
        SelectedChar = 1

        LoadFrames()
        initHairs()

        fadeOut = True
    End Sub

    ''' <summary>
    ''' Updates a player's magic shield. The shield HP is written straight from the packet. The
    ''' status flag is copied as-is for other players. For the local player, only a switch from
    ''' active to inactive is applied here.
    ''' </summary>
    Private Sub Packet_Defensa(ByVal data() As Byte)
        Try
            Dim index As Integer
            Dim estado As Boolean

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If Not buffer.ReadLong = ServerPackets.SDefensa Then Exit Sub

                index = buffer.ReadUShort
                Player(index).MagicShield.HP = buffer.ReadUShort
                estado = buffer.ReadBoolean
            End Using

            If Not index = MyIndex Then
                Player(index).MagicShield.status = estado
            Else
                ' Runs only when the local shield was active and the packet turns it off. The
                ' looping shield sound is stopped and released, and both the local
                ' PlayerMagicShield and the player record are marked inactive.
                If Not estado And Player(index).MagicShield.status Then

                    If shieldSound > 0 Then
                        If Not Sound(shieldSound) Is Nothing Then
                            Sound(shieldSound).Loop = False
                            Sound(shieldSound).Stop()
                            Sound(shieldSound) = Nothing
                            shieldSound = 0
                        End If
                    End If

                    PlayerMagicShield.status = False
                    Player(index).MagicShield.status = False
                End If
            End If

            ' Zero HP plays the ShieldBreak animation on that player index, whether the shield
            ' belongs to the local player or another one.
            If Player(index).MagicShield.HP = 0 Then
                Call PlayAnimation(Animations.ShieldBreak, 0, New Vector2(0, 0), Nothing, 1, index, 0)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

        LoadingStrings = "load player-Defensa"
    End Sub

    ''' <summary>
    ''' Refreshes one quest definition. Unlike the GameData block, the quest number is read as an
    ''' Integer here before QuestData consumes the rest.
    ''' </summary>
    Private Sub Packet_UpdateQuest(ByVal data() As Byte)
        Try
            Dim id As Integer

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If Not buffer.ReadLong = ServerPackets.SUpdateQuest Then Exit Sub

                id = buffer.ReadInteger
                QuestData(buffer, id)
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the local player's quest list. The packet carries an NPC index, a slot number q and
    ''' the total quest count. When q is 0, the whole list is rebuilt. Otherwise only slot q
    ''' changes, and the handler compares its old and new state to choose a log message.
    ''' UpdateAvailableQuests runs at the end for every packet that passes the id check.
    ''' </summary>
    Private Sub Packet_PlayerQuest(ByVal data() As Byte)
        Try
            Dim npcIndex As Integer, q As Integer
            Dim sameTask As Integer
            Dim questComplete As Boolean
            Dim questNum As Integer
            Dim previus As Boolean
            Dim accepted As Boolean

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If Not buffer.ReadLong = ServerPackets.SPlayerQuest Then Exit Sub

                npcIndex = buffer.ReadUShort
                q = buffer.ReadUShort
                Player(MyIndex).AmountOfQuests = buffer.ReadUShort

                With Player(MyIndex)
                    If Player(MyIndex).AmountOfQuests > 0 Then

                        If q = 0 Then
                            ' All 255 slots are zeroed before the list is refilled. This stops
                            ' leftover entries staying past the new count, and it makes each
                            ' TaskCount below start at 0.
                            For i As Integer = 1 To 255
                                PlayerQuest(i).QuestNum = 0
                                PlayerQuest(i).Status = 0
                                PlayerQuest(i).ActualTask = 0
                                PlayerQuest(i).CurrentCount = 0
                                PlayerQuest(i).TaskCount = 0
                            Next

                            For i As Integer = 1 To Player(MyIndex).AmountOfQuests
                                PlayerQuest(i).QuestNum = buffer.ReadUShort
                                PlayerQuest(i).Status = buffer.ReadByte
                                PlayerQuest(i).ActualTask = buffer.ReadByte
                                PlayerQuest(i).CurrentCount = buffer.ReadInteger

                                ' TaskCount is the number of the quest's 10 task slots whose order
                                ' is above 0. For example, tasks 1 to 3 set and the rest 0 give 3.
                                For n As Integer = 1 To 10
                                    If Quest(PlayerQuest(i).QuestNum).Task(n).order > 0 Then
                                        PlayerQuest(i).TaskCount += 1
                                    End If
                                Next
                            Next
                        Else
                            accepted = buffer.ReadBoolean
                            ' A true accepted flag resets the slot to its default value, and no
                            ' further fields are read for it.
                            If accepted Then
                                PlayerQuest(q) = Nothing
                            Else
                                With PlayerQuest(q)
                                    ' The old state is captured before the new fields overwrite
                                    ' it. questComplete is set when the slot was empty (QuestNum
                                    ' 0), previus when it was Started, and sameTask holds the old
                                    ' task index.
                                    If .QuestNum = 0 Then questComplete = True
                                    If .Status = QuestStatus.Started Then previus = True

                                    sameTask = .ActualTask

                                    .QuestNum = buffer.ReadUShort
                                    .Status = buffer.ReadByte
                                    .ActualTask = buffer.ReadByte
                                    questNum = .CurrentCount
                                    .CurrentCount = buffer.ReadInteger

                                    ' The string field is present only for quests with Promotion
                                    ' above 0. A non-empty value opens the URL UI.
                                    If Quest(.QuestNum).Promotion > 0 Then
                                        PromotionURL = buffer.ReadString
                                        If Not PromotionURL = "" Then Call GUIAction(UIEnum.URL, False)
                                    End If
                                End With

                                ' The count is reset before it is recomputed, so repeated updates
                                ' to the same slot do not accumulate.
                                PlayerQuest(q).TaskCount = 0
                                For n As Integer = 1 To 10
                                    If Quest(PlayerQuest(q).QuestNum).Task(n).order > 0 Then
                                        PlayerQuest(q).TaskCount += 1
                                    End If
                                Next

                                ' Log priority works like this. A slot that was empty logs text
                                ' 180. A Started quest that is now Completed logs 181. Otherwise a
                                ' higher task index logs 182: old task 2 and new task 3 give 182.
                                ' In every case the owning NPC's Int(1) is passed as the last
                                ' argument.
                                If questComplete Then
                                    Call CreateRightLog(GetQuestName(PlayerQuest(q).QuestNum), GetText(180), 3, Npc(Quest(PlayerQuest(q).QuestNum).Owner).Int(1))
                                    UI_QuestBook.Signal = True
                                Else
                                    If previus And PlayerQuest(q).Status = QuestStatus.Completed Then
                                        Call CreateRightLog(GetQuestName(PlayerQuest(q).QuestNum), GetText(181), 2, Npc(Quest(PlayerQuest(q).QuestNum).Owner).Int(1))
                                        UI_QuestBook.Signal = True
                                    ElseIf sameTask < PlayerQuest(q).ActualTask Then
                                        Call CreateRightLog(GetQuestName(PlayerQuest(q).QuestNum), GetText(182), 4, Npc(Quest(PlayerQuest(q).QuestNum).Owner).Int(1))
                                        UI_QuestBook.Signal = True
                                    End If
                                End If

                                ' Entering a walk task resets StepTiles so the walk is counted
                                ' from zero.
                                Select Case Quest(PlayerQuest(q).QuestNum).Task(PlayerQuest(q).ActualTask).order
                                    Case QuestTaskType.walk
                                        StepTiles = 0
                                    Case QuestTaskType.GuildJoin 'procesado antes
                                End Select

                                ' With no log yet, the quest is always added. With fewer than 6
                                ' entries, it is added only when the current count differs from
                                ' the task Amount or the slot was newly filled. With 6 or more
                                ' entries, nothing is added.
                                If IsNothing(QuestLog) Then
                                    AddQuestToLog(q)
                                ElseIf QuestLog.Count < 6 Then
                                    If PlayerQuest(q).CurrentCount <> Quest(PlayerQuest(q).QuestNum).Task(PlayerQuest(q).ActualTask).Amount Or questComplete Then
                                        AddQuestToLog(q)
                                    End If
                                End If
                            End If
                        End If

                    End If

                    UpdateAvailableQuests(.GetLevel(), .GetClass(), .AmountOfQuests, npcIndex)
                End With

            End Using
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

        LoadingStrings = "load player-Quests"
    End Sub
    ''' <summary>
    ''' Applies the day/night flag and the server time. pregDay keeps the previous flag, so changes
    ''' can be detected and announced.
    ''' </summary>
    Private Sub Packet_SendTime(ByVal data() As Byte)
        Const state As Boolean = True
        Dim pregDay As Boolean

        Try
            Using bf As New ByteBuffer
                bf.WriteBytes(data)

                If Not bf.ReadLong = ServerPackets.SSendTime Then Exit Sub

                pregDay = DayTime
                DayTime = bf.ReadBoolean
                ' Convert.ToDateTime parses the string with the current culture. A format that
                ' does not parse throws and ends up in the Catch.
                ServerTimezone = Convert.ToDateTime(bf.ReadString)
            End Using

            ' The state constant is True, so the two cases cover night (False) and day (True). On
            ' a change to night, NightAmount is reset to 0 and text 314 is logged. Staying at
            ' night sets the darkness level. Staying in day resets it to 0. On a change to day,
            ' the darkness level is set and text 313 is logged.
            Select Case DayTime
                Case False
                    If Not pregDay = DayTime Then
                        NightAmount = 0
                        CheckLogMsg(GetText(314), getColor.yellow)
                    Else
                        ' The map's own NightAlpha is used when it is above 0. Otherwise the
                        ' region's value applies: NightAlpha 0 with a region alpha of 150 gives
                        ' 150.
                        NightAmount = IIf(Map.NightAlpha > 0, Map.NightAlpha, MapRegion(Map.Region).Night.Alpha)
                    End If
                Case state
                    If pregDay = DayTime Then
                        NightAmount = 0
                    Else
                        NightAmount = IIf(Map.NightAlpha > 0, Map.NightAlpha, MapRegion(Map.Region).Night.Alpha)
                        CheckLogMsg(GetText(313), getColor.yellow)
                    End If
            End Select

            NightAgain = Not DayTime
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
        LoadingStrings = "load game-Time"
    End Sub

    ''' <summary>
    ''' Stores one solar value. The leading byte selects the PlayerSolar slot, and the UShort is
    ''' written into it.
    ''' </summary>
    Private Sub Packet_SolarEXP(ByVal data() As Byte)
        Dim solar As Byte

        Try

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If Not buffer.ReadLong = ServerPackets.SSolar Then Exit Sub

                solar = buffer.ReadByte
                PlayerSolar(solar) = buffer.ReadUShort
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows an invitation prompt chosen by the type byte. In demo mode, type 1 is accepted
    ''' automatically through SendReplyPlayerInvitation. Otherwise it opens dialogue 116/117. Type 2
    ''' uses dialogue 157/158, and type 3 shows text 369 with style 1. Other values show nothing.
    ''' </summary>
    Private Sub Packet_PlayerInvite(ByVal data() As Byte)
        Dim o As Byte
        Dim name As String

        Try

            Using bf As New ByteBuffer
                bf.WriteBytes(data)

                If Not bf.ReadLong = ServerPackets.SPlayerInvite Then Exit Sub

                o = bf.ReadByte
                name = bf.ReadString
            End Using

            Select Case o
                Case 1
                    If ServerOption.Demo Then
                        SendReplyPlayerInvitation(1, True)
                    Else
                        Dialogue(GetText(116), GetText(117, StrArray(1, name, "", "", "")), 3)
                    End If
                Case 2
                    Dialogue(GetText(157), GetText(158, StrArray(1, name, "", "", "")), 4)
                Case 3
                    Dialogue("", GetText(369, name), 1)
            End Select
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A true flag is followed by the full party. A false flag clears the party and turns off the
    ''' party-chat signal.
    ''' </summary>
    Private Sub Packet_PartyUpdate(ByVal data() As Byte)
        Dim i As Integer, n As Integer

        Try

            Using bf As New ByteBuffer
                bf.WriteBytes(data)

                If Not bf.ReadLong = ServerPackets.SPartyUpdate Then Exit Sub

                If bf.ReadBoolean Then

                    With Party
                        .Leader = bf.ReadUShort
                        .Type = bf.ReadByte
                        .Level = bf.ReadUShort
                        .MemberCount = bf.ReadByte
                        ' ReDim discards the previous members and allocates slots 0 to 4. Members
                        ' are filled from 1 to MemberCount, so a count above 4 would run past the
                        ' array.
                        ReDim .Member(4)

                        For i = 1 To .MemberCount
                            With .Member(i)
                                .index = bf.ReadUShort
                                For n = 1 To 3
                                    ' Each member's three max/current vital pairs are written
                                    ' straight into the Player array at that member's index, not
                                    ' into the party record.
                                    Player(.index).MaxVital(n) = bf.ReadLong()
                                    Player(.index).vital(n) = bf.ReadLong
                                Next

                                .Name = bf.ReadString
                                .Map = bf.ReadUShort
                                .Classes = bf.ReadByte
                                .Level = bf.ReadUShort

                                .Sprite = bf.ReadUShort
                                .Hair = bf.ReadUShort
                                .HairTint = bf.ReadString

                                .Helmet = bf.ReadUShort
                                .Mask = bf.ReadUShort
                            End With
                        Next
                        .shareItems = bf.ReadBoolean
                    End With
                Else
                    signalChatParty = False
                    Call ClearParty()
                End If
            End Using
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the occupied party slots 1 to 4 before reading anything. If the NotValid check on
    ''' that count against 4 fails, the packet is ignored unparsed.
    ''' </summary>
    Private Sub Packet_PartyVitals(ByVal data() As Byte)
        Dim count As Integer

        Try
            Dim pindex As Integer
            Dim i As Integer

            For i = 1 To 4
                If Party.Member(i).index > 0 Then
                    count += 1
                End If
            Next i

            If NotValid(count, 4) Then
                Exit Sub
            End If

            Using bf As New ByteBuffer
                Dim tipo As Boolean
                Dim mapNum As Integer
                Dim exp As Long

                bf.WriteBytes(data)

                If Not bf.ReadLong = ServerPackets.SPartyVitals Then Exit Sub

                ' A false type carries one member's vitals and optional details. A true type
                ' carries the party level and experience.
                tipo = bf.ReadBoolean
                If Not tipo Then
                    pindex = bf.ReadUShort
                    For i = 1 To 3
                        Player(pindex).MaxVital(i) = bf.ReadLong
                        Player(pindex).vital(i) = bf.ReadLong
                    Next

                    mapNum = bf.ReadUShort
                    ' The map, level, appearance and class fields are read only when mapNum is
                    ' above 0 and a member with that index is found. Exit For stops after the
                    ' first match.
                    If mapNum > 0 Then
                        For i = 1 To Party.MemberCount
                            If Party.Member(i).index = pindex Then
                                Party.Member(i).Map = mapNum
                                Party.Member(i).Level = bf.ReadUShort

                                Party.Member(i).Sprite = bf.ReadUShort
                                Party.Member(i).Hair = bf.ReadUShort
                                Party.Member(i).HairTint = bf.ReadString
                                Party.Member(i).Classes = bf.ReadByte

                                Party.Member(i).Helmet = bf.ReadUShort
                                Party.Member(i).Mask = bf.ReadUShort

                                Exit For
                            End If
                        Next
                    End If
                    ' The demo potion value is present only in demo mode and only for another
                    ' member's packet.
                    If ServerOption.Demo And Not pindex = MyIndex Then
                        DemoQuest.PTwoPotion = bf.ReadUShort
                    End If
                ElseIf tipo = True Then
                    Party.Level = bf.ReadUShort
                    exp = bf.ReadLong
                    Party.Experience = exp
                End If
            End Using
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a boss message into a server announcement. The language and colour fields are read in
    ''' order to keep the buffer aligned, and the text is passed to CreateServerAnnouncement.
    ''' </summary>
    Private Sub Packet_BossMsg(ByVal data() As Byte)
        Try
            Dim txt As String, sayColor As SFML.Graphics.Color
            Dim language As modLanguage.Lang

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If Not buffer.ReadLong = ServerPackets.SBossMsg Then Exit Sub

                language = buffer.ReadUShort
                txt = buffer.ReadString
                sayColor = ConvStringToRGBA(buffer.ReadString)
            End Using

            CreateServerAnnouncement(txt)

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub
#End Region


End Module

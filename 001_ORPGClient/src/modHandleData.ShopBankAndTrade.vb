' Turns raw server packets into client state for NPC vitals, cooldowns, chat, shops, inspection,
' stuns, worn equipment, the bank, newspaper, per-player skins, window closing and trades. Each
' handler copies the bytes into a ByteBuffer and checks the leading Long packet id, returning
' silently on a mismatch. It then reads fields in one fixed order and writes them into shared
' module state such as MapNpc, SpellCD, Shop, Forge, PlayerBank and the trade offers. The fields
' carry no labels, and several reads depend on client-side data (NPC template, shop type, item
' enhancement), so the server's write order and that data must match exactly. Any exception is
' caught per handler and passed to GetExceptionInfo; a few handlers also show the result in a
' MsgBox.
Imports SFML.Audio
Imports SFML.Graphics
Imports System.Runtime.InteropServices
Imports dnAmp.Structures
Imports Newtonsoft.Json
Imports SFML.System
Imports System.Media
Imports System.Text

Partial Module modHandleData

    ''' <summary>
    ''' Reads an NPC slot, a flag saying whether projectile tile data follows, the vitals and five
    ''' buff bytes, then optionally 40 tile records and, for pet templates, a paperdoll.
    ''' </summary>
    Private Sub Packet_MapNpcVitals(ByVal data() As Byte)
        Try
            Dim npcNum As Integer
            Dim tileToCheck As Integer
            Dim sendMoveData As Boolean

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SMapNpcVitals Then
                    Exit Sub
                End If

                Dim i As Integer
                Dim x As Integer

                ' The slot comes from a single byte (0–255); the guard below rejects 0 and
                ' anything above 50 before MapNpc is indexed.
                npcNum = buffer.ReadByte(True)
                sendMoveData = buffer.ReadBoolean(True)
                ' check for subscript out of range
                If npcNum = 0 Or npcNum > 50 Then Exit Sub

                With MapNpc(npcNum)
                    ' Set vital
                    For i = 1 To VitalType.Count - 1
                        ' Index 0 is skipped, so VitalType.Count - 1 integers are read into slots
                        ' 1 and up.
                        .Vital(i) = buffer.ReadInteger(True)
                    Next

                    ' Set buffs
                    For i = 1 To 5
                        ' A buff byte that matches a known type switches that status on; this loop
                        ' only ever sets flags to True, never back to False.
                        .buffs.all(i) = buffer.ReadByte(True)
                        Select Case .buffs.all(i)
                            Case BuffType.Burn
                                .buffs.status.burned.active = True
                            Case BuffType.Freeze
                                .buffs.status.freezing.active = True
                            Case BuffType.Poison
                                .buffs.status.poisoned.active = True
                            Case BuffType.Bleed
                                .buffs.status.bleeding.active = True
                        End Select
                    Next

                    If sendMoveData = True Then
                        For i = 1 To 40
                            ' The previous tile type is kept so a change can be detected after the
                            ' new type is read.
                            tileToCheck = .Tile(i).Type
                            .Tile(i).Type = buffer.ReadByte(True)
                            ' VB evaluates arguments left to right, so the first UShort is X and
                            ' the second is Y.
                            .Tile(i).Pos = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                            .Tile(i).Timer = buffer.ReadByte(True)

                            ' Alpha is reset to 255 only when the projectile type changed, so an
                            ' unchanged tile keeps its current fade.
                            If Not MapNpc(npcNum).Tile(i).Type = tileToCheck Then
                                MapNpc(npcNum).Tile(i).Alpha = 255
                            End If

                            'Verif max frame
                            .Tile(i).maxFrame = CByte(GetProjectileMaxFrame(.Tile(i).Type))
                        Next
                    End If

                    ' Whether paperdoll data follows is decided by the client's own Npc template,
                    ' not by a packet flag. The array is rebuilt each time with slot 0 unused, and
                    ' Equipment.count - 1 UShorts are read.
                    If Npc(.Num).Bool(NpcBool.IsPet) Then
                        .Paperdoll = New UShort(Equipment.count - 1) {}

                        For x = 1 To Equipment.count - 1
                            .Paperdoll(x) = buffer.ReadUShort(True)
                        Next
                    End If
                End With
            End Using
        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Parses slot, skill icon, cooldown time and a player flag, then closes the buffer before any
    ''' state is touched.
    ''' </summary>
    Private Sub Packet_Cooldown(ByVal data() As Byte)
        Dim skipRest As Boolean = True
        Try
            Dim skillSlot As Byte
            Dim cooldownTime As UShort, skill As UShort
            Dim isPlayer As Boolean
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sCooldown Then Exit Sub
                skillSlot = buffer.ReadByte(True)
                skill = buffer.ReadUShort(True)
                cooldownTime = buffer.ReadUShort(True)
                isPlayer = buffer.ReadBoolean(True)
            End Using

            ' Prevent subscript out of range
            If NotValid(skillSlot, 42) Then Exit Sub

            ' skipRest is always True here, so this branch runs when isPlayer is True and fills
            ' PlayerTwo; otherwise the local SpellCD slot is updated.
            If isPlayer = skipRest Then 'Players
                PlayerTwo(skillSlot).CDTime = cooldownTime
                PlayerTwo(skillSlot).Icon = skill
                ' The start tick is backdated by Ping so the countdown begins near when the server
                ' started it. Example: tick 10000 with Ping 120 stores 9880.
                PlayerTwo(skillSlot).CDTimer = GetTickCount() - Ping
            Else
                ' Load cooldown into slot
                If cooldownTime > 0 Then
                    ' A nonzero time loads the slot. A zero time clears SpellTime, Icon and
                    ' CDTimer together in the Else branch.
                    SpellCD(skillSlot).SpellTime = cooldownTime
                    SpellCD(skillSlot).Icon = skill
                    SpellCD(skillSlot).CDTimer = GetTickCount() - Ping

                    ' We casted the spell, so now we can move
                    If Spell(PlayerSpells(skillSlot).Spell).CastTime > 0 Then
                        ' Only spells with a cast time release SpellCasting here; instant spells
                        ' leave the flag untouched.
                        SpellCasting = False
                    End If

                    ' Must check to see if we used an item because of cooldown, if so, we can reset back to weapon icon
                    If Not skill = 90 And Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = ToolType.Gun Then
                        If Spell(PlayerSpells(skillSlot).Spell).ClassBasic Then
                            SpellCD(skillSlot).Icon = 75
                        End If
                    End If

                    ' If we warped, we can end that process
                    If Spell(PlayerSpells(skillSlot).Spell).Type = SpellType.Teleport Then
                        playerWarp = False
                    End If
                Else
                    SpellCD(skillSlot).SpellTime = 0
                    SpellCD(skillSlot).Icon = 0
                    SpellCD(skillSlot).CDTimer = 0
                End If
            End If

            ' Runs after either branch, so every accepted cooldown packet restarts the equipment
            ' idle timer.
            Player(MyIndex).equipment.idle.Start()
        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The spell buffer and its timer are cleared for any packet with the right id, even when the
    ''' slot is out of range.
    ''' </summary>
    Private Sub Packet_ClearSpellBuffer(ByVal data() As Byte)
        Try
            Dim spellslot As Byte

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sClearSpellBuffer Then Exit Sub
                spellslot = buffer.ReadByte(True)
            End Using

            SpellBuffer = 0
            SpellBufferTimer = 0

            ' Both comparisons are evaluated (non-short-circuit And); PlayerSpells is indexed only
            ' for slots 1 to 42.
            If spellslot > 0 And spellslot <= 42 Then
                ' We can warp again
                If Spell(PlayerSpells(spellslot).Spell).Type = SpellType.Warp Then
                    playerWarp = False
                End If
            End If

        Catch ex As Exception
            ' Unlike most handlers here, the error text is also shown to the user in a message
            ' box.
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads step, header text, body, colour, convert flag, chat type and whisper flag, extracts
    ''' the sender name, then filters, sets unread signals and passes the line to AddToChat.
    ''' </summary>
    Private Sub Packet_SayMessage(ByVal data() As Byte)
        Dim nStep As Integer
        Dim color As Color = Nothing
        Dim savedString As String = ""
        Dim stringToConvert As String = ""
        Dim stringBuilder As New StringBuilder
        Dim convert As Boolean
        Dim isWhispered As Boolean
        Dim chatType As Byte
        Dim emojiStr As String

        Try
            Dim name As String = ""
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SSayMsg Then
                    Exit Sub
                End If

                nStep = buffer.ReadUShort(True)
                stringToConvert = buffer.ReadString(True)
                savedString = buffer.ReadString(True)
                color = ConvStringToRGBA(buffer.ReadString(True))
                convert = buffer.ReadBoolean(True)
                chatType = buffer.ReadByte(True)
                isWhispered = buffer.ReadBoolean(True)
            End Using

            ' Type 6 drops the first two characters; a header shorter than two throws and the
            ' catch discards the message.
            If chatType = 6 Then
                name = stringToConvert.Remove(0, 2).Replace(": ", "")
            Else
                ' InStr is 1-based, so Remove drops everything up to and including the first "]".
                ' Example: "[G]Bob: " gives InStr 3, then "Bob: ", then "Bob". With no "]", InStr
                ' is 0 and nothing is removed.
                name = stringToConvert.Remove(0, InStr(stringToConvert, "]", CompareMethod.Binary)).Replace(": ", "")
            End If

            ' A blocked sender's message is dropped before conversion, filtering or any chat
            ' signal.
            If IsPlayerBlocked(name, True) Then Exit Sub

            If convert Then
                Dim tmpstr() As String
                ' In convert mode the body is a list of numeric character codes split on space,
                ' comma, period, semicolon or tab. Example: "72,105" becomes "Hi". Empty tokens
                ' are skipped, but any non-numeric token drops the whole message.
                tmpstr = savedString.Split(" ", ",", ".", ";", ChrW(Keys.Tab))
                Dim i As Integer
                For i = 0 To tmpstr.Length - 1
                    If tmpstr(i).Trim <> "" Then
                        If IsNumeric(tmpstr(i)) Then
                            stringBuilder.Append(ChrW(CType(tmpstr(i), Integer)))
                        Else
                            Exit Sub
                        End If
                    End If
                Next

                emojiStr = stringBuilder.ToString
            Else
                emojiStr = savedString
            End If

            Dim tmpString As String = emojiStr
            ' If the word filter throws, the unfiltered text saved just above is used instead.
            Try
                If Options.Game.BadWords Then
                    emojiStr = TextFilter.FilterSentence(emojiStr, RestrictedWords, 0.85D, 0.5D)
                End If
            Catch
                emojiStr = tmpString
            End Try

            ' For types 2, 4 and 5 the unread signal is raised only when MoveChat is not already
            ' showing that type.
            Select Case chatType
                Case 2
                    If MoveChat = chatType Then

                    Else
                        signalChatCombat = True
                    End If
                Case 4
                    If MoveChat = chatType Then

                    Else
                        signalChatParty = True
                    End If
                Case 5
                    If MoveChat = chatType Then

                    Else
                        signalChatTrade = True
                    End If
                Case 6
                    name = stringToConvert.Remove(0, 2).Replace(": ", "")
                    ' "@" in the header becomes the localized to/from whisper label chosen by
                    ' isWhispered.
                    stringToConvert = stringToConvert.Replace("@", GetText(IIf(isWhispered = True, Lang.ui_towhisper, Lang.ui_fromwhisper), Nothing))
                    If isWhispered = True Then
                        ' Only outgoing whispers store the name, with a trailing space, as the
                        ' reply target.
                        PlayerWhisper = String.Format("{0} ", name)
                    End If
                    nStep = 0
            End Select
            ' Every chat type reaches AddToChat, including types not listed in the Select.
            AddToChat(stringToConvert, emojiStr, color, nStep, Nothing, chatType)

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the shop number and a mastery num/value pair, then extra data whose shape depends on
    ''' the client's own Shop definition, then opens the shop.
    ''' </summary>
    Private Sub Packet_OpenShop(ByVal data() As Byte)
        Dim shopNum As Integer

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sOpenShop Then
                    Exit Sub
                End If

                shopNum = buffer.ReadUShort(True)
                ServerOption.Mastery.Num = buffer.ReadUShort(True)
                ServerOption.Mastery.Value = buffer.ReadUShort(True)

                ' For types 1 and 4 the loop stops at the first empty TradeItem. Type 1 reads a
                ' colour string per item, type 4 a sprite UShort.
                If Shop(shopNum).Type = 1 Or Shop(shopNum).Type = 4 Then
                    For i As Integer = 1 To 36
                        With Shop(shopNum).TradeItem(i)
                            If .Item = 0 Then
                                Exit For
                            End If
                            If Shop(shopNum).Type = 1 Then
                                Shop(shopNum).TradeItem(i).Haircut.Color = ConvStringToRGBA(buffer.ReadString(True))
                            Else
                                Shop(shopNum).TradeItem(i).Haircut.Sprite = buffer.ReadUShort(True)
                            End If
                        End With
                    Next
                End If

                ' Type 2 does not stop at empty slots; it skips them. Each slot with ItemValue > 0
                ' reads a full Forge record: name, reward, cost and ten requirement pairs.
                If Shop(shopNum).Type = 2 Then
                    For i As Integer = 1 To 36
                        With Shop(shopNum).TradeItem(i)
                            If .ItemValue > 0 Then
                                Forge(.ItemValue).name = buffer.ReadString(True)
                                Forge(.ItemValue).reward.num = buffer.ReadUShort(True)
                                Forge(.ItemValue).reward.value = buffer.ReadLong(True)
                                Forge(.ItemValue).cost = buffer.ReadInteger(True)

                                For r As Integer = 1 To 10
                                    Forge(.ItemValue).requirement(r).num = buffer.ReadUShort(True)
                                    Forge(.ItemValue).requirement(r).value = buffer.ReadInteger(True)
                                Next
                            End If
                        End With
                    Next
                End If
            End Using

            ' Called only after the whole payload is read, so the shop window sees the updated
            ' Forge and TradeItem data.
            Call OpenShop(shopNum)

            ' Setting the variable to 1 makes this tutorial fire only on the first shop opened
            ' while it is 0.
            If PlayerVars(PlayerVariable.Tutorial) = 0 Then
                CreateTutorial(25)
                PlayerVars(PlayerVariable.Tutorial) = 1
            End If
        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_InspectPlayer(ByVal data() As Byte)
        Dim type As Byte
        Try
            ' The name is reset before reading, so an early exit or failure leaves no stale name
            ' behind.
            InspectPlayerName = ""
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sInspectPlayer Then
                    Exit Sub
                End If

                CheckPacket(buffer, type, False)
                CheckPacket(buffer, InspectPlayerName, False)

                ' Type 0 sends inventory slots and two skull values; type 1 sends bank id/value
                ' pairs and one skull. Other types read no body but still show the window.
                Select Case type
                    Case 0
                        ' Slot 0 of the resized array stays unfilled, because both loops start at
                        ' 1.
                        ReDim InspectPlayerInv(MAX_INV - 1)
                        For i = 1 To MAX_INV - 1
                            PlayerInvData(buffer, InspectPlayerInv(i), False)
                        Next

                        For i = 0 To 1
                            CheckPacket(buffer, InspectPlayerSkulls(i), False)
                        Next
                    Case 1
                        ReDim InspectPlayerInv(MAX_BANKS_TOTAL - 1)
                        For i = 1 To MAX_BANKS_TOTAL - 1
                            CheckPacket(buffer, InspectPlayerInv(i).id, False)
                            CheckPacket(buffer, InspectPlayerInv(i).value, False)
                        Next
                        InspectPlayerSkulls(0) = buffer.ReadInteger(True)
                End Select
            End Using
            ' Reached only when reading succeeds; an exception skips showing the window.
            ShowInspectPlayer = True

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_Stunned(ByVal data() As Byte)

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sStunned Then
                    Exit Sub
                End If

                ' Both values are stored for any packet with the right id. The message, animation
                ' and cast cancel happen only for a positive duration.
                StunDuration = buffer.ReadInteger(True)
                StopDuration = buffer.ReadBoolean(True)
            End Using

            If StunDuration > 0 Then
                CheckLogMsg(GetText(105, Nothing), getColor.Red)
                ' The animation length is the stun duration converted to Integer.
                Call PlayAnimation(51, CInt(StunDuration), New Vector2(0, 0), "", 1, MyIndex, 0)
                SpellCasting = False
            End If

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads 16 equipment slots for one player, then refreshes that player's party entry.
    ''' </summary>
    Private Sub Packet_MapWornEquipment(ByVal data() As Byte)
        Dim playerNum As UShort

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SMapWornEq Then
                    Exit Sub
                End If

                playerNum = buffer.ReadUShort(True)

                'Resolution Equipment + Cash equipments
                For i As Integer = 1 To 16
                    PlayerEquipData(buffer, playerNum, i, False)

                    ' Cash equipment is interleaved: each of the first 12 slots is followed by one
                    ' cash UShort, and slots 13 to 16 have none.
                    If i < 13 Then
                        Call SetPlayerCashEquipment(playerNum, buffer.ReadUShort(True), i)
                    End If
                Next
            End Using

            ' Only the first party member whose index matches is updated. Cash face/hat wins when
            ' it is greater than 0; otherwise the normal Mask/Helmet is used.
            If Party.MemberCount > 0 Then
                Dim count As Integer = Party.MemberCount
                For index As Integer = 1 To count
                    If Party.Member(index).index = playerNum Then
                        Party.Member(index).Mask = IIf(GetPlayerCashEquipment(playerNum, CashEquipment.Face) > 0, GetPlayerCashEquipment(playerNum, CashEquipment.Face), Player(playerNum).GetEquipmentId(Equipment.Mask))
                        Party.Member(index).Helmet = IIf(GetPlayerCashEquipment(playerNum, CashEquipment.Hat) > 0, GetPlayerCashEquipment(playerNum, CashEquipment.Hat), Player(playerNum).GetEquipmentId(Equipment.Helmet))

                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try

        ' Outside the Try, so it also runs after a caught exception, but not after the early Exit
        ' Sub on a wrong packet id.
        LoadingStrings = "load map-player-Equipment"
    End Sub

    ''' <summary>
    ''' A 0 in the first field means a full bank load. Any other value is passed where the full load
    ''' passes a slot number, so only that one entry is read.
    ''' </summary>
    Private Sub Packet_Bank(ByVal data() As Byte)
        Dim playerNum As UShort
        Dim i As Integer
        Dim x As Integer

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sBank Then
                    Exit Sub
                End If

                playerNum = buffer.ReadUShort(True)
                PlayerBank.slot = buffer.ReadUShort(True)
                ' ReDim Preserve keeps existing entries while resizing to an upper bound of
                ' GetMaxBankSlots.
                ReDim Preserve PlayerBank.Item(GetMaxBankSlots)

                ' make sure all slots are cleared.
                For i = 0 To GetMaxBankSlots()
                    ' Gives every slot a stat array of StatType.Count entries before
                    ' PlayerBankData fills it; Preserve keeps any existing values.
                    ReDim Preserve PlayerBank.Item(i).stat(StatType.Count - 1)
                Next

                If playerNum = 0 Then
                    For x = 1 To GetMaxBankSlots()
                        PlayerBankData(buffer, x, False)
                    Next
                Else
                    PlayerBankData(buffer, playerNum, False)
                End If
            End Using

            ' Only a full load resets UI texture 5, closes the currency window and opens the bank;
            ' a single-slot update leaves the UI alone.
            If playerNum = 0 Then
                Tex_UI(5).Default = True
                Call loadUITexture(5)
                UI_Currency.Close()
                InBank = True
                GUIAction(UIEnum.Bank, False, False)
            End If

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_UpdateNewspaper(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sUpdateNewspaper Then
                    Exit Sub
                End If

                ' All parsing of the newspaper body happens in NewspaperData, reading from the
                ' same buffer.
                NewspaperData(buffer)
            End Using

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_PlayerCurrent(ByVal data() As Byte)
        Dim playerNum As UShort

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sPlayerCurrent Then
                    Exit Sub
                End If

                ' Reads pin, projectile skin and damage skin in that order for the given player
                ' index.
                playerNum = buffer.ReadUShort(True)
                Player(playerNum).Pin = buffer.ReadUShort(True)
                Player(playerNum).ProjectilSkin = buffer.ReadUShort(True)
                Player(playerNum).DamageSkin = buffer.ReadByte(True)
            End Using

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_Close(ByVal data() As Byte)
        Dim id As UShort, n As Integer, message As String

        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sClose Then
                    Exit Sub
                End If

                id = buffer.ReadUShort(True)
                n = buffer.ReadInteger(True)
                message = buffer.ReadString(True)
            End Using

            ' The id chooses which window or state to close. n is a text id and message is
            ' optional extra text.
            Select Case CType(id, UIEnum)
                Case UIEnum.Shop
                    Close_Shop(False)
                Case UIEnum.Trade
                    ' Trade state is reset only while in a trade, but the log line below appears
                    ' whenever n > 0. A non-empty message is passed to GetText as an argument.
                    If InTrade Then
                        If GUIWindow(UIEnum.Trade).Visible Then GUIAction(UIEnum.Trade, False, False)
                        InTrade = False
                        MyTradeStatus = False
                        TargetTradeStatus = False
                        Tradername = ""
                        MoveChat = 0
                        signalChatTrade = False
                    End If

                    If n > 0 Then
                        CheckLogMsg(GetText(n, If(message <> "", New String() {message}, Nothing)), dfColor)
                    End If
                Case UIEnum.Bank
                    InBank = False
                    SelectedBankSlot = 0
                    If GUIWindow(UIEnum.Bank).Visible Then GUIAction(UIEnum.Bank, False, False)
                Case UIEnum.CashShop
                    InCashShop = False
                    ' Music is restored and the selection cleared only when the cash shop window
                    ' was actually visible.
                    If GUIWindow(UIEnum.CashShop).Visible Then
                        GUIAction(UIEnum.CashShop, False, False)
                        PlayMusic(MapRegion(Map.Region).Music.Name, 0.9F)
                        SelectedCashItem = 0
                    End If
                Case UIEnum.MasterSkill
                    If GUIWindow(UIEnum.MasterSkill).Visible Then
                        MasterSkill = 0
                        GUIAction(UIEnum.MasterSkill, False, False)
                    End If
                Case UIEnum.REGISTER, UIEnum.ResetPassword, UIEnum.GetUsername
                    ' Clears only the input array of the current menu screen (15, 18 or 19).
                    ' Captcha regeneration, the screen switch and the notice happen in every case.
                    If MenuGUIs = 15 Then
                        For i As Integer = 0 To AccountStr.Length - 1
                            AccountStr(i) = Nothing
                        Next
                    Else
                        If MenuGUIs = 18 Then
                            For i As Integer = 0 To ResetPassStr.Length - 1
                                ResetPassStr(i) = Nothing
                            Next
                        Else
                            If MenuGUIs = 19 Then
                                For i As Integer = 0 To GetUserStr.Length - 1
                                    GetUserStr(i) = Nothing
                                Next
                            End If
                        End If
                    End If

                    CreateCaptcha()

                    MenuGUIs = 17

                    ' IIf evaluates both branches, so GetText(n) is called even when n is 0 and
                    ' the raw message is shown.
                    CreateGameNotify(IIf(n > 0, GetText(n, Nothing), message), False)
                Case UIEnum.PlayerStore
                    UI_PlayerStore.Close(False)
            End Select

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_TradeUpdate(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sTradeUpdate Then
                    Exit Sub
                End If

                ' Each trade slot reads your offer and then theirs: num, value, slot, plus
                ' StatType.Count stat bytes when the item has enhancement.
                For i = 1 To MaxTrade
                    TradeYourOffer(i).num = buffer.ReadUShort(True)
                    TradeYourOffer(i).value = buffer.ReadInteger(True)
                    TradeYourOffer(i).slot = buffer.ReadByte(True)

                    ' Your offer's num goes through GetInvItemNum (an inventory slot), while their
                    ' num at the next check is used directly as the item id.
                    If GetItemInt(GetInvItemNum(TradeYourOffer(i).num), MyItemInt.Enhancement) > 0 Then
                        For x As Integer = 0 To StatType.Count - 1
                            TradeYourOffer(i).stat(x) = buffer.ReadByte(True)
                        Next
                    End If

                    TradeTheirOffer(i).num = buffer.ReadUShort(True)
                    TradeTheirOffer(i).value = buffer.ReadInteger(True)
                    TradeTheirOffer(i).slot = buffer.ReadByte(True)

                    If GetItemInt(TradeTheirOffer(i).num, MyItemInt.Enhancement) > 0 Then
                        For x As Integer = 0 To StatType.Count - 1
                            TradeTheirOffer(i).stat(x) = buffer.ReadByte(True)
                        Next
                    End If
                Next

                ' The skull totals are read as interleaved pairs per skull type: yours, then
                ' theirs.
                For i As MySkulls = MySkulls.Normal To MySkulls.Total - 1
                    tradeYourSkull(i) = buffer.ReadLong(True)
                    tradeTheirSkull(i) = buffer.ReadLong(True)
                Next
            End Using

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_TradeStatus(ByVal data() As Byte)
        Dim status As Byte
        Try
            Dim name As String
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sTradeStatus Then
                    Exit Sub
                End If

                name = buffer.ReadString(True)
                status = buffer.ReadByte(True)
            End Using

            ' Status 1 sets the partner flag and logs text 393 with the name. Status 2 sets your
            ' own flag. Any other value changes nothing.
            Select Case status
                Case 1
                    TargetTradeStatus = True
                    CheckLogMsg(GetText(393, {name}), dfColor)
                Case 2
                    MyTradeStatus = True
                    CheckLogMsg(GetText(392, Nothing), dfColor)
            End Select

        Catch ex As Exception
            Call GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module

' Server packet handlers that turn raw byte arrays into updates of the client's shared game state.
' Each handler copies the bytes into a ByteBuffer and checks the leading Long packet id, returning
' silently on a mismatch. It then reads fields strictly in the order the sender wrote them and
' writes the values into shared arrays such as Player, Projectil, Crafting, PlayerCards,
' PlayerBuffs and MapNpc, or triggers sounds, animations, log lines and editor flags. Exceptions
' inside a handler's Try go to GetExceptionInfo, so a short or malformed packet can leave an
' update half applied.
Option Explicit On

Imports DarkStory.CALC_EXP
Imports SlimDX.DirectWrite
Imports System.Diagnostics.Eventing
Imports System.Diagnostics.Eventing.Reader
Imports Steamworks
Imports IrrKlang
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DarkStory.clsItem
Imports DarkStory.modConstants

Partial Module modHandleData

    ''' <summary>
    ''' Places a player on a tile and halts their movement. The position is set before StopPlayer so
    ''' the stop happens at the new coordinates.
    ''' </summary>
    Private Sub Packet_PlayerXYMap(ByVal data() As Byte)
        Try
            Dim a, b, c As Long
            Dim index As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                ' The first Long is the packet id. Any other value means the bytes belong to a
                ' different message, so the handler returns before reading or changing anything.
                If buffer.ReadLong(True) = 71 Then ' Or Map
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                ' Fields are positional: the byte read first becomes SetPlayerPosition's third
                ' argument, and the next two become the X and Y of the Vector2. Reordering these
                ' reads would scramble the position.
                c = buffer.ReadByte(True)
                a = buffer.ReadByte(True)
                b = buffer.ReadByte(True)
            End Using

            ' The values are applied after the Using block, so the buffer is already released when
            ' game state changes.
            SetPlayerPosition(index, New Vector2(a, b), c)
            StopPlayer(index)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one projectile slot of a player from the packet and anchors it at that player's
    ''' current tile. The same five fields (player index, slot, projectile number, combo, direction)
    ''' must arrive in exactly this order.
    ''' </summary>
    Private Sub Packet_Projectil(ByVal data() As Byte)
        Try
            Dim index, pindex As UShort
            Dim pslot, pdir, pcombo As Byte

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 72 Then ' Projectil
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                pslot = buffer.ReadByte(True)
                pindex = buffer.ReadUShort(True)
                pcombo = buffer.ReadByte(True)
                pdir = buffer.ReadByte(True)
                buffer.Dispose()
            End Using

            With Player(index).ProjecTil(pslot)
                .Num = pindex
                .Direction = pdir

                ' The received direction is mirrored, so Up becomes Down and Left becomes Right.
                ' Values outside the four cases are kept unchanged.
                Select Case .Direction
                    Case DirectionType.Up : .Direction = DirectionType.Down
                    Case DirectionType.Down : .Direction = DirectionType.Up
                    Case DirectionType.Left : .Direction = DirectionType.Right
                    Case DirectionType.Right : .Direction = DirectionType.Left
                End Select

                ' X/Y are the moving position and StateX/StateY keep the launch origin. Both start
                ' at the player's tile, and Timer records the launch tick for later movement
                ' timing.
                .X = GetPlayerX(index)
                .Y = GetPlayerY(index)
                .StateX = GetPlayerX(index)
                .StateY = GetPlayerY(index)
                .Combo = pcombo
                .Timer = GetTickCount()

                ' Starts the player's equipment idle timer at launch time.
                Player(index).equipment.idle.Start()
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the definition of one projectile type in the Projectil table with data sent by the
    ''' server.
    ''' </summary>
    Private Sub Packet_UpdateProjectil(ByVal data() As Byte)
        Try
            Dim proj As Long

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 73 Then ' Projectil
                Else
                    Exit Sub
                End If

                proj = buffer.ReadUShort(True)

                ' Only ids 1 through 100 are accepted. Id 0 or anything above 100 returns before
                ' the name and stats are read, so the table is left untouched.
                If proj = 0 Or proj > 100 Then Exit Sub

                With Projectil(proj)
                    .Name = buffer.ReadString(True)
                    .Damage = buffer.ReadUShort(True)
                    .Pic = buffer.ReadUShort(True)
                    .Range = buffer.ReadByte(True)
                    .Speed = buffer.ReadUShort(True)
                    .Animation = buffer.ReadUShort(True)
                    .Light = buffer.ReadBoolean(True)

                    ' Five extra integer parameters fill .Int(0) through .Int(4) in order.
                    For i = 0 To 4
                        .Int(i) = buffer.ReadInteger(True)
                    Next
                End With

            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Updates one moral definition. Only the id is read here, and MoralData consumes the rest of
    ''' the buffer.
    ''' </summary>
    Private Sub Packet_UpdateMoral(ByVal data() As Byte)
        Try
            Dim Moral As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 74 Then ' Moral
                Else
                    Exit Sub
                End If

                Moral = buffer.ReadInteger(True)
                ' NotValid with a bound of 40 gates the id, so MoralData never runs for a rejected
                ' id.
                If NotValid(Moral, 40) Then Exit Sub
                MoralData(buffer, Moral, False)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a visual effect to a player. The effect kind and a sub-selector (Index2) decide
    ''' between a short flash and a timed hide.
    ''' </summary>
    Private Sub Packet_Flash(ByVal data() As Byte)
        Try
            Dim Flash As Byte
            Dim index As UShort
            Dim Index2 As Byte
            Dim hide As Boolean
            Dim time As Integer

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 75 Then ' Flash
                Else
                    Exit Sub
                End If

                Flash = buffer.ReadByte(True)
                index = buffer.ReadUShort(True)
                Index2 = buffer.ReadByte(True)
                hide = buffer.ReadBoolean(True)
                ' The duration arrives as an unsigned short but is stored in an Integer. It is
                ' treated as seconds below.
                time = buffer.ReadUShort(True)
            End Using

            Select Case Flash
                Case FX_TYPE.flash
                    ' Sub-selector 0 flashes the player for 200 ms. For example, a tick count of
                    ' 10000 keeps flashing set until 10200.
                    If Index2 = 0 Then
                        Player(index).timer.flashing = GetTickCount() + 200
                        Player(index).animation.flash = 1
                    ElseIf Index2 = 1 Then
                        ' When hide is true, the hide timer ends time*1000 ms from now (time 5 at
                        ' tick 10000 gives 15000). When hide is false the timer is reset to 0.
                        Player(index).timer.hide = IIf(hide, GetTickCount() + (time * 1000), 0)
                        PlayAnimation(119, 0, New Vector2(0, 0), Nothing, 1, index, 0)
                    End If
                ' The spawn effect kind is accepted but changes nothing here.
                Case FX_TYPE.spawn
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens an in-game editor chosen by a numeric id sent by the server.
    ''' </summary>
    Private Sub Packet_RequestEditor(ByVal data() As Byte)
        Try
            Dim index As UShort

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 76 Then ' Editor
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
            End Using

            ' Each recognised id sets exactly one Init flag, which other code checks to open that
            ' editor. Unlisted ids, such as 10 or 15, are ignored.
            Select Case index
                Case 6 : InitAnimationEditor = True
                Case 11 : InitCardEditor = True
                Case 1 : InitItemEditor = True
                Case 12 : InitMapEditor = True
                Case 9 : InitMoralEditor = True
                Case 2 : InitNPCEditor = True
                Case 8 : InitProjectilEditor = True
                Case 7 : InitQUESTEditor = True
                Case 5 : InitResourceEditor = True
                Case 4 : InitShopEditor = True
                Case 3 : InitSpellEditor = True
                Case 13 : InitCraftingEditor = True
                Case 14 : InitMapTopoEditor = True
                Case 16 : InitConditionEditor = True
                Case 21 : InitPuzzleEditor = True
            End Select

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Updates one card definition. The card id is read here, and CardData reads the remaining
    ''' fields from the same buffer.
    ''' </summary>
    Private Sub Packet_UpdateCard(ByVal data() As Byte)
        Try
            Dim Card As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 77 Then ' Card
                Else
                    Exit Sub
                End If

                Card = buffer.ReadInteger(True)
                CardData(buffer, Card, False)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the local card collection and a player's current card, and can announce a newly
    ''' obtained card.
    ''' </summary>
    Private Sub Packet_PlayerCards(ByVal data() As Byte)
        Try
            Dim index, cardId As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 78 Then ' PlayerCards
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                cardId = buffer.ReadUShort(True)

                ' The level of card slots 1 to 255 arrives as one byte per slot, 255 bytes in a
                ' row, before the current card id.
                For i = 1 To 255
                    PlayerCards(i).Level = buffer.ReadByte(True)
                Next

                ' The current card is stored on the player named by index, but the levels above
                ' always go into the shared PlayerCards table.
                Player(index).CurCard = buffer.ReadUShort(True)

            End Using

            ' A cardId of 0 means no new card. Any positive id raises signalCard and writes a side
            ' log entry and a yellow chat line built from the card's NPC name.
            If cardId > 0 Then
                signalCard = True
                CreateRightLog(GetNpcName(Card(cardId).Num), GetText(184, Nothing), 7, Npc(Card(cardId).Num).int(1))
                AddText(GetText(388, GetNpcName(Card(cardId).Num)), getColor.Yellow, Nothing, False, 0)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces one crafting recipe: name, description, three ingredient slots, and the reward item
    ''' with its quantity.
    ''' </summary>
    Private Sub Packet_UpdateCrafting(ByVal data() As Byte)
        Try
            Dim craftingId As Long

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 79 Then ' Crafting
                Else
                    Exit Sub
                End If

                craftingId = buffer.ReadUShort(True)

                ' Ids above 255 are dropped before any recipe field is read.
                If craftingId > 255 Or craftingId < 0 Then Exit Sub

                With Crafting(craftingId)
                    .Name = buffer.ReadString(True)
                    .Desc = buffer.ReadString(True)

                    ' Ingredients are read as pairs (item id, then amount) for slots 1 to 3.
                    ' Swapping the two reads would misalign every field after them.
                    For i = 1 To 3
                        .ItemReq(i) = buffer.ReadUShort(True)
                        .ItemVal(i) = buffer.ReadInteger(True)
                    Next

                    .Reward = buffer.ReadUShort(True)
                    .RewardVal = buffer.ReadInteger(True)
                End With

            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Updates whether a recipe is active for the player and the local crafting count. The same
    ''' index addresses both PlayerCraft and Crafting.
    ''' </summary>
    Private Sub Packet_PlayerCrafting(ByVal data() As Byte)
        Try
            Dim index As UShort
            Dim act As Boolean
            Dim amount As UShort

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 80 Then ' Player Crafting
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                amount = buffer.ReadUShort(True)
                act = buffer.ReadBoolean(True)
            End Using

            With PlayerCraft(index)
                .active = act

                ' The amount is always written to the local player (MyIndex), whatever index the
                ' packet carries.
                Player(MyIndex).AmountOfCrafting = amount

                ' Only an activation triggers feedback. It shows the recipe's reward item in the
                ' side log and raises signalCraft. A deactivation changes the flag silently.
                If PlayerCraft(index).active Then
                    CreateRightLog(GetItemName(Crafting(index).Reward, 0), GetText(183, Nothing), 5, Crafting(index).Reward)
                    signalCraft = True
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a player's death flag and runs the death or revival effects that follow from it.
    ''' </summary>
    Private Sub Packet_PlayerDeath(ByVal data() As Byte)
        Try
            Dim index As UShort

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 81 Then ' Death
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                ' The flag is stored before any IsAlive check below, so every later branch sees
                ' the new state.
                Player(index).death = buffer.ReadBoolean(True)
            End Using


            ' For any player who is now dead, the mount and magic shield are cleared, a death
            ' sound plays, and the local target is dropped.
            If Not Player(index).IsAlive() Then
                Player(index).Temp.Mount = 0 '// Auto dismount
                Player(index).MagicShield.status = False
                PlaySound("player_death.wav")
                MyTarget = Nothing
                MyTargetType = Nothing
            End If

            ' For the local player, the death window is shown or hidden to match the new state.
            If index = MyIndex Then
                If Not Player(index).IsAlive() = True Then
                    GUIWindow(UIEnum.GUI_DEATH).Visible = True
                    PlayerMagicShield.status = False
                    ' The respawn countdown is 8 in demo mode and 15 otherwise.
                    TimeToRespawn = IIf(ServerOption.Demo, 8, 15)

                    ' Spell cooldowns are rebuilt as a fresh 43-entry array (indices 0 to 42), so
                    ' every cooldown starts again from its default.
                    SpellCD = Nothing
                    ReDim SpellCD(0 To 42)
                Else
                    GUIWindow(UIEnum.GUI_DEATH).Visible = False
                End If
            Else
                ' For another player's death, the second countdown is set to 8, but only in demo
                ' mode.
                If ServerOption.Demo And Not Player(index).IsAlive() = True Then TimeToRespawn2 = 8
            End If

            ' A living player gets animation 39 at their position, which also runs when the packet
            ' marks a revival.
            If Player(index).IsAlive() Then
                PlayAnimation(39, 0, Player(index).Pos, "", 1, index, 0)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a server console message in green chat. Null or empty strings produce no line.
    ''' </summary>
    Private Sub Packet_ConsoleMessage(ByVal data() As Byte)
        Try
            Dim msg As String

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> 82 Then Exit Sub
                msg = buffer.ReadString(True)
            End Using

            If Not String.IsNullOrEmpty(msg) Then AddText(msg, getColor.Green, Nothing, False, 0)

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one category of player data selected by data_type, using u to pick either a single
    ''' slot or a full refresh.
    ''' </summary>
    Private Sub Packet_PlayerDataType(ByVal data() As Byte)
        Dim index As UShort
        Dim data_type As Byte
        Try
            Dim i, u As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 83 Then ' PlayerData
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                data_type = buffer.ReadByte(True)
                ' u is read for every data type. Only the crafting and pin branches use it, to
                ' choose one entry (u > 0) or all entries (u = 0).
                u = buffer.ReadUShort(True)

                Select Case data_type
                    Case PACKAGE_TYPE.YourPlayerGD
                        Player(index).AmountOfCrafting = buffer.ReadUShort(True)

                        ' With u > 0 only that recipe's active flag follows. Otherwise 255 flags
                        ' are read for recipes 1 to 255.
                        If u > 0 Then
                            PlayerCraft(u).active = buffer.ReadBoolean(True)
                        Else
                            For i = 1 To 255
                                PlayerCraft(i).active = buffer.ReadBoolean(True)
                            Next
                        End If
                    Case PACKAGE_TYPE.YourLocalGD
                        ' Hotbar, inventory and similar local-only data are applied only when the
                        ' packet targets the local player. Otherwise the handler returns before
                        ' reading them.
                        If Not index = MyIndex Then Exit Sub
                        For i = 0 To 63
                            ' Each of the 64 hotbar entries sends its type, and a slot follows
                            ' only when the type is non-zero, so an empty entry takes one byte and
                            ' a filled one takes three.
                            CPlayer.hotbar.allHotbar(i).type = buffer.ReadByte(True)
                            If CPlayer.hotbar.allHotbar(i).type > 0 Then CPlayer.hotbar.allHotbar(i).slot = buffer.ReadUShort(True)
                        Next
                    Case PACKAGE_TYPE.YourSaveGD
                        If Not index = MyIndex Then Exit Sub
                        For i = 1 To 49
                            ' Inventory slots 1 to 49 are each decoded by PlayerInvData, followed
                            ' by two Long values.
                            PlayerInvData(buffer, PlayerInv(i), False)
                        Next

                        For i = 0 To 1
                            PlayerCalaveras(i) = buffer.ReadLong(True)
                        Next

                        ' Pending currency selections and the currency menu are cleared after the
                        ' inventory reload.
                        tmpCurrencyItem = Nothing
                        tmpCurrencyCash = Nothing
                        CurrencyMenu = Nothing
                    Case PACKAGE_TYPE.YourCardGD
                        For i = 1 To 255
                            PlayerCards(i).Level = buffer.ReadUShort(True)
                        Next
                    Case PACKAGE_TYPE.YourEmoticonGD
                        ' Emoji slots 0 to 75 are read. Any positive value also marks that
                        ' emoticon as unlocked. Zero or negative values unlock nothing.
                        For i = 0 To 75
                            PlayerEmoji(i) = buffer.ReadShort(True)
                            If PlayerEmoji(i) > 0 Then Emoticons(PlayerEmoji(i)).Unlocked = True
                        Next
                    Case PACKAGE_TYPE.YourProfessionsGD
                        PlayerProfessionData(buffer, False)
                    Case PACKAGE_TYPE.YourBankGD
                        PlayerBank.slot = buffer.ReadUShort(True)
                        ' The bank item array is resized to the current maximum slot count,
                        ' keeping existing entries, before slots 1 to that maximum are read.
                        ReDim Preserve PlayerBank.Item(GetMaxBankSlots())
                        For i = 1 To GetMaxBankSlots()
                            PlayerBankData(buffer, i, False)
                        Next
                    Case PACKAGE_TYPE.YourPinGD
                        ' A single pin update (u > 0) also posts a side-log notice naming the
                        ' pin's item. A full refresh reads 51 flags (0 to 50) with no notice.
                        If u > 0 Then
                            PlayerPin(u) = buffer.ReadBoolean(True)
                            CreateRightLog(GetText(289, GetItemName(Pins(u).Item, 0)), GetText(287, Nothing), 5, Pins(u).Item)
                        Else
                            For i = 0 To 50
                                PlayerPin(i) = buffer.ReadBoolean(True)
                            Next
                        End If
                    Case PACKAGE_TYPE.YourStoreGD
                        ' Store slots 0 to 4 each carry an item followed by its price. The values
                        ' go into PlayerStoreData and are also placed into PlayerStore.List.
                        For i = 0 To 4
                            PlayerInvData(buffer, PlayerStoreData(i).item, False)
                            PlayerStoreData(i).price = buffer.ReadUInteger(True)
                            PlayerStore.List(i).item = PlayerStoreData(i).item.Copy()
                            PlayerStore.List(i).price = PlayerStoreData(i).price
                        Next
                End Select

            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        ' This line is outside the Try, so it runs after a caught exception too. The early Exit
        ' Sub paths return before reaching it.
        LoadingStrings = String.Format("load game-data-Type #{0}", data_type)
    End Sub

    ''' <summary>
    ''' Adds, refreshes or removes a buff for a player. Only the local player's PlayerBuffs slots (1
    ''' to 15) are tracked here; other players just have the buff flag toggled.
    ''' </summary>
    Public Sub Packet_BuffInfo(ByVal data() As Byte)
        Dim newBuff As New modPlayer.PlayerBuffsRec
        Dim s As Byte

        Try
            Dim index As UShort
            Dim isCasting As Boolean
            Dim buffyType As Byte
            Dim i As Integer

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 84 Then ' Buff
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                isCasting = buffer.ReadBoolean(True)
                buffyType = buffer.ReadByte(True)

                ' Spell id, timer and vital follow only when the buff is being applied. A removal
                ' packet ends after the buff type.
                If isCasting Then
                    newBuff.spellId = buffer.ReadUShort(True)
                    newBuff.Timer = buffer.ReadInteger(True)
                    newBuff.Vital = buffer.ReadInteger(True)
                End If
            End Using

            If isCasting Then
                If index = MyIndex Then
                    ' An existing slot is reused when it has the same buff type and its spell has
                    ' the same ClassReq as the new spell. s stays 0 when no slot matches.
                    For i = 1 To 15 Step 1
                        If PlayerBuffs(i).Type = buffyType Then
                            If Spell(PlayerBuffs(i).spellId).ClassReq = Spell(newBuff.spellId).ClassReq Then
                                s = i
                                Exit For
                            End If
                        End If
                    Next

                    ' A matched slot is overwritten in place, so a same-type buff from the same
                    ' class requirement replaces the old one instead of stacking.
                    If s > 0 Then
                        PlayerBuffs(s).Type = buffyType
                        PlayerBuffs(s).spellId = newBuff.spellId
                        PlayerBuffs(s).Timer = newBuff.Timer
                        PlayerBuffs(s).Vital = newBuff.Vital
                    Else
                        ' Without a match, the first slot whose type is None is filled. If all 15
                        ' slots are taken, the buff is not recorded locally.
                        For i = 1 To 15 Step 1
                            If PlayerBuffs(i).Type = BuffType.None Then
                                PlayerBuffs(i).Type = buffyType
                                PlayerBuffs(i).spellId = newBuff.spellId
                                PlayerBuffs(i).Timer = newBuff.Timer
                                PlayerBuffs(i).Vital = newBuff.Vital
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' The player's buff flag is set for any index, whether or not a local slot was
                ' found.
                SetPlayerBuff(index, buffyType, True)
            Else
                If index = MyIndex Then
                    ' For the local player, only the first slot of that type is cleared together
                    ' with the flag. If no slot holds the type, SetPlayerBuff is not called.
                    For i = 1 To 15 Step 1
                        If PlayerBuffs(i).Type = buffyType Then
                            SetPlayerBuff(index, buffyType, False)
                            PlayerBuffs(i) = Nothing
                            Exit For
                        End If
                    Next
                Else
                    ' Other players have only the buff flag turned off.
                    Player(index).SetBuff(buffyType, False)
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a spell-cast animation for a player, replacing the animation id when the equipped
    ''' weapon is a hammer or pickaxe tool.
    ''' </summary>
    Private Sub Packet_SpellAnim(ByVal data() As Byte)
        Dim index, anim As UShort
        Try
            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 85 Then ' SpellAnim
                Else
                    Exit Sub
                End If

                index = buffer.ReadUShort(True)
                anim = buffer.ReadUShort(True)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        ' The range check and the state update run after the Try. If reading fails, index and anim
        ' keep whatever values they had, and NotValid decides whether to continue.
        If NotValid(index, MAX_PLAYERS) Then Exit Sub
        With Player(index)
            .SpellBuffer.SpellBoom = True
            .SpellBuffer.SpellTimer = GetTickCount()
            .SpellBuffer.SpellAnimNum = anim

            ' The tool type of the equipped weapon picks the animation: Hammer gives 13, Pickaxe
            ' gives 14, and anything else uses the id from the packet.
            Select Case Item(Player(index).GetEquipmentId(Equipment.Weapon)).Tool
                Case ToolType.Hammer
                    .SpellBuffer.SpellAnim = 13
                Case ToolType.Pickaxe
                    .SpellBuffer.SpellAnim = 14
                Case Else
                    .SpellBuffer.SpellAnim = anim
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Shows a combat or system message, either as a direct string or as a localised text id with
    ''' arguments, in the log or in chat.
    ''' </summary>
    Private Sub Packet_BattleMsg(ByVal data() As Byte)
        Dim lineCount As Integer
        Try
            Dim msg As String
            Dim color As SFML.Graphics.Color
            Dim lang As Lang
            Dim t As String = ""
            Dim index As Integer
            Dim sArgs() As String
            Dim argNum As Byte

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 86 Then ' BattleMsg
                Else
                    Exit Sub
                End If

                lang = buffer.ReadShort(True)
                msg = buffer.ReadString(True)
                color = ConvStringToRGBA(buffer.ReadString(True))

                ' For any language id other than Custom, the sent string is replaced by localised
                ' text, and an argument count and a display mode follow in the packet.
                If Not lang = Lang.Custom Then
                    index = buffer.ReadInteger(True)

                    ' index is the highest argument position, so index 2 reads three strings. -1
                    ' means the text has no arguments.
                    If index > -1 Then
                        ' An argument index at or above the packet's byte length cannot fit in the
                        ' data, so the message is dropped.
                        If index >= data.Length Then Exit Sub
                        sArgs = New String(index) {}

                        For i As Integer = 0 To index
                            sArgs(i) = buffer.ReadString(True)
                        Next

                        msg = GetText(lang, sArgs)
                    Else
                        msg = GetText(lang, Nothing)
                    End If

                    ' argNum is read only on the localised path. Custom messages keep argNum at 0
                    ' and always go to the log.
                    argNum = buffer.ReadByte(True)
                End If
            End Using

            ' argNum 0 sends the message to the log. Any other value sends it to chat after
            ' wrapping.
            If argNum = 0 Then
                CreateLogMsg(msg, color)
            Else
                ' WrapChat wraps at a width of 300, returns the first line, puts the remainder in
                ' t, and reports the extra line count in lineCount.
                msg = WrapChat(msg, 300, t, lineCount, 13)

                ' Messages that wrap beyond one extra line are dropped. One extra line is shown as
                ' a second, left-trimmed chat entry.
                If lineCount > 1 Then Exit Sub
                AddText(msg, color, Nothing, False, 0)
                If lineCount > 0 AndAlso Not IsNothing(t) Then AddText(LTrim(t), color, Nothing, False, 0)
            End If

            ' The forge congratulation text also plays the forge sound after it is shown.
            Select Case lang
                Case Lang.forge_Congratulations
                    PlaySound("forge_5.wav")
            End Select

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns an NPC's facing and launches up to five of its projectiles from the NPC's current
    ''' position.
    ''' </summary>
    Private Sub Packet_NPCProjectil(ByVal data() As Byte)
        Try
            Dim index, npcProjectilNum As Integer
            ' The temporary array spans 0 to 5, but only slots 1 to 5 are copied to the NPC below.
            Dim NpcProjectil(5) As NPCProjectilRec
            Dim dir As Byte

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 87 Then ' NpcProjectil
                Else
                    Exit Sub
                End If

                index = buffer.ReadByte(True)
                dir = buffer.ReadByte(True)

                ' Mode 0 carries one projectile entry and mode 1 carries four. Each entry is a
                ' slot byte, a projectile number and a direction. Other modes carry none.
                Select Case buffer.ReadByte(True)
                    Case 0
                        npcProjectilNum = buffer.ReadByte(True)
                        NpcProjectil(npcProjectilNum).num = buffer.ReadUShort(True)
                        NpcProjectil(npcProjectilNum).Direction = buffer.ReadByte(True)
                    Case 1
                        For i As Byte = 0 To 3
                            npcProjectilNum = buffer.ReadByte(True)
                            NpcProjectil(npcProjectilNum).num = buffer.ReadUShort(True)
                            NpcProjectil(npcProjectilNum).Direction = buffer.ReadByte(True)
                        Next
                End Select

            End Using

            With MapNpc(index)
                ' The movement offsets and the Moving flag reset only when the facing changes, so
                ' an NPC that keeps its direction keeps its current motion.
                If dir <> MapNpc(index).dir Then
                    .dir = dir
                    .XOffset = 0
                    .YOffset = 0
                    .Moving = 0
                End If

                ' Slots with projectile number 0 are skipped, so entries the packet did not fill
                ' leave the NPC's existing projectiles alone.
                For i As Integer = 1 To 5
                    If NpcProjectil(i).num > 0 Then
                        With .ProjecTil(i)
                            .num = NpcProjectil(i).num
                            .Direction = NpcProjectil(i).Direction

                            ' Direction is mirrored the same way as for player projectiles: Up and
                            ' Down swap, and Left and Right swap.
                            Select Case .Direction
                                Case DirectionType.Up : .Direction = DirectionType.Down
                                Case DirectionType.Down : .Direction = DirectionType.Up
                                Case DirectionType.Left : .Direction = DirectionType.Right
                                Case DirectionType.Right : .Direction = DirectionType.Left
                            End Select

                            .X = MapNpc(index).Pos.x
                            .Y = MapNpc(index).Pos.y
                            ' The origin and current position both start at the NPC's tile, and
                            ' Launched marks the projectile active.
                            .stateX = .X
                            .stateY = .Y
                            .Launched = True
                        End With
                    End If
                Next
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Plays a sound file named by the server.
    ''' </summary>
    Private Sub Packet_MapSound(ByVal data() As Byte)
        Try
            Dim index As UShort

            Using buffer As New ByteBuffer()
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) = 88 Then ' MapSound
                Else
                    Exit Sub
                End If

                ' The map index must be read first because the sound name comes after it in the
                ' packet.
                index = buffer.ReadUShort(True)

                PlaySound(buffer.ReadString(True))
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
End Module

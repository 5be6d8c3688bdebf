' Decodes server-to-client packets for chat messages, map items, NPCs, spells, resources,
' experience, sprites and animations. Most handlers copy the raw bytes into a ByteBuffer, read a
' leading Long packet id, and leave quietly if it is not the ServerPackets value they expect. They
' then read the payload fields in a fixed order that must match the order the server wrote them,
' because one extra or missing read misaligns everything after it. Decoded values go into shared
' client state (MapItem, MapNpc, MapResource, Player, spell slots, ping and experience globals) or
' are passed to chat, log, number-popup and animation routines. Definition packets for items,
' NPCs, shops, spells, resources and animations hand the buffer to shared *Data routines that
' parse the record body.
Option Explicit On

Imports SFML.Audio
Imports SFML.Graphics
Imports Newtonsoft.Json

Partial Module modHandleData

    ''' <summary>
    ''' Shows a server-wide message in one of three places, chosen by its first payload byte: 0 goes
    ''' to the chat text, 1 to a log message, and 2 to a server announcement. Any other type value
    ''' is read and then dropped.
    ''' </summary>
    Private Sub Packet_GlobalMessage(data As Byte())

        Try

            Dim text As String
            Dim color As String
            Dim stringid As Short
            Dim msgtype As Byte

            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                ' Reading the id also moves the read position past it, so the reads below start at
                ' the payload.
                If Buffer.ReadLong() <> ServerPackets.SGlobalMsg Then Exit Sub

                msgtype = Buffer.ReadByte()
                stringid = Buffer.ReadShort()
                text = Buffer.ReadString()
                color = Buffer.ReadString()
            End Using

            ' A string id of -1 or lower means the text arrived ready to show. Otherwise the id is
            ' looked up in the language table with the sent text as its only parameter. For
            ' example, id 12 with text "Bob" becomes GetText(12, {"Bob"}).
            If stringid > -1 Then text = modLanguage.GetText(stringid, {text})

            If msgtype = 0 Then
                Call AddText(text, ConvStringToRGBA(color))
            ElseIf msgtype = 1 Then
                Call CreateLogMsg(text, ConvStringToRGBA(color))
            ElseIf msgtype = 2 Then
                Call CreateServerAnnouncement(text)
            End If

        Catch ex As Exception

            ' This handler shows failures in a message box, while several others below only pass
            ' the exception to GetExceptionInfo.
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Adds a player chat line that is either a literal string or a localized text id with
    ''' parameters. It can carry an optional linked inventory item and ends with a message type byte
    ''' that goes to AddToChat.
    ''' </summary>
    Private Sub Packet_PlayerMessage(data As Byte())
        Dim tmpMessage As String
        Dim plntHeader As Integer
        Dim Color As Color
        Dim msgtype As Byte

        Dim param() As String
        Dim pcount As SByte

        Dim linked As Boolean = True
        Dim item As clsItem.InventorySlot
        ' The slot starts out empty, so AddToChat always receives an item object, even when the
        ' packet carries no link.
        item = New clsItem.InventorySlot
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SPlayerMsg Then Exit Sub

                ' Select Case compares the flag with linked, which is True. True therefore means a
                ' ready string follows, and False means a text id, a parameter count and the
                ' parameters follow.
                Select Case Buffer.ReadBoolean()
                    Case linked
                        tmpMessage = Buffer.ReadString()

                    Case Else
                        plntHeader = Buffer.ReadShort()
                        pcount = Buffer.ReadSByte()

                        ' The sent value is the highest parameter index, not a count. A value of 2
                        ' sizes param to 0..2 and reads three strings, while -1 means no
                        ' parameters, so Nothing is passed to GetText.
                        If pcount > -1 Then
                            ReDim param(pcount)
                            For i As Integer = 0 To pcount
                                param(i) = Buffer.ReadString()
                            Next
                            tmpMessage = modLanguage.GetText(plntHeader, param)
                        Else
                            tmpMessage = modLanguage.GetText(plntHeader, Nothing)
                        End If
                End Select

                Color = ConvStringToRGBA(Buffer.ReadString())

                ' The item block exists only when this flag is set. Its enhancement data is read
                ' only when GetItemInt reports an Enhancement value above zero for that item id:
                ' one count byte, then six UShort upgrades at indexes 0 to 5. The client's item
                ' data must agree with the server here, or the message type byte is read from the
                ' wrong place.
                If Buffer.ReadBoolean Then
                    item = New clsItem.InventorySlot
                    item.id = Buffer.ReadUShort
                    If GetItemInt(item.id, MyItemInt.Enhancement) > 0 Then
                        item.enhancement.count = Buffer.ReadByte
                        ReDim item.enhancement.upgrade(5)
                        For i = 0 To 5
                            item.enhancement.upgrade(i) = Buffer.ReadUShort
                        Next
                    End If
                End If

                msgtype = Buffer.ReadByte

            End Using

            Call AddToChat("", tmpMessage, Color, , item, msgtype)

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Private Sub Packet_MapMessage(data As Byte())

        Try
            Using buffer = New ByteBuffer()
                buffer.WriteBytes(data)
                If buffer.ReadLong() <> ServerPackets.SMapMsg Then Exit Sub

                ' A map message is one string, always drawn in the default colour dfColor.
                AddText(buffer.ReadString(), dfColor)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    '::::::::::::::::::::::::::::::::::::::::::
    '::  Place items and gold on the floor
    '::::::::::::::::::::::::::::::::::::::::::
    Private Sub Packet_SpawnItem(data As Byte())

        Dim i As Long = 0

        Dim itemNum As UShort
        Dim itemNum2 As Long
        Dim createby As Boolean
        Dim pos As Vector2 = New Vector2(0, 0)
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SSpawnItem Then Exit Sub

                ' The high index is read before the slot fields, so it is updated even when the
                ' packet leaves early below.
                MapItems_HighIndex = Buffer.ReadByte()

                itemNum2 = Buffer.ReadByte()
                itemNum = Buffer.ReadUShort()
                ' Slot 0 is rejected, so MapItem index 0 is never written by this handler.
                If itemNum2 = 0 Or itemNum2 > 255 Then Exit Sub

                With MapItem(itemNum2)
                    ' An item number of 0 clears the slot. Any other number fills it with the
                    ' owner index, value, tile position and a Timer of 4.
                    If itemNum > 0 Then
                        .Item.num = itemNum
                        .pIndex = Buffer.ReadUShort()
                        .Item.value = Buffer.ReadInteger()
                        .pos = New Vector2(Buffer.ReadUShort(), Buffer.ReadUShort())
                        .Timer = 4
                        pos = New Vector2(.pos.x, .pos.y)
                        ' A zero coordinate leaves X2/XTmr or Y2/YTmr as they were. A non-zero
                        ' coordinate becomes the target and sets its timer to 32.
                        If pos.x <> 0 Then
                            .X2 = pos.x
                            .XTmr = 32
                        End If
                        If pos.y <> 0 Then
                            .Y2 = pos.y
                            .YTmr = 32
                        End If
                        ' In a party, the loop leaves early if the owner is a member and item
                        ' sharing is on. For example, with shareItems on and the owner as member
                        ' 2, it exits at i = 2 and no timer is set. If it reaches i = 4 without
                        ' such a match, the item is marked as belonging to someone else. With
                        ' shareItems off, no member matches, so that mark is always set.
                        If Party.Leader > 0 Then
                            For i = 1 To 4
                                If Party.Member(i).index = .pIndex And Party.shareItems Then
                                    Exit For
                                End If
                                If i = 4 Then
                                    createby = True
                                End If
                            Next
                        Else
                            ' Without a party, only items owned by another player get the
                            ' ownership timer.
                            If .pIndex <> MyIndex Then
                                createby = True
                            End If
                        End If
                        If createby Then
                            ' The item is held for its owner until 35000 ticks past the current
                            ' GetTickCount value.
                            .pTimer = GetTickCount() + 35000
                        End If
                    Else
                        If itemNum2 > 0 Then
                            ClearMapItem(itemNum2)
                        End If
                    End If

                End With
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    Public Sub Packet_UpdateItem(ByVal data() As Byte)

        Dim itemNum As UShort
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateItem Then Exit Sub

                itemNum = Buffer.ReadUShort()

                ' ItemData parses the rest of the record for the item number just read.
                ItemData(Buffer, itemNum)

            End Using
            ' The pending currency-menu state is cleared only after ItemData returns. An exception
            ' skips this reset.
            tmpCurrencyItem = 0
            tmpCurrencyCash = False
            CurrencyMenu = 0

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try

    End Sub

    ''''''''''''''
    '' *** NPCs *** ''
    ''''''''''''''
    Public Sub Packet_SpawnNPC(ByVal data() As Byte)

        Dim mapNpcNum As UShort
        Dim i As Byte

        Dim jn As Boolean
        Try

            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SSpawnNpc Then Exit Sub

                ' The slot number indexes MapNpc directly, with no range check here.
                mapNpcNum = Buffer.ReadUShort()

                With MapNpc(mapNpcNum)
                    .Num = Buffer.ReadUShort()
                    .Pos = New Vector2(Buffer.ReadUShort(), Buffer.ReadUShort())
                    .dir = Buffer.ReadByte()
                    .HPSetTo = Buffer.ReadLong()

                    ' Only vitals 1 through Vital_Count - 1 are sent, so Vital(0) keeps whatever
                    ' it held before.
                    For i = 1 To (Vitals.Vital_Count - 1)
                        .Vital(i) = Buffer.ReadLong()
                    Next i

                    ' The NPC high index sits in the middle of the record, so it must be read here
                    ' to keep the later reads aligned.
                    MapNpc_HighIndex = Buffer.ReadByte()

                    jn = Buffer.ReadBoolean()
                    ' Offsets, movement and buffs are reset so a respawned slot does not inherit
                    ' motion or statuses from the NPC that held it before.
                    .XOffset = 0
                    .YOffset = 0
                    .Moving = 0
                    .buffs.status.Clear()
                    If jn = True Then
                        ' When the join flag is set, a spawn animation locked to this slot plays:
                        ' 104 for NPC number 153, and 76 for every other NPC.
                        PlayAnimation(IIf(.Num = 153, 104, 76), 0, .Pos, "", 2, mapNpcNum)
                    End If
                End With

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''''''''''''''''
    '' *** NPC Death reports *** ''
    ''''''''''''''''
    Public Sub Packet_NpcDead(ByVal data() As Byte)

        ' The slot is sent as a Byte, unlike SpawnNPC, which sends a UShort.
        Dim mapNpcNum As Byte
        Dim KillAnimationNum As Integer
        Dim event_trig As Integer
        Dim dead_num As Integer
        Dim dead_pos As Vector2 = New Vector2(0, 0)
        Try
            Dim achievementName As String
            Dim statName As String
            Dim EventFinished As String

            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SNpcDead Then Exit Sub

                mapNpcNum = Buffer.ReadByte()
                dead_num = Buffer.ReadUShort()
                KillAnimationNum = Buffer.ReadUShort()
                ' The death position is sent as two bytes. It places both the kill animation and
                ' the script text popup below.
                dead_pos = New Vector2(Buffer.ReadByte(), Buffer.ReadByte())
                event_trig = Buffer.ReadUShort()
                EventFinished = Buffer.ReadString()
            End Using


            If KillAnimationNum > 0 Then
                PlayAnimation(KillAnimationNum, 0, dead_pos)
            End If

            ' A non-zero event trigger overwrites inEvent.Count, and zero leaves it unchanged.
            If event_trig > 0 Then inEvent.Count = event_trig

            ' The slot is cleared only after the whole payload has been read.
            Call ClearMapNpc(mapNpcNum)
            ' Steam progress is sent only when the name string from the packet equals the local
            ' player's name. NPC numbers 2, 4, 5, 7, 70, 91 and 186 count toward one achievement
            ' and stat pair, and every other NPC counts toward the generic monster pair.
            If IsSteam And Player(MyIndex).GetName = EventFinished Then
                Select Case dead_num
                    Case 2, 4, 5, 7, 70, 91, 186
                        achievementName = "AW_GUMBYKILL100K"
                        statName = "stat_gumbycount"

                    Case Else
                        achievementName = "AW_MONSTERKILL"
                        statName = "stat_monstercount"

                End Select
                GiveAchievement(New Tuple(Of String, String)(achievementName, statName))
            End If

            ' Npc(dead_num) is read after the map slot is cleared, because it is the NPC
            ' definition rather than the map slot.
            If Npc(dead_num).behaviour = NpcRec.NpcBehaviour.script Then
                CreateNumber(GetText(679, Nothing), getColor.Green, 0, dead_pos)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Public Sub Packet_UpdateNPC(ByVal data() As Byte)

        Dim npcNum As Integer
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateNpc Then Exit Sub

                ' The index variable is handed to CheckPacket first and then to NpcData, which
                ' parses the NPC record from the same buffer. Shop, spell, resource and animation
                ' updates below follow the same two-step pattern.
                CheckPacket(Buffer, npcNum)
                NpcData(Buffer, npcNum)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Public Sub Packet_UpdateShop(data() As Byte)
        Dim shopNum As Integer
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateShop Then Exit Sub

                CheckPacket(Buffer, shopNum)
                ShopData(Buffer, shopNum)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Public Sub Packet_UpdateSpell(data() As Byte)
        Dim spellnum As Integer
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateSpell Then Exit Sub

                CheckPacket(Buffer, spellnum)
                SpellData(Buffer, spellnum)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    '::::::::::::::::::
    '::  Player Spells
    '::::::::::::::::::
    Public Sub Packet_Spells(ByVal data() As Byte)

        Dim bla As UShort
        Dim spellnum As UShort
        Dim PolymorphSpells As Boolean
        Try

            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SSpells Then Exit Sub

                ' The flag picks the log text used for a newly gained spell, and spellnum is 0
                ' when the packet only refreshes the slots.
                PolymorphSpells = Buffer.ReadBoolean()
                spellnum = Buffer.ReadUShort()

                ' All 42 slots are always sent. Each one is a UShort, a UInteger and a Boolean in
                ' that order, passed straight to SetPlayerSpell.
                For bla = 1 To 42
                    SetPlayerSpell(bla, Buffer.ReadUShort(), Buffer.ReadUInteger(), Buffer.ReadBoolean())
                Next
            End Using

            ' For a new spell, a right-side log shows its name with text 405 when the flag is set
            ' or text 187 otherwise. The sound comes from the spell animation, or from the cast
            ' animation if there is no spell animation.
            If spellnum > 0 Then
                If PolymorphSpells Then
                    CreateRightLog(modLanguage.GetSpellName(spellnum), modLanguage.GetText(405, Nothing), 1, Spell(spellnum).Icon)
                Else
                    CreateRightLog(modLanguage.GetSpellName(spellnum), modLanguage.GetText(187, Nothing), 1, Spell(spellnum).Icon)
                End If
                If Spell(spellnum).SpellAnim > 0 Then
                    PlaySound(Animation(Spell(spellnum).SpellAnim).Sound)
                ElseIf Spell(spellnum).CastAnim > 0 Then
                    PlaySound(Animation(Spell(spellnum).CastAnim).Sound)
                End If
                signalSkill = True
            End If

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try
        ' This is set after the Try block, so it runs even when parsing failed.
        LoadingStrings = "load player-Spells"

    End Sub

    Public Sub Packet_PlayerTimer(ByVal data() As Byte)
        Dim Onoff As Byte
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.PlayerTimer Then Exit Sub
                ServerTimer = Buffer.ReadInteger
                Onoff = Buffer.ReadByte()
            End Using

            ' A zero flag leaves TravelActive as it was, so this packet can turn travel on but
            ' never off. The server timer is updated either way.
            If Onoff > 0 Then
                TravelActive = Onoff
                ' Turning the timer on also clears the tutorial when it is at step 23.
                If tutorialIndex = 23 Then ClearTutorial()
            End If
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    Private Sub Packet_ResourceCache(ByVal data() As Byte)

        Dim I As Integer
        Try

            ' Resource caches are ignored while the map editor is open, so the editor's resource
            ' data is not overwritten.
            If InMapEditor Then Exit Sub

            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SResourceCache Then Exit Sub

                ' The value sent is the highest index, not a count. A value of 3 makes the loop
                ' read four records of four bytes each, 16 bytes in all.
                Resource_Index = Buffer.ReadUShort()
                ' Resources_Init stays False while the array is being filled. It becomes True only
                ' after every record has been read.
                Resources_Init = False
                ' Check for no resources
                If Resource_Index > 0 Then
                    ' ReDim Preserve keeps fields this loop does not write, such as fall state, on
                    ' entries that already existed.
                    ReDim Preserve MapResource(Resource_Index)

                    For I = 0 To Resource_Index
                        MapResource(I).ResourceState = Buffer.ReadByte()
                        MapResource(I).X = Buffer.ReadByte()
                        MapResource(I).Y = Buffer.ReadByte()
                        MapResource(I).Shadow = Buffer.ReadByte()

                    Next

                    Resources_Init = True
                Else
                    ' With no resources, the array is reset to two empty entries and
                    ' Resources_Init remains False.
                    ReDim MapResource(1)

                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try

    End Sub

    Private Sub Packet_UpdateResource(ByVal data() As Byte)

        Dim resourcenum As Integer
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateResource Then Exit Sub

                CheckPacket(Buffer, resourcenum)
                ResourceData(Buffer, resourcenum)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    Private Sub Packet_Ping(ByVal data() As Byte)

        ' This packet has no payload to read. Its arrival alone ends the measurement.
        Try
            ' Get the end time
            PingEnd = GetTickCount()

            ' Get the current ping
            Ping = PingEnd - PingStart
            CanGetPing = True

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try

    End Sub

    '::::::::::::::::::::::::::
    '::  Blitting Text Popups
    '::::::::::::::::::::::::::
    Private Sub Packet_ActionMessage(ByVal data() As Byte)
        Dim Color As Color
        Dim MessageSkin As Byte
        Dim msg As String = ""
        Dim actiontext As String = ""
        Dim type As Byte
        Dim displayType As Byte
        Dim pos As Vector2 = New Vector2(0, 0)
        Dim crittarget As Boolean
        Dim crittype As Byte
        Dim checktarget As UShort
        Dim checktype As UShort
        Dim animproj As Byte
        Dim DamageHPMP As Integer
        Dim textLength As Integer
        Dim y As Long
        Dim x As Long
        Try
            ' Shows a floating combat text or number. Depending on the target kind, it can also
            ' update resource fall state, NPC hit offsets, critical-hit effects and projectiles.
            Using Buffer = New ByteBuffer
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SActionMsg Then Exit Sub
                crittype = Buffer.ReadByte
                checktarget = Buffer.ReadUShort
                checktype = Buffer.ReadUShort
                actiontext = Buffer.ReadString
                pos = New Vector2(Buffer.ReadByte(), Buffer.ReadByte())
                msg = Buffer.ReadString()
                type = Buffer.ReadByte()
                displayType = Buffer.ReadByte()
                crittarget = Buffer.ReadBoolean
                animproj = Buffer.ReadByte()
                DamageHPMP = Buffer.ReadByte()

            End Using
            ' The msg string holds the colour, not the text shown. The text comes from actiontext.
            Color = ConvStringToRGBA(msg)

            If animproj > 0 Then
                ' A non-zero projectile value clears that projectile for the index in checktype.
                ClearProjectil(checktype, animproj)
            End If

            Select Case crittype
                Case TargetType.Player
                    If crittarget Then
                        criticalTarget = checktarget
                    End If
                Case TargetType.Resource
                    ' Resource indexes outside the cache end the handler here, so no text is
                    ' shown.
                    If NotValid(checktarget, Resource_Index) Then Exit Sub
                    ' For resources, checktype holds the fall direction. A resource in the Death
                    ' state starts falling and plays the fall sound, while any other state only
                    ' resets HitWood.
                    MapResource(checktarget).FallDir = checktype

                    If (MapResource(checktarget).ResourceState = ResourceState.Death) Then
                        MapResource(checktarget).FallAngle = 1
                        PlaySound("tree_fall.wav")
                    Else
                        MapResource(checktarget).HitWood = 0
                    End If
                Case TargetType.Npc
                    If checktype > 0 Then
                        ' checktype is used as the attacking player's index, and that player's
                        ' damage skin styles the number.
                        MessageSkin = Player(checktype).DamageSkin
                    End If
                    ' Only HP damage sets the NPC's hit offset type and turns it on.
                    If DamageHPMP = Vitals.HP Then
                        MapNpc(checktarget).Offset.Type = DamageHPMP
                        MapNpc(checktarget).Offset.Toggle = True
                    End If

            End Select

            ' A critical hit always turns the text magenta. The screen shake, the critical
            ' position record and the sound happen only when the attacker is the local player.
            If crittarget Then
                Color = getColor.Magenta
                If checktype = MyIndex Then
                    criticalType = crittype
                    criticalX = pos.x
                    criticalY = pos.y
                    showEarthQuake = 1
                    Timer(3) = 0
                    PlaySound("critical01.wav")
                End If
            End If
            ' For a Byte, Nothing compares as 0, so any case that set no skin falls back to the
            ' Normal damage skin.
            If MessageSkin = Nothing Then
                MessageSkin = Damageskin.Normal
            End If
            Select Case displayType
                Case 2
                    ' The amount is split into a third and the rest, drawn 5 pixels above and
                    ' below the tile's pixel position (tile times 32). For example, "100" gives y
                    ' = 33, because 33.33 is rounded when stored in a Long, and x = 67.
                    If IsNumeric(actiontext) Then
                        y = (Val(actiontext) / 3)
                        x = Val(actiontext) - y

                        If y >= 0 Then
                            textLength = Len(y.ToString)
                            CreateNumber(y.ToString, Color, type, New Vector2(pos.x * 32, pos.y * 32 - 5), True, MessageSkin)
                        End If
                        If x >= 0 Then
                            textLength = Len(x.ToString)
                            CreateNumber(x.ToString, Color, type, New Vector2(pos.x * 32, pos.y * 32 + 5), True, MessageSkin)
                        End If
                    End If
                ' The same split is used here, but both numbers are drawn at the tile position
                ' with skin 3. Non-numeric text goes through Val as 0, so "0" is drawn twice.
                Case Enum_Target.NpcTarget
                    y = Val(actiontext)
                    y = (y / 3)
                    x = Val(actiontext) - y
                    If y >= 0 Then
                        textLength = Len(x.ToString)
                        CreateNumber(x.ToString, Color, type, pos, , 3)
                    End If
                    If x >= 0 Then
                        textLength = Len(y.ToString)
                        CreateNumber(y.ToString, Color, type, pos, , 3)
                    End If
                Case Else
                    ' Numeric text uses the chosen damage skin, and anything else is drawn with
                    ' the Text skin.
                    textLength = Len(actiontext)
                    If IsNumeric(actiontext) Then
                        CreateNumber(Val(actiontext), Color, type, pos, , MessageSkin)
                    Else
                        CreateNumber(actiontext, Color, type, pos, , DamageSkin.Text)
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    '::::::::::::::::::
    '::  Player EXP
    '::::::::::::::::::
    Private Sub Packet_PlayerExp(ByVal data() As Byte)

        '' Temporary variables
        Dim expRollover As ULong
        Dim I As UShort
        Dim nextlvlexp As ULong

        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SPlayerEXP Then Exit Sub

                ' The max-level star fields are present only when the sent level equals
                ' MAX_LEVELS. Reading them in any other case would misalign the next-level
                ' experience value.
                I = Buffer.ReadUShort()
                expRollover = Buffer.ReadULong()
                If I = MAX_LEVELS Then
                    PlayerStars = Buffer.ReadUShort()
                    PlayerStarsCount = Buffer.ReadByte()
                    PlayerStarsClaimed = Buffer.ReadBoolean()
                End If
                nextlvlexp = Buffer.ReadULong()
            End Using

            ' A change in the experience needed for the next level while the one-minute tracker is
            ' running stops the tracker and reports progress. For example, with TNL 1000 and
            ' ExpPerMinute 750, the message says 250 exp, 25%.
            If TNL > 0 And TNL <> nextlvlexp Then
                If ExpPerMinuteActive Then
                    ExpPerMinuteActive = False
                    ExpPerMinuteTimer = 0
                    AddText($"You've collected {TNL - ExpPerMinute}({Math.Truncate(Convert.ToDouble((TNL - ExpPerMinute) / 100) / (TNL / 100) * 100 * 100) / 100}%) exp in a minute.", getColor.Yellow)
                End If
            End If

            TNL = nextlvlexp
            PlayerExperience = expRollover

            ' A zero next-level value is stored as 1, so TNL is never left at zero after this
            ' handler.
            If TNL = 0 Then TNL = 1

        Catch ex As Exception
            GetExceptionInfo(ex)

        End Try
        LoadingStrings = "load player-Exp"

    End Sub

    Private Sub Packet_PlayerSprite(data() As Byte)

        Dim Index As UInt16
        Dim Sprite As UInt16
        Dim PolymorphSprite As UInt16

        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SPlayerSprite Then Exit Sub
                Index = Buffer.ReadUShort()
                Sprite = Buffer.ReadUShort()
                PolymorphSprite = Buffer.ReadUShort()
            End Using

            ' The index comes straight from the packet without a range check. The sprite and
            ' polymorph sprite are set, then animation 77 plays locked to that player with lock
            ' type 1.
            With Player(Index)
                Player(Index).SetSprite(Sprite)
                Player(Index).SetPolymorph(PolymorphSprite)
                PlayAnimation(77, 0, .Pos, "", 1, Index)
            End With

        Catch ex As Exception
            GetExceptionInfo(ex)

        End Try


    End Sub

    Private Sub Packet_UpdateAnimation(ByVal data() As Byte)

        Dim animationNum As Integer
        Try
            Using Buffer = New ByteBuffer()
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SUpdateAnimation Then Exit Sub
                CheckPacket(Buffer, animationNum)
                AnimationData(Buffer, animationNum)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)

        End Try

    End Sub

    Private Sub Packet_Animation(ByVal data() As Byte)
        Dim TempIndex As Integer
        Dim target As UShort
        Dim lockIndex As UInt16
        Dim lockParam As UInt16
        Dim AnimationName As String
        Dim lockType As Byte
        Dim pos As Vector2 = New Vector2(0, 0)

        Try

            Using Buffer = New ByteBuffer
                Buffer.WriteBytes(data)
                If Buffer.ReadLong() <> ServerPackets.SAnimation Then Exit Sub

                TempIndex = Buffer.ReadUShort()
                target = Buffer.ReadUShort()

                pos = New Vector2(Buffer.ReadUShort(), Buffer.ReadUShort())
                AnimationName = Buffer.ReadString()
                lockType = Buffer.ReadByte()
                lockIndex = Buffer.ReadUShort()
                lockParam = Buffer.ReadUShort()

            End Using

            ' The fields are read in the same order as PlayAnimation's parameters and passed on
            ' after the buffer is disposed.
            PlayAnimation(TempIndex, target, pos, AnimationName, lockType, lockIndex, lockParam)

        Catch ex As Exception
            GetExceptionInfo(ex)

        End Try

    End Sub

End Module

' Decodes a group of server packets for the client. Each handler copies the raw bytes into a
' ByteBuffer, checks that the leading packet id matches the expected ServerPackets value, then
' reads fields in a fixed order into module-level client state: demo class choice, fishing, server
' modifiers, player status, block list, and the item and cash shop tables. Every read moves the
' buffer forward, so the read order must match the order in which the fields were written. Some
' handlers pass the open buffer to shared parsers (ProfessionData, CashShopData, ItemData,
' RandomItemData), which go on reading from the current position. Each handler catches its own
' exceptions; some show a message box, others only call GetExceptionInfo.
Imports System.Threading
Imports SFML.Graphics
Imports SFML.System
Imports dso_client_lib
Imports Newtonsoft.Json.Linq
Imports System.Linq.Expressions
Imports Steamworks
Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports System.Security.Permissions

Partial Module modHandleData

    ''' <summary>
    ''' Options 0 and 1 step PTwoClass backward or forward through 1..4 with wraparound, but only in
    ''' demo mode. For example, PTwoClass 1 with option 0 becomes 4, and PTwoClass 4 with option 1
    ''' becomes 1. Option 2 toggles the selection, and options 3 and 4 switch the class stage on or
    ''' off.
    ''' </summary>
    Private Sub Packet_OpenBackground(ByVal data() As Byte)
        Try
            Dim option_val As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                ' Exit Sub inside the Using block still disposes the buffer, so a packet with a
                ' mismatched id is dropped without touching any state.
                If buffer.ReadLong(True) <> ServerPackets.OpenBackground Then Exit Sub

                option_val = buffer.ReadUShort(True)

                Select Case option_val
                    Case 0
                        If ServerOption.Demo Then
                            If DemoQuest.PTwoClass > 1 Then
                                DemoQuest.PTwoClass -= 1
                            Else
                                DemoQuest.PTwoClass = 4
                            End If
                        End If
                    Case 1
                        If ServerOption.Demo Then
                            If DemoQuest.PTwoClass < 4 Then
                                DemoQuest.PTwoClass += 1
                            Else
                                DemoQuest.PTwoClass = 1
                            End If
                        End If
                    Case 2
                        If ServerOption.Demo Then DemoQuest.PTwoSelected = Not DemoQuest.PTwoSelected
                    Case 3
                        DemoQuest.stageClass = True
                    Case 4
                        DemoQuest.stageClass = False
                        DemoQuest.PTwoSelected = False
                    ' The option is read as an unsigned short, so every value from 5 upward is
                    ' treated as a background index; values 0 to 4 never change UI_Background.
                    Case Else
                        UI_Background = option_val
                End Select
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores only the coupon kind and its value; nothing is opened or shown here.
    ''' </summary>
    Private Sub Packet_CouponReady(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sCouponReady Then Exit Sub

                UI_Coupon = buffer.ReadByte(True)
                UI_CouponValue = buffer.ReadInteger(True)

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_ProfessionStart(ByVal data() As Byte)
        Try
            Dim tempByte As Byte
            Dim tempLong As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.ProfessionStart Then Exit Sub

                ' The leading byte has to be consumed so that the difficulty, fish id and speed
                ' fields are read from the right offsets.
                tempByte = buffer.ReadByte(True)
                FishingDiff = buffer.ReadInteger(True) 'fishing difficulty
                tempLong = buffer.ReadInteger(True)
                FishingSpeed = buffer.ReadInteger(True) 'fishing speed
            End Using
            ' Runs after the buffer is disposed and uses only values already copied into locals
            ' and globals.
            Player(MyIndex).IsFishing = tempLong
            ' Difficulty is scaled by 1000, so a difficulty of 5 gives a FishingTime of 5000.
            FishingTime = FishingDiff * 1000
            FishingActive = True
            FishingNum = tempLong 'fish ID to load sprite or name
            ' The starting position is random, and the counter begins at the same value with the
            ' fail count cleared, so each fishing round starts fresh.
            FishingPos = rand(100, 150)
            FishingCount = FishingPos
            FishingFail = 0

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each MyServerMod value from 0 through the enum maximum, reads a double value and a
    ''' duration in seconds. A world blessing block follows.
    ''' </summary>
    Private Sub Packet_Modifier(ByVal data() As Byte)
        Try
            Dim lasteventwb As Boolean
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.Modifier Then Exit Sub
                For i As Integer = 0 To GetEnumMax(Of MyServerMod)()
                    ServerOption.Mode(i).Value = buffer.ReadDouble(True)
                    ' Turns the relative seconds into an absolute tick deadline, for example 60
                    ' seconds becomes the current tick plus 60000.
                    ServerOption.Mode(i).Timer = GetTickCount() + (buffer.ReadInteger(True) * 1000)
                Next i
                ' The previous flag is kept so the blessing details are read, and the announcement
                ' is made, only when the blessing changes from inactive to active. While it is
                ' already active, nothing after the flag is read.
                lasteventwb = WorldBless.active
                WorldBless.active = buffer.ReadBoolean(True)
                If lasteventwb = False And WorldBless.active Then
                    WorldBless.type = buffer.ReadByte(True)
                    WorldBless.owner = buffer.ReadString(True)
                    WorldBless.classes = buffer.ReadByte(True)
                    WorldBless.sprite = buffer.ReadUShort(True)
                    WorldBless.hair = buffer.ReadUShort(True)
                    WorldBless.hairtint = ConvStringToRGBA(buffer.ReadString(True))
                    ' Resizing to an upper bound of 16 makes slots 1 to 16 valid for the loop
                    ' below; slot 0 is kept but not filled here.
                    ReDim Preserve WorldBless.paperdoll(16)
                    For i As Integer = 1 To 16
                        WorldBless.paperdoll(i).sprite = buffer.ReadUShort(True)
                        WorldBless.paperdoll(i).color = ConvStringToRGBA(buffer.ReadString(True))
                    Next
                    WorldBless.time = buffer.ReadUShort(True)
                    WorldBless.value = buffer.ReadDouble(True)
                    CreateServerAnnouncement(GetText(328, {WorldBless.owner}))
                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_PlayerMaster(ByVal data() As Byte)
        Try
            Dim master As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.PlayerMaster Then Exit Sub

                master = buffer.ReadUShort(True)
                ' Thirty slots, 1 through 30, always follow the master id and must all be read.
                For n As Integer = 1 To 30
                    PlayerMaster(n) = buffer.ReadUShort(True)
                Next n
            End Using

            ' A master id of zero only refreshes the slot table. A nonzero id also logs the item
            ' and shows the master window if it is hidden.
            If master > 0 Then
                CreateRightLog(GetItemName(master, 0), GetText(241, Nothing), 5, master)
                If GUIWindow(UIEnum.MASTER).Visible = False Then GUIAction(UIEnum.MASTER, False, False)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_Url(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.URL Then Exit Sub

                PromotionURL = buffer.ReadString(True)
            End Using

            ' The URL window is opened only when a non-empty URL arrived.
            If PromotionURL <> "" Then GUIAction(UIEnum.URL, False, False)
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_PlayerStatus(ByVal data() As Byte)
        Try
            Dim playerNum As Integer
            ' The local player's vendor state is captured before the packet overwrites it, so a
            ' change from not vending to vending can be detected below.
            Dim wasvendor As Boolean = Player(MyIndex).Temp.store.Status
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sPlayerStatus Then Exit Sub

                playerNum = buffer.ReadUShort(True)

                With Player(playerNum)
                    .IsFishing = buffer.ReadUShort(True)
                    .DamageSkin = buffer.ReadByte(True)
                    .ProjectilSkin = buffer.ReadUShort(True)
                    .moleSprite = buffer.ReadUShort(True)
                    .Temp.Mount = buffer.ReadUShort(True)
                    .Temp.Invisible = buffer.ReadBoolean(True)
                    .Temp.store.Vendor = buffer.ReadUShort(True)
                    ' Vendor status comes from the vendor id alone: any nonzero id means the store
                    ' is open.
                    .Temp.store.Status = If(.Temp.store.Vendor > 0, True, False)
                    .Temp.store.Title = buffer.ReadString(True)
                End With
                buffer.Dispose()
            End Using
            If MyIndex = playerNum Then
                ' Only the local player's own transition into vending starts the store timer at
                ' 28800, clears the inventory selection and logs the notice.
                If wasvendor = False And Player(playerNum).Temp.store.Status Then
                    PlayerStore.Status = True
                    PlayerStore.Timer = 28800
                    InventoryItemSelected = 0
                    CheckLogMsg(GetText(698, Nothing), getColor.Yellow)
                End If
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_PlayerConnected(ByVal data() As Byte)
        Try
            Dim playerCount As Integer, pList() As String
            Dim showList As Boolean
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.PlayerConnected Then Exit Sub

                ' When the list flag is set, the names run from index 0 through playerCount, so a
                ' count of 3 reads 4 strings. The log line reports the count either way.
                playerCount = buffer.ReadInteger(True)
                showList = buffer.ReadBoolean(True)
                If showList Then
                    ReDim pList(playerCount)
                    For n As Integer = 0 To playerCount
                        pList(n) = buffer.ReadString(True)
                    Next

                End If
            End Using
            CreateLogMsg(GetText(308, {CStr(playerCount)}), dfColor)

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_ServerStats(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sServerStats Then Exit Sub

                ' The byte read here becomes the upper bound of GameCard. Entries 1 through that
                ' bound are filled and entry 0 stays at its default; a bound of 0 skips the loop.
                ReDim ServerOption.Promotion.GameCard(buffer.ReadByte(True))
                For i As Integer = 1 To UBound(ServerOption.Promotion.GameCard)
                    ServerOption.Promotion.GameCard(i).name = buffer.ReadString(True)
                    ServerOption.Promotion.GameCard(i).price = buffer.ReadString(True)
                    ServerOption.Promotion.GameCard(i).bonus = buffer.ReadInteger(True)
                Next
                ServerOption.Promotion.Item = buffer.ReadUShort(True)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub packet_GetModInfo(ByVal data() As Byte)
        Try
            Dim tmp As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.GetModInfo Then Exit Sub

                ' The sub-type byte selects which moderation list follows. Any other sub-type
                ' reads nothing more and leaves the panel unchanged.
                Select Case buffer.ReadByte(True)

                    Case MODINFO.Reports
                        ReportCount = buffer.ReadInteger(True)
                        ' A count of zero reads no names. A positive count reads entries 0 through
                        ' ReportCount, which is one more string than the count.
                        If ReportCount > 0 Then
                            For i As Integer = 0 To ReportCount
                                ReportedList(i) = buffer.ReadString(True)
                            Next
                        End If
                        ModerationPanel = True
                    Case MODINFO.OXGame
                        tmp = buffer.ReadByte(True)
                        ' OX questions fill slots 1 through the count byte, and either list opens
                        ' the moderation panel.
                        For i As Integer = 1 To tmp
                            OXQuestion(i) = buffer.ReadString(True)
                        Next
                        ModerationPanel = True
                End Select
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub packet_PlayerTrap(data() As Byte)
        Try
            Dim index As Integer, AoE As Integer, spellNum As Integer, trapType As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.sPlayerTrap Then Exit Sub

                ' The first short picks the player whose trap is being set; the fields that follow
                ' belong to that trap.
                With Player(buffer.ReadUShort(True)).Trap
                    .Spell = buffer.ReadUShort(True)
                    AoE = buffer.ReadUShort(True)
                    .X = buffer.ReadUShort(True)
                    .Y = buffer.ReadUShort(True)
                    ' 0: not trapped , 1: player , 2: npc
                    trapType = buffer.ReadByte(True)

                    ' A positive AoE is taken as seconds and stored as an absolute deadline, for
                    ' example 4 becomes the current tick plus 4000. Zero is stored as is and means
                    ' no active trap.
                    .Duration = IIf(AoE > 0, CLng(GetTickCount() + (AoE * 1000)), AoE)
                    ' The victim index and spell are present only when trapType is nonzero, so
                    ' they must not be read otherwise.
                    If trapType <> 0 Then
                        index = buffer.ReadUShort(True)
                        spellNum = buffer.ReadUShort(True)
                        If index > 0 Then
                            Select Case trapType
                                Case 1
                                    ' The trapped time comes from the spell's eighth integer field
                                    ' in seconds, so a value of 3 gives the current tick plus
                                    ' 3000.
                                    Player(index).Trapped.Duration = CLng(GetTickCount() + (Spell(spellNum).Int(8) * 1000))
                                    Player(index).Trapped.Sprite = 25
                                Case 2
                                    MapNpc(index).Trapped.Duration = CLng(GetTickCount() + (Spell(spellNum).Int(8) * 1000))
                                    MapNpc(index).Trapped.Sprite = 25
                            End Select
                            PlaySound("trap_1.wav")
                        End If
                    End If
                    ' The trap-placed sound plays whenever the trap got a deadline, whether or not
                    ' anyone was caught.
                    If .Duration > 0 Then PlaySound("skill_trap.wav")
                End With
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub packet_ShowEmoticon(data() As Byte)
        Try
            Dim mycheck As Boolean
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.ShowEmoticon Then Exit Sub

                mycheck = buffer.ReadBoolean(True)
                ' Visual Basic evaluates arguments left to right, so the first short read becomes
                ' the first argument of ShowEmoji.
                ShowEmoji(buffer.ReadUShort(True), buffer.ReadUShort(True), mycheck)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    Private Sub packet_ProfessionData(data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sProfessionData Then Exit Sub

                ' The rest of the packet is parsed by ProfessionData from the current buffer
                ' position.
                ProfessionData(buffer, False)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_ServerVars(ByVal data() As Byte)
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sServerVars Then Exit Sub

                ServerGlobalVar = buffer.ReadInteger(True)
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_CashShopData(ByVal data() As Byte)
        Try
            Dim sType As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sCashShopData Then Exit Sub

                sType = buffer.ReadByte(True)

                ' The type byte decides how CashShopData reads the rest of the buffer.
                CashShopData(buffer, sType, False)
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_BlockList(ByVal data() As Byte)
        Try
            Dim index As Byte, isBlocking As Boolean
            Dim blockedName As String
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SBlockList Then Exit Sub

                isBlocking = buffer.ReadBoolean(True)
                index = buffer.ReadByte(True)
                ' Only slots 0 to 50 are accepted; a larger index drops the packet before the name
                ' is read.
                If index > 50 Then Exit Sub
                blockedName = buffer.ReadString(True)
            End Using

            If isBlocking Then
                CreateLogMsg($"You've blocked {blockedName}", dfColor)
            Else
                ' The unblock message uses the name still stored in the slot, which is why the
                ' slot is overwritten only afterwards.
                CreateLogMsg($"You've unblocked {PlayerBlocklist(index)}", dfColor)
            End If

            PlayerBlocklist(index) = blockedName
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub packet_ConstantData(data() As Byte)
        Try
            ' The old player limit is saved so the arrays are resized only when the server sends a
            ' different value.
            Dim mp As Integer = MAX_PLAYERS
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SConstantData Then Exit Sub

                MAX_PLAYERS = buffer.ReadUShort(True)
                MAX_LEVELS = buffer.ReadUShort(True)
            End Using
            If mp <> MAX_PLAYERS Then
                ' ReDim Preserve keeps the existing entries, but every slot from 0 to the new
                ' limit is then cleared. For example, a change from 100 to 200 resets all 201
                ' players.
                ReDim Preserve Player(MAX_PLAYERS)
                For i As Integer = 0 To MAX_PLAYERS
                    ClearPlayer(i)
                Next
                ReDim Preserve MiniMapPlayer(MAX_PLAYERS)
                ReDim Preserve BarWidth_PlayerHP_Max(MAX_PLAYERS)
                ReDim Preserve BarWidth_PlayerHP(MAX_PLAYERS)
                ReDim Preserve BarWidth_PlayerMP_Max(MAX_PLAYERS)
                ReDim Preserve BarWidth_PlayerMP(MAX_PLAYERS)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub packet_UpdatePlayerProfile(data() As Byte)
        Try
            Dim ID As Integer, targetindex As Integer, update_award_slot As Byte, i As Integer
            Dim s_chat As String
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.sUpdatePlayerProfile Then Exit Sub
                ' The slot number being changed comes first. A value of 7 or more matches no slot
                ' in the loop, so the packet then only sets award flags.
                update_award_slot = buffer.ReadByte(True)
                For i = 0 To 6
                    ID = buffer.ReadUShort(True)
                    ' All seven ids, for slots 0 to 6, are read and flagged regardless of which
                    ' slot is being updated.
                    PlayerFavAwards(ID) = True
                    ' means this was sent to update the favorite award slot
                    If update_award_slot = i And Player(MyIndex).GetName() = PlayerInfo.name Then
                        ' A new nonzero id replaces the stored one, clearing the old award's flag.
                        ' Otherwise the currently stored award is the target and its flag is
                        ' cleared.
                        If ID > 0 And PlayerInfo.FavAwards(i).Num <> ID Then
                            If PlayerInfo.FavAwards(i).Num > 0 Then PlayerFavAwards(PlayerInfo.FavAwards(i).Num) = False
                            targetindex = ID
                            PlayerFavAwards(targetindex) = True
                        Else
                            targetindex = PlayerInfo.FavAwards(i).Num
                            PlayerFavAwards(targetindex) = False
                        End If
                        ' The add or remove message is chosen by whether the new id is nonzero,
                        ' and it names the target award.
                        s_chat = GetText(IIf(ID > 0, Lang.favAwardAddFavorite, Lang.favAwardDelFavorite), {GetAchievementName(targetindex)})
                        CreateLogMsg(s_chat, getColor.Yellow)
                        AddToChat(Nothing, s_chat, getColor.Yellow, 0, Nothing, 2)
                        PlayerInfo.FavAwards(i).Num = ID
                        ' The slot keeps the new id and takes its date from the player's award
                        ' table at that id.
                        PlayerInfo.FavAwards(i).GetDate = PlayerAwards(ID).GetDate
                    End If
                Next
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub Packet_PlayerKeys(ByVal data() As Byte)
        Try
            Dim tmp As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.sPlayerKeys Then Exit Sub

                ' Six key slots, 0 to 5, are read on every packet; a slot is written only when its
                ' value differs.
                For i As Integer = 0 To 5
                    tmp = buffer.ReadUShort(True)
                    If MyPlayer.keys(i).num <> tmp Then
                        MyPlayer.keys(i).num = tmp
                    End If
                Next
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    Private Sub Packet_ItemData(ByVal data() As Byte)
        Try
            Dim n As Integer, MaxPacket As Integer
            Using b As New ByteBuffer
                b.WriteBytes(data)

                If b.ReadLong(True) <> ServerPackets.sItemData Then Exit Sub

                ' The bytes after the packet id are taken as b.Count - 8 bytes and decompressed.
                ' The second buffer then parses that decompressed payload.
                data = b.ReadBytes(b.Count - 8, True)
                data = Decompress(data)
            End Using
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                MaxPacket = buffer.ReadUShort(True)
                ' Each item entry is its id followed by the fields that ItemData reads from the
                ' same buffer.
                For i As Integer = 1 To MaxPacket
                    n = buffer.ReadUShort(True)
                    ItemData(buffer, n, False)
                Next
                ' Resets the currency menu selection between the two tables; it does not affect
                ' where parsing continues.
                tmpCurrencyItem = 0
                tmpCurrencyCash = False
                CurrencyMenu = 0
                MaxPacket = buffer.ReadUShort(True)
                For i As Integer = 1 To MaxPacket
                    n = buffer.ReadUShort(True)
                    RandomItemData(buffer, n, False)
                Next
                ' Twenty-eight daily check pairs fill slots 1 to 28 and must come after the random
                ' item table.
                For n = 1 To 28
                    DailyCheck(n).num = buffer.ReadUShort(True)
                    DailyCheck(n).value = buffer.ReadUShort(True)
                Next
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

End Module

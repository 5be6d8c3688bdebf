' Turns the server's byte stream into separate messages and runs the handler registered for each
' message's number. HandleData appends received bytes to the shared PlayerBuffer, cuts out every
' complete length-prefixed frame and passes each payload to HandleDataPackets. HandleDataPackets
' peeks at the leading number to pick a delegate from the table that InitMessages builds, so
' InitMessages must run before any data arrives. Each handler reads that number again from its own
' copy of the payload, exits if it is not its own, then reads fields in the exact order the sender
' wrote them and updates client state. Errors are caught inside each routine, some shown in a
' message box and others only passed to GetExceptionInfo.
Option Explicit On

Partial Module modHandleData
    ''' <summary>
    ''' Every handler gets the whole frame payload, including the packet number it must read first.
    ''' </summary>
    Private Delegate Sub Packet_(ByVal data() As Byte)

    ''' <summary>
    ''' Keeps unconsumed bytes between calls, so a frame split across two receives is completed on
    ''' the next call; created on first use.
    ''' </summary>
    Public PlayerBuffer As ByteBuffer
    ''' <summary>
    ''' Maps packet number to handler; stays Nothing until InitMessages runs, so dispatch before
    ''' that throws and is caught in HandleDataPackets.
    ''' </summary>
    Private Packets As Dictionary(Of Integer, Packet_)

    Public Sub HandleData(ByVal data() As Byte)
        Try
            Dim buffer As Byte() = data.Clone()
            If PlayerBuffer Is Nothing Then PlayerBuffer = New ByteBuffer()

            PlayerBuffer.WriteBytes(buffer)

            ' A buffer that reports no bytes after the write has nothing to parse, so it is reset
            ' and the call ends.
            If PlayerBuffer.Count() = 0 Then
                PlayerBuffer.Clear()
                Exit Sub
            End If

            ' The loop treats the length header as 8 bytes. Example: 28 bytes held and a header of
            ' 20 gives 20 > 28 - 8 false, so the frame is taken; with only 25 bytes held, 20 > 17
            ' stops the loop.
            Do While PlayerBuffer.Length() >= 8
                ' False leaves the read position in place, so the header is consumed only once the
                ' whole frame is known to be present.
                Dim pLength As Long = PlayerBuffer.ReadLong(False)

                ' A partial frame stays in PlayerBuffer, header included, and is parsed again when
                ' more bytes arrive.
                If pLength > PlayerBuffer.Length() - 8 Then Exit Do
                PlayerBuffer.ReadLong()
                data = PlayerBuffer.ReadBytes(pLength)
                ' Frames are handled one after another in arrival order, each finishing before the
                ' next is cut out.
                HandleDataPackets(data)

            Loop

            ' The buffer is reset only when every byte was consumed; a trailing partial frame is
            ' kept.
            If PlayerBuffer.Length() = 0 Then PlayerBuffer.Clear()

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Registers numbers 1 to 160 except 135, which has no entry, so a packet 135 is dropped
    ''' without error. Each number must match the value its handler checks on its first read. A
    ''' fresh dictionary is created first, so calling this again does not throw on duplicate keys.
    ''' </summary>
    Public Sub InitMessages()

        Packets = New Dictionary(Of Integer, Packet_)
        Packets.Add(1, AddressOf Packet_AlertMSG)
        Packets.Add(2, AddressOf Packet_LoginOk)
        Packets.Add(3, AddressOf Packet_ClassesData)
        Packets.Add(4, AddressOf Packet_InGame)
        Packets.Add(5, AddressOf Packet_PlayerInvUpdate)
        Packets.Add(6, AddressOf Packet_PlayerWornEquipment)
        Packets.Add(7, AddressOf Packet_PlayerVitals)
        Packets.Add(8, AddressOf Packet_Coins)
        Packets.Add(9, AddressOf Packet_Skulls)
        Packets.Add(10, AddressOf Packet_PlayerStats)
        Packets.Add(11, AddressOf Packet_PlayerData)
        Packets.Add(12, AddressOf Packet_PlayerMove)
        Packets.Add(13, AddressOf Packet_NpcMove)
        Packets.Add(14, AddressOf Packet_PlayerDir)
        Packets.Add(15, AddressOf Packet_NpcDir)
        Packets.Add(16, AddressOf Packet_PlayerXY)
        Packets.Add(17, AddressOf Packet_Attack)
        Packets.Add(18, AddressOf Packet_NpcAttack)
        Packets.Add(19, AddressOf Packet_CheckMap)
        Packets.Add(20, AddressOf Packet_MapData)
        Packets.Add(21, AddressOf Packet_MapItemData)
        Packets.Add(22, AddressOf Packet_MapNPCData)
        Packets.Add(23, AddressOf Packet_SteamAchievement)
        Packets.Add(24, AddressOf Packet_GlobalMessage)
        Packets.Add(25, AddressOf Packet_PlayerMessage)
        Packets.Add(26, AddressOf Packet_MapMessage)
        Packets.Add(27, AddressOf Packet_SpawnItem)
        Packets.Add(28, AddressOf Packet_UpdateItem)
        Packets.Add(29, AddressOf Packet_SpawnNPC)
        Packets.Add(30, AddressOf Packet_NpcDead)
        Packets.Add(31, AddressOf Packet_UpdateNPC)
        Packets.Add(32, AddressOf Packet_UpdateShop)
        Packets.Add(33, AddressOf Packet_UpdateSpell)
        Packets.Add(34, AddressOf Packet_Spells)
        Packets.Add(35, AddressOf Packet_PlayerTimer)
        Packets.Add(36, AddressOf Packet_ResourceCache)
        Packets.Add(37, AddressOf Packet_UpdateResource)
        Packets.Add(38, AddressOf Packet_Ping)
        Packets.Add(39, AddressOf Packet_ActionMessage)
        Packets.Add(40, AddressOf Packet_PlayerExp)
        Packets.Add(41, AddressOf Packet_PlayerSprite)
        Packets.Add(42, AddressOf Packet_UpdateAnimation)
        Packets.Add(43, AddressOf Packet_Animation)
        Packets.Add(44, AddressOf Packet_MapNpcVitals)
        Packets.Add(45, AddressOf Packet_Cooldown)
        Packets.Add(46, AddressOf Packet_ClearSpellBuffer)
        Packets.Add(47, AddressOf Packet_SayMessage)
        Packets.Add(48, AddressOf Packet_OpenShop)
        Packets.Add(49, AddressOf Packet_InspectPlayer)
        Packets.Add(50, AddressOf Packet_Stunned)
        Packets.Add(51, AddressOf Packet_MapWornEquipment)
        Packets.Add(52, AddressOf Packet_Bank)
        Packets.Add(53, AddressOf Packet_UpdateNewspaper)
        Packets.Add(54, AddressOf Packet_PlayerCurrent)
        Packets.Add(55, AddressOf Packet_Close)
        Packets.Add(56, AddressOf Packet_TradeUpdate)
        Packets.Add(57, AddressOf Packet_TradeStatus)
        Packets.Add(58, AddressOf Packet_GameData)
        Packets.Add(59, AddressOf Packet_HighIndex)
        Packets.Add(60, AddressOf Packet_Target)
        Packets.Add(61, AddressOf Packet_CharData)
        Packets.Add(62, AddressOf Packet_Defensa)
        Packets.Add(63, AddressOf Packet_UpdateQuest)
        Packets.Add(64, AddressOf Packet_PlayerQuest)
        Packets.Add(65, AddressOf Packet_SendTime)
        Packets.Add(66, AddressOf Packet_SolarEXP)
        Packets.Add(67, AddressOf Packet_PlayerInvite)
        Packets.Add(68, AddressOf Packet_PartyUpdate)
        Packets.Add(69, AddressOf Packet_PartyVitals)
        Packets.Add(70, AddressOf Packet_BossMsg)
        Packets.Add(71, AddressOf Packet_PlayerXYMap)
        Packets.Add(72, AddressOf Packet_Projectil)
        Packets.Add(73, AddressOf Packet_UpdateProjectil)
        Packets.Add(74, AddressOf Packet_UpdateMoral)
        Packets.Add(75, AddressOf Packet_Flash)
        Packets.Add(76, AddressOf Packet_RequestEditor)
        Packets.Add(77, AddressOf Packet_UpdateCard)
        Packets.Add(78, AddressOf Packet_PlayerCards)
        Packets.Add(79, AddressOf Packet_UpdateCrafting)
        Packets.Add(80, AddressOf Packet_PlayerCrafting)
        Packets.Add(81, AddressOf Packet_PlayerDeath)
        Packets.Add(82, AddressOf Packet_ConsoleMessage)
        Packets.Add(83, AddressOf Packet_PlayerDataType)
        Packets.Add(84, AddressOf Packet_BuffInfo)
        Packets.Add(85, AddressOf Packet_SpellAnim)
        Packets.Add(86, AddressOf Packet_BattleMsg)
        Packets.Add(87, AddressOf Packet_NPCProjectil)
        Packets.Add(88, AddressOf Packet_MapSound)
        Packets.Add(89, AddressOf Packet_Arrow)
        Packets.Add(90, AddressOf Packet_Bandit)
        Packets.Add(91, AddressOf Packet_PlayerGameData)
        Packets.Add(92, AddressOf Packet_PVP)
        Packets.Add(93, AddressOf Packet_MapTopoData)
        Packets.Add(94, AddressOf Packet_TopoDrill)
        Packets.Add(95, AddressOf Packet_UpdateCondition)
        Packets.Add(96, AddressOf Packet_ServerMsg)
        Packets.Add(97, AddressOf Packet_DailyCheck)
        Packets.Add(98, AddressOf Packet_SpawnMobItem)
        Packets.Add(99, AddressOf Packet_OpenPlayerStore)
        Packets.Add(100, AddressOf Packet_ReceiveHour)
        Packets.Add(101, AddressOf Packet_ReceiveBubble)
        Packets.Add(102, AddressOf Packet_Choice)
        Packets.Add(103, AddressOf Packet_ClearChoice)
        Packets.Add(104, AddressOf Packet_GetAdminInfo)
        Packets.Add(105, AddressOf Packet_BreakPoint)
        Packets.Add(106, AddressOf Packet_UpdateMapEvent)
        Packets.Add(107, AddressOf Packet_SendConditionVar)
        Packets.Add(108, AddressOf Packet_SendPlayerVars)
        Packets.Add(109, AddressOf Packet_QuestMsg)
        Packets.Add(110, AddressOf Packet_UpdatePuzzle)
        Packets.Add(111, AddressOf Packet_UpdatePuzzleCache)
        Packets.Add(112, AddressOf Packet_UpdatePlayerList)
        Packets.Add(113, AddressOf Packet_Combo)
        Packets.Add(114, AddressOf Packet_Tutorial)
        Packets.Add(115, AddressOf Packet_PlayerElement)
        Packets.Add(116, AddressOf Packet_PlayerRank)
        Packets.Add(117, AddressOf Packet_Earthquake)
        Packets.Add(118, AddressOf Packet_EventRank)
        Packets.Add(119, AddressOf Packet_TravelInfo)
        Packets.Add(120, AddressOf Packet_LoginBackOK)
        Packets.Add(121, AddressOf Packet_PlayerAwards)
        Packets.Add(122, AddressOf Packet_Awards)
        Packets.Add(123, AddressOf Packet_CharacterConfirm)
        Packets.Add(124, AddressOf Packet_OpenUI)
        Packets.Add(125, AddressOf Packet_LogOutOK)
        Packets.Add(126, AddressOf Packet_PlayerScore)
        Packets.Add(127, AddressOf Packet_PartyQuestInfo)
        Packets.Add(128, AddressOf Packet_DemoUpdateQuest)
        Packets.Add(129, AddressOf Packet_CashInvUpdate)
        Packets.Add(130, AddressOf Packet_PlayerInfo)
        Packets.Add(131, AddressOf Packet_PlayerHonor)
        Packets.Add(132, AddressOf Packet_PlayerBuddies)
        Packets.Add(133, AddressOf Packet_BuddiesAction)
        Packets.Add(134, AddressOf Packet_DrillBreak)
        Packets.Add(136, AddressOf Packet_ArenaBonus)
        Packets.Add(137, AddressOf Packet_NpcBuffInfo)
        Packets.Add(138, AddressOf Packet_Announcer)
        Packets.Add(139, AddressOf Packet_OpenBackground)
        Packets.Add(140, AddressOf Packet_CouponReady)
        Packets.Add(141, AddressOf Packet_ProfessionStart)
        Packets.Add(142, AddressOf Packet_Modifier)
        Packets.Add(143, AddressOf Packet_PlayerMaster)
        Packets.Add(144, AddressOf Packet_Url)
        Packets.Add(145, AddressOf Packet_PlayerStatus)
        Packets.Add(146, AddressOf Packet_PlayerConnected)
        Packets.Add(147, AddressOf Packet_ServerStats)
        Packets.Add(148, AddressOf packet_GetModInfo)
        Packets.Add(149, AddressOf packet_PlayerTrap)
        Packets.Add(150, AddressOf packet_ShowEmoticon)
        Packets.Add(151, AddressOf packet_ProfessionData)
        Packets.Add(152, AddressOf Packet_ServerVars)
        Packets.Add(153, AddressOf Packet_CashShopData)
        Packets.Add(154, AddressOf Packet_BlockList)
        Packets.Add(155, AddressOf packet_ConstantData)
        Packets.Add(156, AddressOf packet_UpdatePlayerProfile)
        Packets.Add(157, AddressOf Packet_PlayerKeys)
        Packets.Add(158, AddressOf Packet_ItemData)
        Packets.Add(159, AddressOf Packet_OpenCashShop)
        Packets.Add(160, AddressOf Packet_ProfessionExp)

    End Sub

    ''' <summary>
    ''' Reads the leading number from a scratch buffer only to choose the handler; the handler
    ''' receives the original array and reads the number again itself.
    ''' </summary>
    Public Sub HandleDataPackets(ByVal data() As Byte)
        Try
            Dim packetNum As Long
            Dim packetHandler As Packet_
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                packetNum = buffer.ReadLong
            End Using

            ' The Long number is narrowed to the Integer key, and a value outside Integer range
            ' throws and lands in the Catch; unknown numbers are ignored.
            If Packets.TryGetValue(packetNum, packetHandler) Then
                packetHandler.Invoke(data)
                ' Recorded only after the handler returns without an escaped exception.
                modTemp.GameLastPacket = packetNum
            End If
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

#Region "UIs"


    ''' <summary>
    ''' Payload after the number: message text, error flag, text index (-1 means use the raw text),
    ''' reset flag, a signed byte r that is the last index of the argument strings (-1 for none),
    ''' then r + 1 strings.
    ''' </summary>
    Public Sub Packet_AlertMSG(ByVal data() As Byte)
        Dim alertFlag = True
        Dim message As String
        Dim sError As Boolean, resetIp As Boolean
        Dim Langindex As Short
        Dim ClassError(1) As String
        Try
            Dim r As SByte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                ' Parsed as (ReadLong = 1) = False, so the handler leaves when the number is not
                ' its own; the handlers below use the same form.
                If buffer.ReadLong = 1 = False Then Exit Sub
                message = buffer.ReadString
                sError = buffer.ReadBoolean
                Langindex = buffer.ReadShort
                resetIp = buffer.ReadBoolean()
                r = buffer.ReadSByte()

                ' Example: r = 2 resizes ClassError to three slots and reads three strings; r = -1
                ' reads none and keeps the two empty slots.
                If r > -1 Then
                    ReDim ClassError(r)

                    For i = 0 To r
                        ClassError(i) = buffer.ReadString
                    Next
                End If
            End Using

            ' The connect timer is stopped before the modal box, while DestroyGame runs only at
            ' the end, after the message has been shown.
            If resetIp Then frmMainGame.tmrConnect.Enabled = False

            ' With the error flag set, the text always goes to a message box; otherwise it is a
            ' message box in game and a notification outside it.
            If sError = alertFlag Then

                ' IIf evaluates all its arguments, so GetText is called even when the index is -1
                ' and its result is then discarded.
                message = IIf(Langindex <> -1, GetText(Langindex, IIf(r > -1, ClassError, Nothing)), message)

                ' For indexes 464 and 413 client loading is stopped and a visible main window
                ' minimized before the box; the Select below then starts the launcher, and for 464
                ' first switches to GameVersion - 1.
                If Langindex = 464 Or Langindex = 413 Then
                    modUpdateUI.StopClientLoad = True
                    If frmMainGame.Visible Then frmMainGame.WindowState = FormWindowState.Minimized
                End If

                MsgBox(message)

            Else

                message = IIf(Langindex <> -1, GetText(Langindex, IIf(r > -1, ClassError, Nothing)), message)

                If InGame Then
                    MsgBox(message)
                Else
                    CreateGameNotify(message, False)
                End If

            End If

            Select Case Langindex
                Case 413
                    modGeneral.RunLauncher()

                Case 464
                    Switch_Version(GameVersion - 1)
                    modGeneral.RunLauncher()

            End Select

            ' Reached on every path that did not leave early or throw.
            WaitChar = False
            If resetIp Then DestroyGame()

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads this client's player index as an unsigned short, then a byte that getClassHabUI turns
    ''' into the GUI window to make visible.
    ''' </summary>
    Public Sub Packet_LoginOk(ByVal data() As Byte)
        Try
            Using Buffer As New ByteBuffer
                Buffer.WriteBytes(data)

                If Buffer.ReadLong() = 2 = False Then Exit Sub

                MyIndex = Buffer.ReadUShort()

                modTypes.GUIWindow(modUI_Party.getClassHabUI(Buffer.ReadByte)).Visible = True
            End Using

            WaitChar = False

            ' The typed ID is saved only when SaveID is on; otherwise Nothing is stored.
            Options.Username = IIf(Options.SaveID, Trim(idDialogue), Nothing)

            ' The daily check opens by force only the first time per account, and only when the
            ' selected character is level 10 or higher; And evaluates both tests.
            If lastDailyCheckAccount <> idDialogue And CharData(SelectedChar).Level >= 10 Then
                lastDailyCheckAccount = idDialogue
                forceOpenDailyCheck = True
            Else
                forceOpenDailyCheck = False
            End If

            ' Saved after Username and the daily-check account are updated, so both reach the
            ' stored options.
            Save_Options()
            loadOptionsQuestLog()

            ' Depends on MyIndex having been read above from this packet.
            Player(MyIndex).DrillMod.DirStar = -1

            LoadingStrings = "load loginOK"
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    Private Sub Packet_InGame(ByVal data() As Byte)
        Try
            ' Set before the number check, so it changes even when the packet is rejected.
            LoadingStrings = "load game-Screen"

            Dim menuIdx As UShort
            Using Buffer As New ByteBuffer
                Buffer.WriteBytes(data)

                If Buffer.ReadLong() = 4 = False Then Exit Sub

                menuIdx = Buffer.ReadUShort
            End Using

            ' The UI is built from the received menu index before the game flags are raised and
            ' GameInit runs last.
            initUI(UIEnum.GUI_GAMEMENU, menuIdx)

            InGame = True
            CanMoveNow = True
            fadeOut = True
            ChoiceKeySelect = 1

            showMiniMap = True

            GameInit()

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
#End Region

#Region "DataInfo"
    ''' <summary>
    ''' Layout: slot, item number; only for numbers 1 to 2000 come amount, enhance count and, when
    ''' the item has enhancement, six upgrade values; then the pickup flag. Reads must follow this,
    ''' since which fields exist depends on the item number.
    ''' </summary>
    Private Sub Packet_PlayerInvUpdate(ByVal data() As Byte)
        Dim slot As Byte
        Dim removeAnim As Boolean
        Dim num As UShort, value As UShort
        Dim enhanceCount As Byte
        Dim emptyUpgrade(5) As UShort
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong() = 5 = False Then Exit Sub
                slot = buffer.ReadByte()
                num = buffer.ReadUShort
                ' For item number 0 the amount, count and upgrades stay zero, so the slot is
                ' emptied.
                If num > 0 And num <= 2000 Then
                    value = buffer.ReadUShort
                    enhanceCount = buffer.ReadByte
                    If GetItemInt(num, MyItemInt.Enhancement) > 0 Then
                        For i = 0 To 5
                            emptyUpgrade(i) = buffer.ReadUShort
                        Next
                    End If
                End If

                removeAnim = buffer.ReadBoolean
            End Using

            ' Checked after the whole packet is read; slots outside 1 to 49 change nothing.
            If slot = 0 Or slot > 49 Then Exit Sub

            If num = 1 And value > 0 Then PlaySound("coin01.wav")

            SetInvItemNum(slot, num)
            SetInvItemValue(slot, value)

            PlayerInv(slot).enhancement.count = enhanceCount
            ' Always reallocated to six entries, filled with zeros when the packet carried no
            ' upgrades.
            ReDim PlayerInv(slot).enhancement.upgrade(5)
            For i = 0 To 5
                PlayerInv(slot).enhancement.upgrade(i) = emptyUpgrade(i)
            Next

            If ServerOption.Demo And num = 172 Then DemoQuest.POnePotion = value

            If removeAnim And Options.Graphics.pickupAnimation Then
                Player(MyIndex).Temp.PickUp.Item.Num = num
                Player(MyIndex).Temp.PickUp.Item.Value = value
                ' Tile position times 32 gives pixels before map conversion: tile (3, 4) becomes
                ' (96, 128).
                Player(MyIndex).Temp.PickUp.Pos = New Vector2(ConvertMapX(GetPlayerX(MyIndex) * 32), ConvertMapY(GetPlayerY(MyIndex) * 32))
            End If

            ' Every applied update clears any pending currency menu state.
            tmpCurrencyItem = 0
            tmpCurrencyCash = False
            CurrencyMenu = 0

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For slots 1 to 16 PlayerEquipData reads from the same buffer, and only slots 1 to 12 are
    ''' followed by a cash equipment id, so 16 entries and 12 ids are interleaved in that order.
    ''' </summary>
    Private Sub Packet_PlayerWornEquipment(ByVal data() As Byte)
        Try
            Using Buffer As New ByteBuffer
                Buffer.WriteBytes(data)

                If Buffer.ReadLong = 6 = False Then Exit Sub

                Dim I As Int32
                For I = 1 To 16
                    PlayerEquipData(Buffer, MyIndex, I)
                    If I < 13 Then SetPlayerCashEquipment(MyIndex, Buffer.ReadUShort(), I)
                Next
            End Using

            If InGame Then PlaySound("ui_1.wav")

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try

        ' Runs after an exception too, but not after the early Exit Sub on a wrong number.
        LoadingStrings = "load player-Equipment"
    End Sub

    Private Sub Packet_PlayerVitals(ByVal data() As Byte)
        Try
            Dim index As UShort, GoHub As UShort
            Dim oldHp As Integer
            ' Created outside the Using statement but still disposed when that block ends.
            Dim tmpBuffer As New ByteBuffer

            Using tmpBuffer

                tmpBuffer.WriteBytes(data)

                If tmpBuffer.ReadLong() = 7 = False Then Exit Sub

                index = tmpBuffer.ReadUShort

                ' Taken before the new values are written, so the tutorial check below can see
                ' whether HP dropped.
                oldHp = GetPlayerVital(index, Vitals.HP)

                ' Vitals from HP up to value 2 each arrive as a pair, maximum first and current
                ' second.
                For i As Vitals = Vitals.HP To 2
                    Player(index).MaxVital(i) = tmpBuffer.ReadLong
                    SetPlayerVital(index, i, tmpBuffer.ReadLong)
                Next i
                Player(index).MagicShield.HP = tmpBuffer.ReadUShort()
                GoHub = tmpBuffer.ReadUShort()

                ' Only for this client's own player: the hub value goes to SetPlayerMole, and
                ' class 3 reads two more bytes into PlayerElement.
                If index = MyIndex Then
                    SetPlayerMole(GoHub)
                    Select Case Player(index).GetClass()
                        Case 3
                            PlayerElement(tmpBuffer.ReadByte).Value = tmpBuffer.ReadByte
                        Case Else
                    End Select
                End If

            End Using

            ' Tutorial 2 starts for this client's player at level 1 to 3 with no armor when no
            ' tutorial is open and HP fell, e.g. 50 to 42.
            If index = MyIndex And Player(MyIndex).GetLevel() > 0 Then
                If Player(MyIndex).GetLevel() <= 3 And Player(MyIndex).GetEquipmentId(Equipment.Armor) = 0 Then
                    If tutorialIndex < 0 Then
                        If oldHp > GetPlayerVital(index, Vitals.HP) Then
                            CreateTutorial(2)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
        LoadingStrings = "load player-Vital HP"
    End Sub

    ''' <summary>
    ''' The server sends the full total, which replaces PlayerCoins rather than being added to it.
    ''' </summary>
    Private Sub Packet_Coins(ByVal data() As Byte)
        Dim oldPlayerCoins = PlayerCoins
        Try
            Using Buffer As New ByteBuffer

                Buffer.WriteBytes(data)

                If Buffer.ReadLong() = 8 = False Then Exit Sub

                PlayerCoins = Buffer.ReadInteger
            End Using

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Payload: two longs for PlayerCalaveras slots 0 and 1, a pickup flag, log target, skull type
    ''' and the amount.
    ''' </summary>
    Private Sub Packet_Skulls(ByVal data() As Byte)
        Try
            Dim haveBoneItem As Boolean
            Dim menssageLog As LogEnum
            Dim skullType As MySkulls
            Dim Skulls As Integer
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong = 9 = False Then Exit Sub

                For i As Integer = 0 To 1
                    PlayerCalaveras(i) = buffer.ReadLong
                Next
                haveBoneItem = buffer.ReadBoolean()
                menssageLog = buffer.ReadByte
                skullType = buffer.ReadByte
                Skulls = buffer.ReadInteger
            End Using

            ' Reuses the inventory pickup animation, with item number 1 and the skull amount as
            ' its value.
            If haveBoneItem Then
                Player(MyIndex).Temp.PickUp.Item.Num = 1
                Player(MyIndex).Temp.PickUp.Item.Value = Skulls
                Player(MyIndex).Temp.PickUp.Pos = New Vector2(ConvertMapX(GetPlayerX(MyIndex) * 32), ConvertMapY(GetPlayerY(MyIndex) * 32))
            End If

            ' Log targets other than Left and Chat show no message; Normal skulls use the default
            ' color, every other type brown.
            Select Case menssageLog
                Case LogEnum.Left
                    CreateLogMsg(GetText(26, {Skulls}), IIf(skullType = MySkulls.Normal, dfColor, getColor.Brown))

                Case LogEnum.Chat
                    AddText(GetText(26, {Skulls}), IIf(skullType = MySkulls.Normal, dfColor, getColor.Brown))
                    ' Flags new combat text in chat unless MoveChat is 2.
                    If MoveChat <> 2 Then signalChatCombat = True

            End Select

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

#End Region

#Region "Player"

#End Region

End Module

Imports Newtonsoft.Json
Imports ORPGClient.modAdminPanel
Imports ORPGClient.modGeneral
Imports ORPGClient.modGameEditors
Imports ORPGClient.modGameLogic
Imports ORPGClient.modTypes
Imports ORPGClient.modGlobals
Imports ORPGClient.modText
Imports ORPGClient.modNetwork
Imports ORPGClient.modDataBase
Imports ORPGClient.modPlayer
Imports ORPGClient.modGraphics
Imports ORPGClient.modSound
Imports ORPGClient.modGraphicsTypes
Imports ORPGClient.modColor
Imports ORPGClient.modConstants
Imports ORPGClient.modUI
Imports ORPGClient.modLanguage
Imports ORPGClient.modInterface
Imports SFML.Window
Imports SFML.System

Partial Module modHandleData
    ''' <summary>
    ''' Fills the four hunter arrow slots, indexes 0 to 3, in order. Each slot reads a UShort number
    ''' and then an Integer value, so the body must hold exactly these four pairs in slot order.
    ''' </summary>
    Private Sub Packet_Arrow(ByVal data As Byte())
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                ' Every handler in this module starts the same way. It copies the raw bytes into a
                ' fresh ByteBuffer and reads the leading Long as the packet id. On a mismatch it
                ' exits before touching any client state.
                If buffer.ReadLong(True) <> ServerPackets.SArrow Then Exit Sub

                For i = 0 To 3
                    PlayerClasses.Hunter.Arrow(i).Num = buffer.ReadUShort(True)
                    PlayerClasses.Hunter.Arrow(i).Value = buffer.ReadInteger(True)
                Next
            End Using
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    Private Sub Packet_Bandit(ByVal data As Byte())
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SBandit Then Exit Sub

                ' banditSelect takes the single byte that follows the id.
                banditSelect = buffer.ReadByte(True)
            End Using
            ' This runs only after the Using block finishes. A mismatched id exits the Sub first,
            ' and a failed read jumps to the Catch, so in both cases cadenaBoolean is left as it
            ' was.
            cadenaBoolean = True
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Parses the large login snapshot of the player as one sequential stream. Each section must be
    ''' read in exactly this order, because a wrong count or field size in one section shifts every
    ''' field after it. Any exception abandons the rest of the snapshot and is reported with this
    ''' method's name.
    ''' </summary>
    Private Sub Packet_PlayerGameData(ByVal data As Byte())
        Try
            Dim n As Integer
            Dim X As Integer
            Dim z As Integer
            Dim StrLen As UShort

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SPlayerGameData Then Exit Sub

                PlayerCoins = buffer.ReadInteger(True)

                ' Reads 64 hotkey codes. A value of zero or less is skipped, which keeps whatever
                ' key code that slot already had.
                For n = 0 To 63
                    z = buffer.ReadInteger(True)
                    If z > 0 Then
                        PlayerHotkeys(n).KeyCode = z
                    End If
                Next

                'hotbar
                For n = 0 To 63
                    CPlayer.hotbar.allHotbar(n).type = buffer.ReadByte(True)
                    ' The slot UShort is on the wire only when the type byte is above zero. A type
                    ' of zero reads nothing more and leaves the old slot number in place.
                    If CPlayer.hotbar.allHotbar(n).type > 0 Then CPlayer.hotbar.allHotbar(n).slot = buffer.ReadUShort(True)
                Next

                'spells
                For n = 1 To 42
                    ' VB evaluates arguments left to right. Each spell therefore consumes a
                    ' UShort, then a UInteger, then a Boolean, for spells 1 to 42.
                    SetPlayerSpell(n, buffer.ReadUShort(True), buffer.ReadUInteger(True), buffer.ReadBoolean(True))
                Next

                'vars
                For n = 1 To 100
                    PlayerVars(n) = buffer.ReadByte(True)
                Next
                ' Experience arrives as a ULong, and the following TNL arrives as a Long.
                PlayerExperience = buffer.ReadULong(True)

                TNL = buffer.ReadLong(True)

                'Player Quest
                StrLen = buffer.ReadUShort(True)
                'quest
                If StrLen > 0 Then
                    ' StrLen is the number of quest entries sent. Each entry reads QuestNum,
                    ' Status, ActualTask and CurrentCount in that order.
                    For n = 1 To StrLen
                        PlayerQuest(n).QuestNum = buffer.ReadUShort(True)
                        PlayerQuest(n).Status = buffer.ReadByte(True)
                        PlayerQuest(n).ActualTask = buffer.ReadByte(True)
                        PlayerQuest(n).CurrentCount = buffer.ReadLong(True)
                        ' TaskCount is not on the wire. It is rebuilt by counting which of tasks 1
                        ' to 10 in the client's Quest table have order above zero. For example,
                        ' orders 1, 2, 3 followed by seven zeros give a TaskCount of 3.
                        PlayerQuest(n).TaskCount = 0

                        For i = 1 To 10
                            If Quest(PlayerQuest(n).QuestNum).Task(i).order > 0 Then
                                PlayerQuest(n).TaskCount += 1
                            End If
                        Next
                    Next
                End If

                'next quest
                UpdateAvailableQuests(buffer.ReadUShort(True), buffer.ReadByte(True), StrLen, buffer.ReadUShort(True))

                'Player Craft
                StrLen = buffer.ReadUShort(True)
                ' The craft count acts only as a flag. Any nonzero value is followed by exactly
                ' 255 Booleans for recipes 1 to 255, and zero means no craft data follows.
                If StrLen > 0 Then
                    For n = 1 To 255
                        PlayerCraft(n).active = buffer.ReadBoolean(True)
                    Next
                End If

                ' Reads one card level byte for each of cards 1 to StrLen.
                StrLen = buffer.ReadUShort(True)
                For n = 1 To StrLen
                    SetPlayerCardLevel(n, buffer.ReadByte(True))
                Next

                'Player Emoji
                StrLen = buffer.ReadUShort(True)
                ' The loop runs from 0 to StrLen inclusive, so StrLen+1 Shorts are read. A count
                ' of 3 reads four values. Each positive value marks the emoticon with that number
                ' as unlocked.
                For n = 0 To StrLen
                    PlayerEmoji(n) = buffer.ReadShort(True)

                    If PlayerEmoji(n) > 0 Then
                        Emoticons(PlayerEmoji(n)).Unlocked = True
                    End If
                Next

                'Player Awards
                PlayerMaxAwards = 0
                ' Reads 255 award records. Each begins with an award number X, and the level,
                ' count and date follow only when X is above zero.
                For n = 1 To 255
                    X = buffer.ReadUShort(True)

                    ' This step uses the loop slot n rather than X. It raises every slot that is
                    ' still at level 0 to level 1 before any received data can overwrite it.
                    If PlayerAwards(n).Level = 0 Then PlayerAwards(n).Level += 1

                    If X > 0 Then
                        PlayerAwards(X).Level = buffer.ReadByte(True)
                        PlayerAwards(X).Count = buffer.ReadInteger(True)
                        PlayerAwards(X).GetDate = buffer.ReadString(True)

                        ' An award counts toward PlayerMaxAwards only when it sits at its last
                        ' level with exactly the required count for that level. For example,
                        ' LevelCount 3, Level 3 and Count equal to Level(3).Required counts the
                        ' award once.
                        If PlayerAwards(X).Level = Awards(X).LevelCount Then
                            If PlayerAwards(X).Count = Awards(X).Level(Awards(X).LevelCount).Required Then
                                PlayerMaxAwards += 1
                            End If
                        End If

                    End If
                Next

                'calaveras
                For n = 0 To 1
                    ' Two Long values fill PlayerCalaveras(0) and PlayerCalaveras(1).
                    PlayerCalaveras(n) = buffer.ReadLong(True)
                Next

                'pin
                StrLen = buffer.ReadUShort(True)
                ' As with emojis, the loop bound is inclusive, so StrLen+1 Booleans are read into
                ' PlayerPin.
                For n = 0 To StrLen
                    PlayerPin(n) = buffer.ReadBoolean(True)
                Next

                'profession
                PlayerProfessionData(buffer, False)

                'daily check             
                dailyCheckPlayerDate = ConvertStrToDate(buffer.ReadString(True))
                ' The daily check date arrives as a string that is converted here. Its count byte
                ' follows directly.
                dailyCheckCount = buffer.ReadByte(True)

                StrLen = buffer.ReadUShort(True)
                For n = 1 To StrLen
                    ' PlayerInvData is handed the same buffer, so it continues reading at the
                    ' current position for inventory slots 1 to StrLen.
                    PlayerInvData(buffer, PlayerInv(n))
                Next

                StrLen = buffer.ReadUShort(True)
                For n = 1 To StrLen
                    ' Each cash inventory slot is a pair of a UShort number and a UShort value.
                    PlayerCashInv(n).num = buffer.ReadUShort(True)
                    PlayerCashInv(n).value = buffer.ReadUShort(True)
                Next

                'player cards
                PlayerStars = buffer.ReadUShort(True)
                ' PlayerStars is a UShort, followed by a one-byte PlayerStarsCount.
                PlayerStarsCount = buffer.ReadByte(True)

                'player store
                ReDim Preserve PlayerStoreData(4)
                For n = 0 To 4
                    PlayerInvData(buffer, PlayerStoreData(n).item)
                    ' Each store slot is an inventory record read through PlayerInvData, followed
                    ' by a UInteger price.
                    PlayerStoreData(n).price = buffer.ReadUInteger(True)
                Next

                'players mole
                SetPlayerMole(buffer.ReadUShort(True))
                ' The mole number comes first and the mole sprite second.
                SetPlayerMoleSprite(buffer.ReadUShort(True))

                'PlayerKeys
                For n = 0 To 5
                    ' Exactly six key numbers are read into MyPlayer.keys(0) through
                    ' MyPlayer.keys(5).
                    MyPlayer.keys(n).num = buffer.ReadUShort(True)
                Next

            End Using
        Catch ex As Exception
            GetExceptionInfo(ex, System.Reflection.MethodBase.GetCurrentMethod().Name, True)
        End Try

        ' This runs after the Try both when it succeeds and when an exception is caught. It does
        ' not run when the packet id did not match, because Exit Sub leaves the whole method.
        LoadingStrings = "load playerGameData"

    End Sub
    ''' <summary>
    ''' Applies a PvP state change sent by the server for a given player index. The index is read as
    ''' a Long but stored in a UShort, and a value that does not fit raises an exception that the
    ''' Catch reports.
    ''' </summary>
    Private Sub Packet_PVP(ByVal data As Byte())
        Try
            Dim index As UShort
            Dim state As Long

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SSendPvP Then Exit Sub

                state = buffer.ReadLong(True)
                index = buffer.ReadLong(True)
            End Using

            ' Request and Accept both store the index as playerRival and show window 41, and they
            ' differ only in the ImRival flag they set. Canceled only hides the window and keeps
            ' the rival data.
            Select Case state
                Case PlayerPVP.Request
                    playerRival = index
                    ImRival = False
                    GUIWindow(41).Visible = True

                Case PlayerPVP.Accept
                    ImRival = True
                    playerRival = index
                    GUIWindow(41).Visible = True

                Case PlayerPVP.Canceled
                    index = index
                    GUIWindow(41).Visible = False

                Case PlayerPVP.Deny
                    playerRival = 0
                    GUIWindow(41).Visible = False

                    ' ImRival is checked here, before it is cleared, so the refusal message
                    ' appears only when the flag was still false.
                    If Not ImRival Then
                        If Player(index).GetName <> vbNullString Or Player(index).GetName <> Nothing Then
                            AddText(Player(index).GetName & " ha rechazado tu invitacion a PVP.", dfColor, Nothing, False)
                        End If
                    End If

                    ImRival = False
                Case PlayerPVP.Close
                    playerRival = 0
                    GUIWindow(41).Visible = False
                    ' The cancel message is shown only when ImRival was true at the moment the
                    ' Close arrived.
                    If ImRival Then
                        If Player(index).GetName <> vbNullString Or Player(index).GetName <> Nothing Then
                            AddText(Player(index).GetName & " ha cancelado el duelo.", dfColor, Nothing, False)
                        End If
                    End If
                    ImRival = False
                Case PlayerPVP.Win
                    playerRival = 0
                    GUIWindow(41).Visible = False
                    ImRival = False
            End Select
            ' canPVP is cleared after every state, including values that match no Case. A
            ' mismatched packet id leaves it unchanged.
            canPVP = False
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads mole map data. The first buffer checks the id and copies buffer.Count - 8 bytes of
    ''' body back into data. A second buffer then parses that body from its start.
    ''' </summary>
    Private Sub Packet_MapTopoData(ByVal data As Byte())
        Try
            Dim i As Integer
            Dim n As Integer
            Dim maxNum As Integer = 50

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SMapTopoData Then Exit Sub

                data = buffer.ReadBytes(buffer.Count - 8, True)
            End Using

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                Dim isFull As Boolean = buffer.ReadBoolean(True)

                ' The default batch has 50 entries. When the isFull flag is set, 50 - 49 leaves a
                ' single entry.
                If isFull Then maxNum -= 49

                For i = 1 To maxNum
                    ' Each entry starts with an Integer that selects the MapTopo slot, followed by
                    ' its name.
                    With MapTopo(buffer.ReadInteger(True))
                        .Name = buffer.ReadString(True)

                        ' An empty name ends the entry at that point. No depth or item data
                        ' follows, and the slot keeps its old values.
                        If .Name.Length > 0 Then
                            .Depth = buffer.ReadInteger(True)

                            ' Ten triples follow, each an Integer item, an item value and a luck
                            ' value.
                            For n = 1 To 10
                                .Item(n) = buffer.ReadInteger(True)
                                .ItemVal(n) = buffer.ReadInteger(True)
                                .Luck(n) = buffer.ReadInteger(True)
                            Next n
                        End If
                    End With
                Next
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts or stops the drill state of one player. Action 1 carries a direction and a mole
    ''' sprite, while actions 2 and 3 carry only DirStar. Any other action reads nothing further and
    ''' changes nothing.
    ''' </summary>
    Private Sub Packet_TopoDrill(ByVal data As Byte())
        Dim moleSprite As UShort
        Try
            Dim n As UShort
            Dim dirStar As SByte
            Dim action As Byte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.STopo Then Exit Sub

                n = buffer.ReadUShort(True)
                action = buffer.ReadByte(True)

                With Player(n).DrillMod
                    Select Case action
                        Case 1
                            .Dir = buffer.ReadSByte(True)
                            moleSprite = buffer.ReadUShort(True)
                        Case 2, 3
                            .DirStar = buffer.ReadSByte(True)
                    End Select
                End With
            End Using

            Select Case action
                Case 1
                    Player(n).DrillMod.Active = True
                    ' Only the local player's drill UI is reset and its timer started. For other
                    ' players only Active and the sound are set.
                    If Not n = MyIndex Then
                        Else
                            drillDepth = 0
                            Timer(tmr.Drill) = 1
                            BarWidth_GuiDrill = 0

                            SetPlayerMole(moleSprite)
                    End If


                    ' When no free MapSounds slot remains, the method returns here. Active is
                    ' already true at that point, but no sound is attached.
                    If MapSoundCount + 1 > UBound(MapSounds) Then Exit Sub

                    ' The slot number is stored so that a later action 2 or 3 can stop and clear
                    ' this exact sound.
                    Player(n).DrillMod.SoundIndex = MapSoundCount + 1
                    CreateMapSound(MapSoundCount + 1, "drilled.wav", GetPlayerX(n), GetPlayerY(n))

                Case 2, 3
                    Player(n).DrillMod.Active = False

                    If Not n = MyIndex Then

                    Else
                        drillDepth = 0
                        BarWidth_GuiDrill = 0
                        Timer(tmr.Drill) = 0
                    End If

                    ' The sound is stopped and cleared only when a positive SoundIndex was
                    ' recorded by action 1.
                    If Not Player(n).DrillMod.SoundIndex <= 0 Then
                        StopSound(MapSounds(Player(n).DrillMod.SoundIndex).SoundIndex)
                        ClearMapSound(Player(n).DrillMod.SoundIndex)
                    End If

                    ' DirStar is saved before DrillMod is reset with Nothing and restored
                    ' afterwards. Of the whole drill state, only the direction just received
                    ' survives the reset.
                    dirStar = Player(n).DrillMod.DirStar
                    Player(n).DrillMod = Nothing
                    Player(n).DrillMod.DirStar = dirStar

            End Select

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    Private Sub Packet_UpdateCondition(ByVal data As Byte())
        ' index stays at zero unless CheckPacket changes it. The guard below then drops a value of
        ' 0 or above 500, so ConditionData is called only for indexes from 1 to 500.
        Dim index As Integer
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SUpdateCondition Then Exit Sub
                CheckPacket(buffer, index)

                If index = 0 Or index > 500 Then Exit Sub
                ConditionData(buffer, index)
            End Using


        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a server announcement. When the language number is zero or higher, msg is treated as
    ''' arguments for that language text and is passed as one argument only when it is not empty. A
    ''' negative number shows msg exactly as received.
    ''' </summary>
    Private Sub Packet_ServerMsg(ByVal data As Byte())
        Try
            Dim msg As String
            Dim LangNum As Lang
            Dim rgba As SFML.Graphics.Color
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SServerMsg Then Exit Sub
                LangNum = buffer.ReadShort(True)

                msg = buffer.ReadString(True)
                rgba = ConvStringToRGBA(buffer.ReadString(True))
            End Using

            If LangNum > -1 Then msg = modLanguage.GetText(LangNum, If(String.IsNullOrEmpty(msg), Nothing, {msg}))
            CreateServerAnnouncement(msg)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the snapshot packet, this packet carries both dates as native dates read with
    ''' ReadDate. The player date comes first, then the check count, then the server date.
    ''' </summary>
    Private Sub Packet_DailyCheck(ByVal data As Byte())
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> ServerPackets.SDailyCheck Then Exit Sub

                dailyCheckPlayerDate = buffer.ReadDate(True)
                dailyCheckCount = buffer.ReadByte(True)
                dailyCheckDate = buffer.ReadDate(True)
            End Using

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Updates one map item slot and then recomputes MapItems_HighIndex. A nonzero item number
    ''' fills the slot, and zero empties it.
    ''' </summary>
    Private Sub Packet_SpawnMobItem(ByVal data As Byte())
        Dim n As UShort
        Dim item As UShort
        Dim i As Long
        Dim offset As Vector2
        Dim pIndex As Integer
        Dim isAllowed As Boolean
        Try
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SSpawnMobItem Then Exit Sub
                n = buffer.ReadByte(True)
                If n = 0 Or n > 255 Then Exit Sub
                With MapItem(n)
                    item = buffer.ReadUShort(True)
                    If item > 0 Then

                        .Item.num = item
                        .Item.value = buffer.ReadUShort(True)
                        pIndex = buffer.ReadUShort(True)
                        ' The position is read first and the offset second, each as two UShorts.
                        .pos = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                        offset = New Vector2(buffer.ReadUShort(True), buffer.ReadUShort(True))
                        .Timer = 4
                        .pIndex = pIndex

                        ' X2 and XTmr are set only for an offset component that is not zero. The Y
                        ' component follows the same rule.
                        If Not offset.x = 0 Then
                            .X2 = offset.x
                            .XTmr = 32
                        End If

                        If Not offset.y = 0 Then
                            .Y2 = offset.y
                            .YTmr = 32
                        End If


                        ' In a party, the loop stops early and leaves isAllowed False when a
                        ' member matches pIndex while shareItems is on. Otherwise isAllowed is set
                        ' on the fourth pass. For example, pIndex equal to member 2 with
                        ' shareItems on stops at i=2, and with shareItems off all four passes fail
                        ' the test and i=4 sets the flag.
                        If Party.Leader > 0 Then

                            For i = 1 To 4
                                If Party.Member(i).index = .pIndex And Party.shareItems Then
                                    Exit For
                                Else
                                    If i = 4 Then
                                        isAllowed = True
                                    End If

                                End If
                            Next
                        Else
                            ' Outside a party, the pickup timer is set for every item except those
                            ' whose pIndex is the local player.
                            If Not (.pIndex = MyIndex) Then
                                isAllowed = True
                            End If
                        End If
                        'player timer

                        If isAllowed Then
                            ' pTimer is set to 35000 milliseconds after the current tick count.
                            .pTimer = GetTickCount() + 35000
                        End If

                    Else

                        If n > 0 Then
                            ' An item number of zero empties the slot by clearing its number and
                            ' value and moving its position to the origin.
                            .Item.num = Nothing
                            .Item.value = Nothing
                            .pos = New Vector2(0, 0)
                        End If

                    End If
                End With
            End Using
            ' Scans down from 255 to find the highest slot that holds an item. For example, items
            ' in slots 3 and 7 give a result of 7. If every slot is empty, the last pass at i=1
            ' sets the result to 0.
            For i = 255 To 1 Step -1
                If MapItem(i).Item.num > 0 Then
                    MapItems_HighIndex = i
                    Exit For
                Else
                    If i = 1 And MapItem(i).Item.num = 0 Then
                        MapItems_HighIndex = 0
                        Exit For
                    End If
                End If
            Next

        Catch e As Exception
            ' This handler shows the exception information in a message box, whereas the other
            ' handlers only call GetExceptionInfo.
            MsgBox(GetExceptionInfo(e).ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the contents of a player store. Five store entries are always read, each an inventory
    ''' record followed by a UInteger price.
    ''' </summary>
    Private Sub Packet_OpenPlayerStore(ByVal data As Byte())
        Try
            Dim ID As UShort
            Dim isInv As Boolean
            Dim msg As String
            Dim items() As modUI_PlayerStore.PlayerStoreItemListRec
            Dim dir As Integer

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SOpenPlayerStore Then Exit Sub

                ID = (buffer.ReadUShort(True))
                isInv = buffer.ReadBoolean(True)
                msg = buffer.ReadString(True)
                dir = buffer.ReadInteger(True)

                ReDim items(4)
                For i = 0 To 4
                    PlayerInvData(buffer, items(i).item)
                    items(i).price = buffer.ReadUInteger(True)
                Next

                buffer.Dispose()
            End Using

            ' The store window is opened, with UBound(items) = 4, only when isInv is false. Update
            ' runs in both cases.
            If isInv = False Then
                Call modUI.UI_PlayerStore.Open(UBound(items))
                PlayerStore.Status = True
                InventoryItemSelected = 0
            End If

            Call modUI.UI_PlayerStore.Update(ID, msg, dir, items)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the game hour and resets GameSeconds. The server day and month are stored into
    ''' Newspaper.
    ''' </summary>
    Private Sub Packet_ReceiveHour(ByVal data As Byte())

        Try
            Dim hr As Integer

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SSendHour Then Exit Sub

                hr = buffer.ReadInteger(True)

                ' The day byte comes directly before the month byte.
                Newspaper.ServerDay = buffer.ReadByte(True)
                Newspaper.ServerMonth = buffer.ReadByte(True)

            End Using

            GameHour = hr
            GameSeconds = Nothing

            If Not GameHour = hr Then
                frmMainGame.tmrConnect.Enabled = False
                MsgBox("HR: You has been kicked!")
                DestroyGame()
            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a chat bubble above a player. When the message text is numeric, it is used as a
    ''' language text number, and a string array of arguments is read from the rest of the buffer.
    ''' Text that is not numeric reads no array.
    ''' </summary>
    Private Sub Packet_ReceiveBubble(ByVal data As Byte())
        Try
            Dim index As UShort
            Dim rgba As SFML.Graphics.Color
            Dim pos As Vector2
            Dim msg As String
            Dim dir As Integer
            Dim time As UShort

            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)
                If buffer.ReadLong(True) <> ServerPackets.SSendBubble Then Exit Sub
                index = buffer.ReadUShort(True)
                dir = buffer.ReadByte(True)
                rgba = ConvStringToRGBA(buffer.ReadString(True))
                pos = buffer.ReadVector2(True)
                time = buffer.ReadUShort(True)
                msg = buffer.ReadString(True)
                If IsNumeric(msg) Then
                    ' Convert.ToInt16 raises an exception for text outside the Int16 range or text
                    ' it cannot parse. The Catch below then reports it and no bubble is added.
                    msg = modLanguage.GetText(Convert.ToInt16(msg), buffer.ReadStringArray())
                End If

            End Using

            AddChatBubble(index, dir, msg, rgba, pos, time)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

End Module

' Client-side game logic for the local player's inventory space, map item pickup, clicking on
' tiles, shops and the cash shop, the bank copy, clearing on-screen messages, spell casting and
' animation frames. Pickup runs CheckMapGetItem, then CheckMapItem, which uses FindOpenInvSlot to
' see whether the item fits. Casting is two steps: CastSpell runs every gate, then sets
' SpellToCast, SpellBuffer and CastNow before calling CastingSpell, which sends the cast only
' while CastNow is set and then clears it. IsPlayerBusy reads the shop, bank, trade and cash-shop
' flags that the open functions set, so it blocks both casting and pickup.
Imports ASFW
Imports ASFW.Enumerations
Imports ASFW.IO

Imports dso_characters.Enumerations

Imports dso_client_lib.Sound.Audio

Imports System.Math
Imports ORPGClient.modEnumerations
Imports ORPGClient.modGeneral
Imports ORPGClient.modGlobals
Imports ORPGClient.modTypes

Partial Module modGameLogic

#Region "Inventory"

    ''' <summary>
    ''' Checks if the player does have 
    ''' inv space over.
    ''' </summary>
    ''' <param name="itemId">The wants-to-add item</param>
    ''' <param name="itemValue">Some items have values <c>Cash etc</c></param>
    ''' <param name="fullInvMsg">If there are no space, we can display a message</param>
    ''' <returns><c>TRUE</c> if the player can add the item, else <c>FALSE</c></returns>
    Public Function InventoryFree(itemId As UShort,
                                  Optional itemValue As Integer = 0,
                                  Optional fullInvMsg As Boolean = True) As Boolean
        ' Inventory slots are scanned from 1 through this count; cash items use a separate table
        ' of Cash_MaxSlots slots.
        Const hasInvSpot As Byte = 49
        Const Cash_MaxSlots As Integer = 400

        ' Each exit path returns explicitly, so this default only stands if no Return is reached.
        InventoryFree = True

        Try
            'Error Trapping
            If NotValid(itemId, 2000) Then Return False
            ' If IsSkull's result differs from MySkulls.Count, the item is accepted at once and no
            ' slots are scanned.
            If (IsSkull(itemId) <> MySkulls.Count) Then Return True

            'Check the rarity of the item
            Select Case (Item(itemId).Rarity)
                ' For cash items a stackable item fits if any slot already holds the same id or is
                ' empty, whatever the stack size; a non-stackable item needs an empty slot.
                Case 2 'Cash items
                    'Empty slot or item is stackable
                    For i = 1 To Cash_MaxSlots

                        If Item(itemId).Stackable Then

                            If (GetPlayerCashInvItem(i).x = itemId) Then
                                Return True
                            ElseIf (GetPlayerCashInvItem(i).x = 0) Then
                                Return True
                            End If

                        Else

                            If (GetPlayerCashInvItem(i).x = 0) Then
                                Return True
                            End If

                        End If
                    Next
                Case Else 'Normal Item
                    For y = 1 To hasInvSpot

                        If Item(itemId).Stackable Then

                            'This loop is for finding stackable items already in the inventory and 
                            'incrementing its value instead of taking a new space.. the x value
                            'is the check to see if the value is above the stack limit .. if it is, then
                            'continue the loop
                            If GetPlayerInvItem(y).num = itemId Then
                                ' A matching stack that would go over 2000 is skipped and the scan
                                ' goes on, so another stack or an empty slot can still accept the
                                ' item. Example: a stack of 1950 plus 100 gives 2050, so that slot
                                ' is passed over.
                                If (GetPlayerInvItem(y).value + itemValue) > 2000 Then

                                Else
                                    Return True
                                End If

                            ElseIf GetPlayerInvItem(y).num = 0 Then
                                Return True
                            End If

                        Else
                            If GetPlayerInvItem(y).num = 0 Then
                                Return True

                            End If

                        End If
                    Next
            End Select

            ' Reached only when no slot qualified; the full-inventory text is shown unless the
            ' caller turned it off.
            If fullInvMsg Then CheckLogMsg(GetText(23, Nothing), getColor.Red)
            Return False
        Catch ex As Exception
            ' Any exception counts as "no space" so the caller never adds the item.
            GetExceptionInfo(ex, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the best slot for itemId: the first existing stack with room, or else the first
    ''' empty slot. Returns 0 for an invalid id, when nothing fits, or on an exception.
    ''' </summary>
    Public Function FindOpenInvSlot(itemId As UShort, Optional itemValue As Integer = 0) As Integer
        Dim i As Integer
        Dim tmpNum As Byte

        Try
            'error handle
            If itemId <= 0 Or itemId > 2000 Then
                ' A UShort can't be negative, so this only rejects 0 and ids above 2000.
                Return 0
            End If

            ' Example: slot 3 is empty and slot 7 holds this stackable item with value 1500.
            ' Adding 300 gives 1800, which is within 2000, so slot 7 is returned. Adding 600 gives
            ' 2100, so slot 7 is skipped and the saved slot 3 is returned.
            For i = 1 To 49
                'find open slot

                'Stackable Item Found
                If Item(itemId).Stackable AndAlso
                   GetPlayerInvItem(i).num = itemId AndAlso
                   (GetPlayerInvItem(i).value + itemValue) <= 2000 Then
                    Return i
                    'Save next free slot in case of a new item
                ElseIf GetPlayerInvItem(i).num = 0 AndAlso tmpNum = 0 Then
                    ' A non-stackable item can't join a stack, so the first empty slot ends the
                    ' search at once.
                    If Item(itemId).Stackable = False Then
                        Return i
                    Else
                        ' A stackable item keeps searching, because a later stack of the same id
                        ' is preferred to opening a new slot.
                        tmpNum = i
                    End If
                End If
            Next

            'Return Item Slot
            If tmpNum > 0 Then
                ' If this is skipped, the function ends without a Return and gives the Integer
                ' default 0, meaning no slot.
                Return tmpNum
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Check if the player going to pick something.
    ''' This function it should be inside the function ['CheckGetItem()'().
    ''' </summary>
    Public Function CheckMapItem() As Boolean
        ' Returns True when there is an item on the player's tile that this player may pick up.
        CheckMapItem = False

        Dim canTake As Boolean

        ' The scan runs from the highest index down, so the most recently indexed item on the tile
        ' is checked first.
        For i = MapItems_HighIndex To 1 Step -1
            If MapItem(i).Item.Num > 0 Then
                If (MapItem(i).Pos.x = GetPlayerX(MyIndex)) And (MapItem(i).Pos.y = GetPlayerY(MyIndex)) Then

                    ' On maps whose moral sets Bool(7), any item on the tile is takeable; the
                    ' space and owner checks are skipped.
                    If Moral(Map.Moral).Bool(7) Then
                        CheckMapItem = True
                        Exit For
                    End If

                    ' Items numbered 1 and 150 are not checked for inventory space.
                    If (MapItem(i).Item.Num <> 1) And (MapItem(i).Item.Num <> 150) Then

                        'Checks if it can add item in inventory
                        canTake = FindOpenInvSlot(MapItem(i).Item.Num, MapItem(i).Item.value) = 0
                    End If

                    ' An item reserved for another player index is skipped, and the scan looks for
                    ' another item on the same tile.
                    If MapItem(i).pIndex > 0 AndAlso MapItem(i).pIndex <> MyIndex Then Continue For
                    CheckMapItem = True

                    Exit For
                End If
            End If
        Next

        ' The message shows only when no item was takeable and the last item checked had no free
        ' slot.
        If canTake AndAlso CheckMapItem = False Then CheckLogMsg(GetText(23, Nothing), getColor.Red)
    End Function

#End Region

#Region "Interactions"

    ''' <summary>
    ''' Returns True when a click at Pos hit an interactable object, a craft bench, or a quest NPC.
    ''' The X and Y arguments are overwritten from Pos before use.
    ''' </summary>
    Public Function CheckInteraction(X As Integer, Y As Integer, Pos As Vector2) As Boolean
        Try
            CheckInteraction = False

            ' Clone servers, open trade, shop or bank windows, and a spell in progress all refuse
            ' every interaction.
            If ServerOption.Clone Then CheckInteraction = False : Exit Function

            If InTrade Or InShop > 0 Or InBank Then
                CheckInteraction = False
                Exit Function
            End If

            If SpellCasting Then CheckInteraction = False : Exit Function

            ' CheckObject is tried first; only when it reports no object are the map tiles and
            ' NPCs examined.
            If Not CheckObject() Then

                ' Did they click on a player?
                X = Pos.x
                Y = Pos.y

                If InShop <> 0 OrElse InBank Then Return False

                ' SetRealDirection is given the player's facing together with X and Y before the
                ' tile lookup.
                SetRealDirection(GetPlayer(MyIndex).dir, X, Y)

                ' Both axes are range-checked inclusively against Map.MaxX and Map.MaxY before
                ' Map.Tile is indexed.
                If Not (Y < 0 Or Y > Map.MaxY) AndAlso Not (X < 0 Or X > Map.MaxX) Then

                    Select Case Map.Tile(X, Y).Type
                        ' Only workbench and forge-ring craft tiles interact; other craft kinds
                        ' fall through and return False.
                        Case TileType.Craft 'Workbench
                            Select Case (Map.Tile(X, Y).Data2)
                                Case CraftType.WorkBench, CraftType.ForgeRing
                                    CheckInteraction = True
                                    SendInteraction(False)
                            End Select

                        Case TileType.Event
                            ' An event tile with non-empty Data4 sends the interaction but does
                            ' not set the result, so the function still returns False.
                            If Map.Tile(X, Y).Data4 <> "" Then SendInteraction(False)

                        Case TileType.NpcSpawn
                            ' Data1 on an NPC spawn tile is used as an index into Map.Npc; the
                            ' spawned NPC must have a quest number and Bool(5) set.
                            If Map.Tile(X, Y).Data1 > 0 Then
                                If Npc(Map.Npc(Map.Tile(X, Y).Data1)).Int(NpcInt.QuestNum) > 0 And Npc(Map.Npc(Map.Tile(X, Y).Data1)).Bool(5) Then
                                    PlayerSearch(New Vector2(X, Y), Map.Tile(X, Y).Data1, TargetType.Npc, False)
                                    CheckInteraction = True
                                    Return CheckInteraction
                                End If
                            End If

                            ' If the spawn-tile check fails, any live map NPC with behaviour 2 and
                            ' a quest that stands on the clicked tile is searched instead.
                            For i = 1 To MapNpc_HighIndex

                                If MapNpc(i).Num > 0 And Npc(MapNpc(i).Num).behaviour = 2 Then 'Quest
                                    If Npc(MapNpc(i).Num).Int(NpcInt.QuestNum) > 0 Then
                                        If MapNpc(i).Pos.x = X And MapNpc(i).Pos.y = Y Then
                                            PlayerSearch(New Vector2(X, Y), i, TargetType.Npc, False)
                                            CheckInteraction = True
                                            Return CheckInteraction
                                        End If
                                    End If
                                End If

                            Next

                        Case Else
                            ' Same quest-NPC scan as for spawn tiles, for every other tile type.
                            For i = 1 To MapNpc_HighIndex

                                If MapNpc(i).Num > 0 And Npc(MapNpc(i).Num).behaviour = 2 Then 'Quest
                                    If Npc(MapNpc(i).Num).Int(NpcInt.QuestNum) > 0 Then
                                        If MapNpc(i).Pos.x = X And MapNpc(i).Pos.y = Y Then
                                            PlayerSearch(New Vector2(X, Y), i, TargetType.Npc, False)
                                            CheckInteraction = True
                                            Return CheckInteraction
                                        End If
                                    End If
                                End If

                            Next

                            Exit Select
                    End Select
                End If
            Else 'Interactable object
                CheckInteraction = True
            End If
        Catch ex As Exception
            ' On an exception the result stays at its last value, which is False unless it was
            ' already set True.
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Checks if the player is available:
    ''' Inside Bank, Trade, etc. [Some actions check only the requests]
    ''' </summary>
    ''' <param name="allowRequests">Same like the name here: Using/Ignoring the request function</param>
    Public Function IsPlayerBusy(Optional allowRequests As Boolean = True) As Boolean
        ' Any open bank, trade, shop, player store, pending choice, fishing or cash shop counts as
        ' busy; casting and pickup both stop on this.
        If InBank Or InTrade Or InShop > 0 Or PlayerStore.Status Or Choice.Max > 0 _
                                                            Or FishingActive Or InCashShop Then Return True

        If Not allowRequests Then

        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True when a pickup attempt is in progress or was handled, and False when pickup
    ''' isn't possible now.
    ''' </summary>
    Public Function CheckMapGetItem(multiLoot As Boolean) As Boolean
        Try
            ' The checks run in order: alive, an item on the tile, not busy, and chat closed. Any
            ' failure returns False without sending anything.
            If Not Player(MyIndex).IsAlive Then Return False
            If Not CheckMapItem() Then Return False
            If IsPlayerBusy() Then Return False

            'Chat-Active
            If OnChat Then Return False

            ' Exit out if need be
            If GetTickCount() <= Player(MyIndex).MapGetTimer + 400 Then Return True

            ' A request is sent only when no pickup is already pending, and the 400 ms throttle
            ' restarts at that moment. Example: after a send at tick 5000, calls up to tick 5400
            ' return True without sending.
            If Not Player(MyIndex).Temp.PickUp.Item.Num > 0 Then
                Player(MyIndex).MapGetTimer = GetTickCount()
                Send_MapGetItem(multiLoot)
            End If

            ' True is returned even when a pickup was already pending and nothing was sent.
            Return True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

#Region "Waypoint | Cashshop"

    ''' <summary>
    ''' Builds the cash-shop UI first, then closes the escape menu if window 54 is showing, then
    ''' clears the tutorial and the player's worn preview.
    ''' </summary>
    Public Sub OpenCashShop()
        initUI(UIEnum.CASHSHOP, -1)
        If GUIWindow(54).Visible = True Then GUIAction(UIEnum.ESCAPEMENU, True, False)
        ClearTutorial()
        ResetPlayerWear()
        GUIAction(UIEnum.CASHSHOP, False, False)
        ' The empty branch means chat is only closed when it is open.
        If OnChat = False Then
        Else
            CloseChat()
        End If
        ' Setting InCashShop makes IsPlayerBusy report busy until the flag is cleared.
        InCashShop = True
        PlayMusic(MapRegion(WayPointType.CashShop).Music.Name, 0.9F)
    End Sub

    ''' <summary>
    ''' Opens a shop window for shopNum after NotValid accepts it against 255.
    ''' </summary>
    Public Sub OpenShop(shopNum As Integer)
        If NotValid(shopNum, 255) Then Exit Sub

        InShop = shopNum

        'Select the first slot with an item
        For i = 1 To 36
            ' Example: if trade slots 1 and 2 are empty and slot 3 has an item, SelectedShopSlot
            ' becomes 3. If all 36 are empty, the previous selection is left as it was.
            If Shop(shopNum).TradeItem(i).Item > 0 Then
                SelectedShopSlot = i
                Exit For
            End If
        Next

        ' Clears any inventory selection so nothing carried over is treated as an item chosen to
        ' sell.
        SelectedInvSlot = 0
        SelectedInvType = False
        initUI(UIEnum.SHOP, -1)
        GUIAction(UIEnum.SHOP, False, False)
    End Sub

#End Region

#Region "Bank"

    ''' <summary>
    ''' Gets the maximum available bankSlots
    ''' </summary>
    Public Function GetMaxBankSlots() As UShort
        ' Example: with PlayerBank.Slot at 16 the player has 80 bank slots.
        Return 64 + PlayerBank.Slot
    End Function

    ''' <summary>
    ''' Get the bank item in direct way.
    ''' </summary>
    Public Function GetPlayerBankItem(bankSlot As UShort) As clsItem.InventorySlot
        ' Builds a fresh InventorySlot from the local bank record, so changing the result does not
        ' change PlayerBank.
        GetPlayerBankItem = Nothing

        Try
            'Error Handle
            If NotValid(bankSlot, GetMaxBankSlots()) Then Return New clsItem.InventorySlot

            Dim bankItem As clsItem.InvItemRec
            bankItem = PlayerBank.Item(bankSlot)

            'Function
            GetPlayerBankItem = New clsItem.InventorySlot
            With GetPlayerBankItem
                .id = bankItem.Num
                .value = bankItem.value
                ' The bank record's Slot field is read as the enhancement count.
                .enhancement.count = bankItem.Slot

                ' The six upgrade values (indexes 0 to 5) are copied only when the count is above
                ' 0; otherwise Upgrade is left unset.
                If bankItem.Slot > 0 Then
                    .enhancement.Upgrade = New UShort(5) {}

                    For i = 0 To 5
                        .enhancement.Upgrade(i) = bankItem.stat(i)
                    Next
                End If
            End With
            Return GetPlayerBankItem
        Catch ex As Exception
            GetExceptionInfo(ex, False, False)
            Return New clsItem.InventorySlot
        End Try
    End Function

    Public Sub SetBankItemNum(bankslot As UShort, itemId As UShort)
        ' Changes only the item number in the local bank copy; value and stats stay as they were.
        PlayerBank.Item(bankslot).Num = itemId
    End Sub

    Public Function GetBankItemValue(bankslot As UShort) As Long
        Return PlayerBank.Item(bankslot).value
    End Function

    Public Sub SetBankItemValue(bankslot As UShort, itemValue As Long)
        PlayerBank.Item(bankslot).value = itemValue
    End Sub

#End Region

#Region "Message Clear"

    Public Sub ClearActionMsg(index As Integer)
        ' The record is reset, and Message is then set to an empty string so later reads see ""
        ' and not Nothing.
        ActionMsg(index) = Nothing
        ActionMsg(index).Message = ""

        ' The active-message count is decremented on every call, so each slot should be cleared
        ' only once.
        ActionMsgIndex -= 1
    End Sub

    Public Sub ClearNumber(Index As Integer, Optional Clear As Boolean = False)
        ' Digit and width arrays are rebuilt with 11 entries each (indexes 0 to 10).
        Number(Index) = Nothing
        With Number(Index)
            .Num = New String(10) {}
            .Width = New Long(10) {}
            .Pos = New Vector2(0, 0)
            .aMsg = ""
        End With
        ' The counter is decremented only when Clear is passed, so the slot can be reset without
        ' releasing it.
        If Clear Then NumberMsgIndex -= 1
    End Sub

    Public Sub ClearFont(Index As Byte)
        Dim i As Long

        ' Clears all 26 text entries (0 to 25), then marks the font inactive and resets its scroll
        ' and position.
        For i = 0 To 25
            Font(Index).Ascii(i) = ""
        Next

        Font(Index).Active = False
        Font(Index).Scroll = 0
        Font(Index).X = 0
        Font(Index).Y = 0
        Font(Index).Leng = 0
    End Sub

#End Region

#Region "Casting"

    ''' <summary>
    ''' Sends the spellcast to the server
    ''' </summary>
    ''' <param name="spellSlot"></param>
    ''' <param name="selectedElement"></param>
    ''' <param name="Dir"></param>
    Public Sub CastingSpell(spellSlot As Byte, selectedElement As Byte, Optional Dir As Byte = 4)
        ' Sends the cast request that CastSpell prepared. It does nothing unless CastNow is set.
        Dim Pos As Vector2, TargetNpc As UShort

        Pos = New Vector2(GetPlayerX(MyIndex), GetPlayerY(MyIndex))

        Try
            'Not casting
            If spellSlot = 0 Or spellSlot > 42 Then

                CastNow = False
            End If

            If Not CastNow Then Exit Sub

            ' SetRealDirection is given the facing direction and Pos before Pos is used to look
            ' for an NPC.
            SetRealDirection(GetPlayer(MyIndex).dir, Pos.x, Pos.y)

            ' The first map NPC standing at Pos becomes TargetNpc; if none stands there it stays
            ' 0.
            For i = 1 To MapNpc_HighIndex

                If Pos.x = MapNpc(i).Pos.x And
                   Pos.y = MapNpc(i).Pos.y Then
                    TargetNpc = i

                    Exit For

                End If

            Next

            If ServerOption.Demo Then
                ' In demo mode, casting slot 4 clears NewCharacterSpell.
                If spellSlot = 4 And NewCharacterSpell Then NewCharacterSpell = False
            End If

            Send_CastSpell(spellSlot, selectedElement, Dir, TargetNpc, Selected)

            ' Only spells with a cast time mark the player as casting, which blocks interactions
            ' until SpellCasting is cleared.
            If Spell(PlayerSpells(spellSlot).Spell).CastTime > 0 Then SpellCasting = True
            ' Clearing SpellToCast and CastNow makes sure one prepared cast is sent at most once.
            SpellToCast = 0
            CastNow = False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try


    End Sub

    ''' <summary>
    ''' Stops the movement of the player in index
    ''' </summary>
    ''' <param name="playerIndex"></param>
    Public Sub StopPlayer(playerIndex As UShort)
        ' Clearing the offset snaps the sprite onto its tile while movement stops.
        With Player(playerIndex)
            .Moving = False
            .graphics.offset = New Vector2(0, 0)

            ' The warp flag that CastSpell sets for type-4 spells is reset only for the local
            ' player.
            If playerIndex = MyIndex Then playerWarp = False
        End With
    End Sub

    ''' <summary>
    ''' Runs every gate for casting the spell in spellslot. If all pass, it fills the player's
    ''' SpellBuffer and calls CastingSpell. Each failed gate exits quietly or logs a message.
    ''' </summary>
    Public Sub CastSpell(spellslot As Integer)
        Dim SpellNum As UShort, TargetIndex As UShort, CastTime As Long
        Dim MPCost As Long, HPCost As Long, TP As Long
        Dim StrMsg As String
        Dim playerEq As Integer
        Dim SelectedElement As Byte

        Try

            If GettingMap Then Exit Sub

            SpellNum = PlayerSpells(spellslot).Spell
            ' CastTime holds the player's attack speed; it only times the projectile gate below.
            CastTime = GetPlayerAttackSpeed(MyIndex)
            ' TP and TargetIndex hold the player's own X and Y tile, used for the arena check and
            ' the range check.
            TP = GetPlayerX(MyIndex)
            TargetIndex = GetPlayerY(MyIndex)
            playerEq = Player(MyIndex).GetEquipmentId(Equipment.Weapon)


            'Look if you can interact (Trade, npc's)
            If Not CanInteract() Then
                Exit Sub
            End If

            'If you're busy
            If IsPlayerBusy() Then Exit Sub
            ' strSpell is set to a series of markers as the checks go on, recording how far the
            ' routine got.
            strSpell = "4"

            ' While a cast is still buffered, only class-basic spells may go ahead.
            If SpellBuffer > 0 And SpellCasting Then
                If Not Spell(SpellNum).ClassBasic Then
                    Exit Sub
                End If
            End If

            ' Slot must be 1 to 42 and spell 1 to 255. These are checked after the earlier
            ' Spell(SpellNum) lookup.
            If spellslot <= 0 Or spellslot > 42 Then Exit Sub
            If SpellNum = 0 Or SpellNum > 255 Then Exit Sub
            'If drill-mod active you can't cast
            If Player(MyIndex).DrillMod.Active Then Exit Sub

            If Not Player(MyIndex).IsAlive Then Exit Sub

            'If we have a Magic Shield we can't cast
            If Player(MyIndex).MagicShield.status Then Exit Sub

            'If we are stunned
            If StunDuration > 0 Then Exit Sub

            'Anti-Lagger Cast
            If CastNow Then Exit Sub

            'anti-fast spellslot :p (click quickly)
            strSpell = "5"
            ' A second call while a cast is queued cancels the queued slot instead of casting, so
            ' quick repeated clicks don't stack casts.
            If SpellToCast > 0 Then
                SpellToCast = 0
                Exit Sub
            End If

            'If the spell is a skill we can skill him while we're on shop 
            'If  our weapon is unable to cast
            If Spell(SpellNum).ClassBasic = False Then

                'if we're muted, we only can cast skills
                If CPlayer.buffs.muted Then Exit Sub
                'If our weapon is unable to cast
                If Item(playerEq).Bool(MyItemBool.noCast) Then
                    ' A weapon flagged noCast blocks non-basic spells unless the spell is marked
                    ' usable with tools.
                    If Spell(SpellNum).Bool(MySpellBool.canUseWithTools) Then
                    Else : Exit Sub
                    End If
                End If
            End If

            'If we are polymorphed, we can't cast
            'and for you, we don't want spamming too
            'It will has a different message

            If Player(MyIndex).GetPolymorph > 0 Then Exit Sub

            'If we are riding we can't cast anything
            If Player(MyIndex).Temp.Mount > 0 Then
                Exit Sub
            End If

            'cast just like a normal-attack
            If Moral(Map.Moral).Bool(_MapMoralBool._canCast) = False Then

                'if it is like a attack
                If Spell(SpellNum).ClassBasic Then
                    ' Where the map moral forbids casting, class-basic spells are turned into a
                    ' normal attack.
                    CheckAttack(0, spellslot)
                    Exit Sub
                    'Can we cast buffs if those moral is disabled?
                ElseIf Moral(Map.Moral).allow.canCastBuff Then
                    ' If the moral still allows buffs, only Buff spells continue; every other
                    ' spell gets message 643.
                    If Not Spell(SpellNum).Type = SpellType.Buff Then _
                        CheckLogMsg(GetText(643, Nothing), getColor.Red) : Exit Sub
                Else
                    CheckLogMsg(GetText(643, Nothing), getColor.Red) : Exit Sub
                End If
            End If

            'If we are on a Safe point we can't buff
            If IsValidMapPoint(TP, TargetIndex) Then

                ' Standing on an arena tile blocks casting with the same message as the moral
                ' check.
                If Map.Tile(TP, TargetIndex).Type = TileType.Arena Then
                    CheckLogMsg(GetText(643, Nothing), getColor.Red)
                    Exit Sub
                End If

            End If

            'Check if we have the level
            If Spell(SpellNum).LevelReq > Player(MyIndex).GetLevel AndAlso ServerOption.Demo = False Then
                ' The level requirement is skipped entirely on demo servers.
                StrMsg = String.Format("Esta habilidad requiere nivel {0}", Spell(SpellNum).LevelReq)
                CheckLogMsg(StrMsg, getColor.Red)
                Exit Sub
            End If

            strSpell = "7"

            'Make sure they are in range
            If MyTargetType = TargetType.Npc And MyTarget > 0 And Spell(SpellNum).Range > 0 Then
                ' The range check applies only with an NPC target and a spell range above 0;
                ' player targets are not range-checked here.
                If Not IsInRange(Spell(SpellNum).Range, TP, TargetIndex, MapNpc(MyTarget).Pos.x,
                                 MapNpc(MyTarget).Pos.y) Then
                    CheckLogMsg(GetText(7, Nothing), getColor.Red)
                    Exit Sub
                End If
            End If

            strSpell = "8"

            'We check everything and continue!
            'We send the Cast too

            MPCost = GetSpellMPCost(MyIndex, SpellNum)
            HPCost = Spell(SpellNum).HPCost

            ' Mages need an element in Selected and an equipped weapon; text 61 means no element,
            ' text 40 means no weapon.
            If CompareClass(MyIndex, PlayerClass.Mage) Then

                If Selected > 0 Then
                    SelectedElement = Selected

                End If

                If SelectedElement > 0 Then
                    If Player(MyIndex).GetEquipmentId(Equipment.Weapon) = 0 Then 'Check if WE HAVE ARMA
                        CheckLogMsg(GetText(40, Nothing), getColor.Red)
                        Exit Sub
                    End If
                Else
                    CheckLogMsg(GetText(61, Nothing), getColor.Red)
                    Exit Sub
                End If
            End If

            'If spell is cooling down we can't send
            If SpellCD(spellslot).CDTimer > 0 Then
                ' Any running cooldown blocks the cast; only non-basic spells show the cooldown
                ' message, so basic attacks fail quietly.
                If Not Spell(SpellNum).ClassBasic Then _
                    CheckLogMsg(GetText(17, Nothing), getColor.SkyBlue)

                Exit Sub
            End If

            'Has Arrow
            If CompareClass(MyIndex, PlayerClass.Archer) Then
                ' Archers choose an arrow type through Selected, which must be 0 to 2; the stock
                ' for that type must cover the spell's projectile cost.
                If Selected > 2 Then Exit Sub

                If PlayerClasses.Hunter.Arrow(Selected).Value < Spell(SpellNum).Int(MySpellInt.ProjectilCost) Then
                    CheckLogMsg(GetText(21, Nothing), getColor.Red)
                    Exit Sub
                End If

            End If

            strSpell = "12"

            'Skill-Level
            If GetPlayerVital(MyIndex, Vitals.MP) < MPCost Then
                CheckLogMsg(GetText(20, New String() {"MP"}), getColor.SkyBlue)
                Exit Sub
            End If


            strSpell = "13"
            'The spell has hpcost
            If Not HPCost <= 0 Then

                ' The HP cost grows by 1.25 per level and is stored back into a Long. Example:
                ' base 10 at level 20 gives 35; at level 3, 10 + 3.75 rounds to 14.
                HPCost += (Player(MyIndex).GetLevel * 1.25)

                If GetPlayerVital(MyIndex, Vitals.HP) < HPCost Then
                    CheckLogMsg(GetText(20, New String() {"HP"}), getColor.Red)
                    Exit Sub
                End If
            End If

            strSpell = "14"
            Select Case Spell(SpellNum).Type
                Case SpellType.DamageHP

                    If playerEq = 0 Then Exit Sub

                    ' VB And binds tighter than Or: this fails when (the spell has no AoE and
                    ' there is no target) or (the target is a hidden player).
                    If Spell(SpellNum).AoE = 0 And MyTargetType = TargetType.None Or
                       MyTargetType = TargetType.Player And IsPlayerHidden(MyTarget) Then
                        CheckLogMsg(GetText(19, Nothing), getColor.Red)
                        Exit Sub
                    End If

                Case SpellType.Warp
                    ' On maps whose moral sets Bool(14) or Bool(7), warp spells that name a
                    ' destination map are refused.
                    If Moral(Map.Moral).Bool(14) Or
                       Moral(Map.Moral).Bool(7) Then
                        If Spell(SpellNum).Map > 0 Then Exit Sub
                    End If

                ' Activation spells are the only type here that does not need a weapon.
                Case SpellType.Activation

                Case Else

                    If playerEq = 0 Then Exit Sub

            End Select

            strSpell = "14"

            Dim pDir As Byte
            With Player(MyIndex)

                If Spell(SpellNum).Type = SpellType.Projectil Then
                    'Unable to shoot strings-attacks
                    If .timer.attacking + CastTime >= GetTickCount() Then Exit Sub
                    If Spell(SpellNum).ClassBasic Then .timer.attacking = GetTickCount()
                End If

                strSpell = "15"
                'Check if we are walking? -> True = No cast!
                If Not Spell(SpellNum).CastWalking Then
                    ' A spell that can't be cast while walking is refused if the player is moving,
                    ' between tiles, or holding any direction key.
                    If .Moving OrElse
                       .GetOffset.x <> 0 OrElse .GetOffset.y <> 0 OrElse
                       IIf(DirDown OrElse
                           DirUp OrElse
                           DirLeft OrElse
                           DirRight, True, False) Then
                        CheckLogMsg(GetText(18, Nothing), getColor.Red)
                        Exit Sub
                    End If
                End If
                strSpell = "16"
                ' A new cast is only prepared when no spell animation is buffered; otherwise the
                ' call ends without casting.
                If .SpellBuffer.SpellAnim = 0 Then
                    strSpell = "17"

                    If Spell(SpellNum).Type = SpellType.Projectil Then

                        ' An archer with a hunter target shoots in targetDir; archers above level
                        ' 2 use ShootIA with the projectile's range; everyone else uses their
                        ' facing.
                        If PlayerClasses.Hunter.Target > 0 And Player(MyIndex).GetClass = PlayerClass.Archer Then
                            pDir = PlayerClasses.Hunter.targetDir
                        Else

                            If Player(MyIndex).GetLevel > 2 Then
                                Select Case Player(MyIndex).GetClass
                                    Case PlayerClass.Archer
                                        pDir = ShootIA(Projectil(Spell(SpellNum).Vital).Range, 0)
                                    Case Else : pDir = GetPlayer(MyIndex).dir
                                End Select
                            Else : pDir = GetPlayer(MyIndex).dir
                            End If

                        End If

                    Else

                        ' Type-4 spells use the facing direction; other non-projectiles use 4, the
                        ' same as CastingSpell's default Dir.
                        If Spell(SpellNum).Type = 4 Then
                            pDir = GetPlayer(MyIndex).dir
                        Else : pDir = 4
                        End If
                    End If

                    strSpell = "18"

                    If Spell(PlayerSpells(spellslot).Spell).Type = SpellType.Projectil Then
                        ' Death Scythe - Explosive Arrows
                        Select Case PlayerSpells(spellslot).Spell
                            ' Spell 2 is the only projectile that gets SpellBoom cleared; every
                            ' other projectile sets it.
                            Case 2
                                .SpellBuffer.SpellBoom = False
                            Case Else
                                .SpellBuffer.SpellBoom = True
                        End Select
                    End If


                    If Spell(SpellNum).Type = 4 Then playerWarp = True

                    ' Hoe, scythe and watering-can tools force animation 14 and fishing tools
                    ' force 13. SpellAnimNum always keeps the spell's own frame.
                    Select Case Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool
                        Case ToolCategory.Hoe, ToolCategory.Scythe, ToolCategory.WateringCan
                            .SpellBuffer.SpellAnim = 14

                        Case ToolCategory.Fishing
                            .SpellBuffer.SpellAnim = 13

                        Case Else
                            .SpellBuffer.SpellAnim = Spell(SpellNum).Frame

                    End Select

                    .SpellBuffer.SpellAnimNum = Spell(SpellNum).Frame

                    .SpellBuffer.SpellTimer = GetTickCount()

                    ' The buffer timer is pulled back by Ping so that local timing matches the
                    ' server's sooner.
                    SpellBufferTimer = GetTickCount() - Ping

                    ' These three assignments are what CastingSpell and the double-click check
                    ' read, so they must be set before the call below.
                    SpellToCast = spellslot

                    SpellBuffer = spellslot

                    CastNow = True


                    Dim check As Boolean

                    If Spell(SpellNum).Bool(MySpellBool.CutGrass) Then
                        ' A grass-cutting spell with no resource found puts the slot on cooldown
                        ' and does not call CastingSpell.
                        check = CheckResource(True)

                        If Not check Then

                            SetCooldown(SpellToCast, Spell(SpellNum).CDTime) : Exit Sub
                        End If
                    End If

                    CastingSpell(SpellToCast, SelectedElement, pDir)

                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    Public Sub SetCooldown(splSlot As Byte, splTime As UShort, Optional splClear As Boolean = False)
        Try
            ' Clearing replaces the whole record; otherwise the cooldown length and icon come from
            ' the spell currently in that slot.
            If NotValid(splSlot, 255) Then Exit Sub

            With SpellCD(splSlot)
                Dim scIndex As UShort

                If splClear Then
                    Dim empty As New SpellCDRec
                    SpellCD(splSlot) = empty
                Else
                    scIndex = PlayerSpells(splSlot).Spell

                    .SpellTime = Spell(scIndex).CDTime
                    ' Starting the timer Ping milliseconds in the past makes the local cooldown
                    ' end about when the server's does.
                    .CDTimer = GetTickCount() - Ping

                    .Icon = GetSpellIcon(Spell(scIndex).Icon)
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

#End Region

#Region "Animation"

    ''' <summary>
    ''' Moves each active layer of one animation instance forward by a frame when its duration has
    ''' passed, and frees the instance when both layers are done. It is meant to be called
    ''' repeatedly.
    ''' </summary>
    Public Sub CheckAnimInstance(index As UShort)
        Dim i As Integer, loopTime As Long, frameCount As Integer
        Dim masterSkip As Boolean

        If NotValid(AnimInstance(index).Animation, 255) Then Exit Sub

        With AnimInstance(index)
            ' Is the animation target a player?
            If .MasterSprite > 0 Then

                ' When a sprite owns the animation, it waits until MasterTimer reaches 500; adding
                ' 25 per call means 20 skipped calls if it starts at 0.
                If .MasterTimer < 500 Then
                    masterSkip = True
                End If

                .MasterTimer += 25 ' defined by Custom MaxFPS
            End If

            If Not masterSkip Then

                ' Is the layer used?
                ' Layer 0: Low layer / cast on target at start
                ' Layer 1: High layer / cast on target after finish

                For i = 0 To 1
                    If .Used(i) Then

                        ' Check if the animation is able to loop
                        loopTime = Animation(.Animation).Layer(i).Duration
                        frameCount = Animation(.Animation).Layer(i).Frames

                        ' Total time, default: 200 fps
                        If .Timer(i) + loopTime <= GetTickCount() Then

                            '--> Action Animation starts here
                            .LoopIndex(i) += 1

                            ' Used for "play social emote once"
                            If .FrameIndex(i) >= frameCount Then
                                ' If last or first loop then
                                Select Case .Duration
                                    ' Infinite duration or current time is smaller than stop-time
                                    Case 0
                                        ' With no instance Duration, a layer restarts at frame 1
                                        ' until LoopIndex passes the layer's Repeat, then stops.
                                        If .LoopIndex(i) <= Animation(.Animation).Layer(i).Repeat Then
                                            .FrameIndex(i) = 1
                                        Else
                                            .Used(i) = False
                                        End If
                                    Case Else
                                        ' A non-zero Duration is an absolute tick deadline: the
                                        ' layer keeps looping until GetTickCount passes it.
                                        If GetTickCount() <= .Duration Then
                                            .FrameIndex(i) = 1
                                        Else
                                            .Used(i) = False
                                        End If
                                End Select
                            Else
                                .FrameIndex(i) += 1 ' Change between one of them
                            End If

                            ' Updates timer for W8ing
                            .Timer(i) = GetTickCount()
                        End If
                    End If
                Next
            End If
        End With

        ' The instance is freed only after both layers have stopped.
        If Not AnimInstance(index).Used(0) And Not AnimInstance(index).Used(1) Then

            ClearAnimInstance(index)

            ' The high-water mark only drops when the freed instance is the last index, so freeing
            ' a lower slot leaves AnimationIndex unchanged.
            If AnimationIndex > 0 And index = AnimationIndex Then
                ' Finally clear the animation contents if there is no more instance
                AnimationIndex -= 1
            End If
        End If
    End Sub

#End Region

End Module

' Decides on the client whether the local player (MyIndex) may attack, gather, raise a shield,
' drill or push puzzle blocks, and advances the scrolling offsets of the map's parallax layer.
' CheckAttack is the central path: it runs a chain of state gates, picks an animation by weapon
' tool and class, may turn the player toward an adjacent target via KnightIA, and sends the attack
' only once CheckResource accepts the faced resource, whose mana cost comes from
' GetResourceMPCost. SetRealDirection turns a position and facing into the faced tile, clamped to
' the map, and CheckResource and ProcessBlockMove build on it. The routines read and write shared
' module state such as Player, Map, SpellCD and the combo counters, and most catch exceptions and
' report them through GetExceptionInfo.
Option Explicit On
Imports ORPGClient.modTypes
Imports ORPGClient.modGameLogic
Imports System.Runtime.CompilerServices

Partial Module modGameLogic

#Region "Game Logic"

    ''' <summary>
    ''' Advances the parallax offsets by one step per call for the current ParallaxType, and sets
    ''' ParallaxTimer to a value tied to the step just taken. Nothing changes while CurrentParallax
    ''' is 0.
    ''' </summary>
    Public Sub Parallax_Logic()
        If CurrentParallax > 0 Then
            Select Case CurrentParallaxType
                ' Up mode pins X to 0 and grows Y by 2 with a wrap. With ScreenHeight 600, Y goes
                ' 596, 598, 600, and the call after reaching 600 resets it to 0, because the test
                ' is strictly less than.
                Case ParallaxType.Up
                    ParallaxTimer = 15
                    ParallaxX = 0

                    If ParallaxY < ScreenHeight Then
                        ParallaxY += 2
                    Else
                        ParallaxY = 0
                    End If
                ' Left mode lowers X by 1 per call and resets it to 0 only when it equals
                ' -ScreenWidth exactly, so the wrap depends on X moving in single steps from a
                ' value above -ScreenWidth.
                Case ParallaxType.Left
                    ParallaxY = 0
                    If ParallaxX = -ScreenWidth Then
                        ParallaxX = 0
                    Else
                        ParallaxX -= 1
                    End If
                ' Symmetric sway: X swings between -18 and 18, with ParallaxChange as the
                ' direction flag (False moving left, True moving right). On the call that finds X
                ' at an end, only the flag flips and X stays put. Example from 0 moving left: the
                ' timer is 110 while X is 0 to -11 and 160 while X is -12 to -17; then the call at
                ' -18 flips the flag. Moving right, the band from -18 to -12 just left behind gets
                ' 70.
                Case ParallaxType.Simetric
                    If Not ParallaxChange Then
                        If ParallaxX <= -18 Then
                            ParallaxChange = True
                        Else
                            If ParallaxX <= -12 Then
                                ParallaxTimer = 160
                                ParallaxX -= 1
                            ElseIf ParallaxX <= 18 And ParallaxX >= 12 Then
                                ParallaxTimer = 70
                                ParallaxX -= 1
                            Else : ParallaxTimer = 110
                                ParallaxX -= 1
                            End If
                        End If
                    Else
                        If ParallaxX >= 18 Then
                            ParallaxChange = False
                        Else
                            If ParallaxX >= 12 Then
                                ParallaxTimer = 160
                                ParallaxX += 1
                            ElseIf ParallaxX >= -18 And ParallaxX <= -12 Then
                                ParallaxTimer = 70
                                ParallaxX += 1
                            Else : ParallaxTimer = 110
                                ParallaxX += 1
                            End If
                        End If
                    End If
                ' Combines a vertical scroll with the same sway as the symmetric mode. Y runs from
                ' -ScreenHeight up to 0 in steps of 1 and jumps back to -ScreenHeight on the call
                ' that finds it at 0. The timer of 10 survives only on calls that flip
                ' ParallaxChange, since every other branch below overwrites it.
                Case ParallaxType.UpLeft
                    ParallaxTimer = 10
                    If ParallaxY = 0 Then
                        ParallaxY = -ScreenHeight
                    Else
                        ParallaxY += 1
                    End If
                    If Not ParallaxChange Then
                        If ParallaxX <= -18 Then
                            ParallaxChange = True
                        Else
                            If ParallaxX <= -12 Then
                                ParallaxTimer = 160
                                ParallaxX -= 1
                            ElseIf ParallaxX <= 18 And ParallaxX >= 12 Then
                                ParallaxTimer = 70
                                ParallaxX -= 1
                            Else : ParallaxTimer = 110
                                ParallaxX -= 1
                            End If
                        End If
                    Else
                        If ParallaxX >= 18 Then
                            ParallaxChange = False
                        Else
                            If ParallaxX >= 12 Then
                                ParallaxTimer = 160
                                ParallaxX += 1
                            ElseIf ParallaxX >= -18 And ParallaxX <= -12 Then
                                ParallaxTimer = 70
                                ParallaxX += 1
                            Else : ParallaxTimer = 110
                                ParallaxX += 1
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Turns the local player toward an adjacent enemy before a melee swing, given the player's
    ''' tile. It exits without turning when the player is mid-step (non-zero offset) or when a
    ''' candidate already stands on the faced tile. Players count only on maps whose Moral allows
    ''' PvP, and NPCs only when no player was found; among several adjacent candidates the last one
    ''' examined sets the direction. Example: player at (5,5) facing Up, hostile NPC at (6,5): the
    ''' facing test fails, dir becomes Right, and the new facing is applied and sent.
    ''' </summary>
    Public Sub KnightIA(ByVal playerX As Integer, ByVal playerY As Integer)
        Try
            ' -1 means no target found; it is the sentinel tested after the player scan and in the
            ' final range check.
            Dim dir = -1
            ' Verificar que el jugador no se está moviendo.
            If Player(MyIndex).graphics.offset.x <> 0 Or
               Player(MyIndex).graphics.offset.y <> 0 Then Exit Sub
            If Moral(Map.Moral).bool(_MapMoralBool._canPVP) Then
                Dim i As Integer
                Dim list As List(Of Integer) = GetPlayerList()
                If list.Count > 0 Then
                    ' GetPlayerList is 0-based while the loop counts from 1, hence x - 1.
                    For x = 1 To list.Count
                        i = list(x - 1)
                        If i <> MyIndex Then
                            With Player(i)
                                ' A player already in front means no turn is needed, so the whole
                                ' routine stops, even if other players are adjacent.
                                Select Case GetPlayer(MyIndex).dir
                                    Case DirectionType.Up
                                        If .Pos.x = playerX And .Pos.y = playerY - 1 Then Exit Sub
                                    Case DirectionType.Down
                                        If .Pos.x = playerX And .Pos.y = playerY + 1 Then Exit Sub
                                    Case DirectionType.Left
                                        If .Pos.x = playerX - 1 And .Pos.y = playerY Then Exit Sub
                                    Case DirectionType.Right
                                        If .Pos.x = playerX + 1 And .Pos.y = playerY Then Exit Sub
                                End Select
                                If .Pos.x = playerX And .Pos.y = playerY - 1 Then
                                    dir = DirectionType.Up
                                ElseIf .Pos.x = playerX And .Pos.y = playerY + 1 Then
                                    dir = DirectionType.Down
                                ElseIf .Pos.x = playerX - 1 And .Pos.y = playerY Then
                                    dir = DirectionType.Left
                                ElseIf .Pos.x = playerX + 1 And .Pos.y = playerY Then
                                    dir = DirectionType.Right
                                End If
                            End With
                        End If
                    Next
                End If
            End If
            If dir = -1 Then
                For i = 1 To MapNpc_HighIndex
                    With MapNpc(i)
                        ' Slots with Num 0 are empty, and friendly NPCs are never turned toward.
                        If .Num > 0 And Npc(.Num).behaviour <> NpcRec.NpcBehaviour.friendly Then
                            Select Case GetPlayer(MyIndex).dir
                                Case DirectionType.Up
                                    If .Pos.x = playerX And .Pos.y = playerY - 1 Then Exit Sub
                                Case DirectionType.Down
                                    If .Pos.x = playerX And .Pos.y = playerY + 1 Then Exit Sub
                                Case DirectionType.Left
                                    If .Pos.x = playerX - 1 And .Pos.y = playerY Then Exit Sub
                                Case DirectionType.Right
                                    If .Pos.x = playerX + 1 And .Pos.y = playerY Then Exit Sub
                            End Select
                            If .Pos.x = playerX And .Pos.y = playerY - 1 Then
                                dir = DirectionType.Up
                            ElseIf .Pos.x = playerX And .Pos.y = playerY + 1 Then
                                dir = DirectionType.Down
                            ElseIf .Pos.x = playerX - 1 And .Pos.y = playerY Then
                                dir = DirectionType.Left
                            ElseIf .Pos.x = playerX + 1 And .Pos.y = playerY Then
                                dir = DirectionType.Right
                            End If
                        End If
                    End With
                Next
            End If
            ' Only values 0 to 3 are applied; -1 (nothing adjacent) falls through without sending
            ' a packet.
            If dir >= 0 And dir <= 3 Then
                Player(MyIndex).SetDir(dir)
                Send_PlayerDir()
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Mana cost of gathering the resource, reduced by the equipped weapon's mpReduce but never
    ''' below 1 when the base cost is positive. The mpReduce argument is replaced by the weapon's
    ''' value on the first lines, so the result depends on the weapon. Example: ManaCost 10 with
    ''' reduction 4 gives 6, reduction 12 gives 1, and ManaCost 0 gives 0. Any exception yields
    ''' Nothing, which is 0 for UShort.
    ''' </summary>
    Public Function GetResourceMPCost(ByVal resNum As UShort, ByVal mpReduce As UShort) As UShort
        Try
            Dim defMP As UShort = CType(Resource(resNum).Int(MyResourceInt.ManaCost), UShort)
            mpReduce = Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).uInt16(MyItemUInt16.mpReduce)
            Dim tempMp = CType(Resource(resNum).Int(MyResourceInt.ManaCost), UShort)
            ' A base cost of 0 skips the reduction entirely, so free resources stay free.
            If defMP > 0 Then
                If mpReduce >= defMP Then
                    tempMp = 1 'Minimo costo 1
                Else
                    ' The subtraction can't go below 1 here because the branch above already
                    ' caught mpReduce >= defMP.
                    tempMp = CType(Resource(resNum).Int(MyResourceInt.ManaCost) - mpReduce, UShort)
                End If
            End If

            Return tempMp
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Validates gathering from the tile the player faces: False when the faced resource needs a
    ''' higher level than the weapon's LevelReq, a specific item other than the weapon, or more MP
    ''' than the player has. Messages are drawn only when shwMessage is set. It returns True when no
    ''' resource is on the faced tile, when every check passes, and when an exception is caught.
    ''' </summary>
    Public Function CheckResource(Optional shwMessage As Boolean = False) As Boolean
        Try
            Dim tempMP As UShort
            Dim resNum As UShort
            Dim Pos = Player(MyIndex).GetPosition()
            Dim weapon = Player(MyIndex).GetEquipmentId(Equipment.Weapon)

            ' Pos is shifted one tile in the facing direction (clamped at the map edge), so every
            ' later test is about the faced tile, not the player's own.
            SetRealDirection(GetPlayer(MyIndex).Dir, Pos.x, Pos.y)
            For i = 1 To Resource_Index
                If ComparePosition(Pos, New Vector2(MapResource(i).X, MapResource(i).Y)) Then
                    ' The resource number is read from the faced tile's Data1, not from the
                    ' MapResource entry that matched.
                    resNum = CType(Map.Tile(Pos.x, Pos.y).Data1, UShort)
                    If NotValid(resNum, 100) Then Continue For
                    ' toolType 0 accepts any weapon; otherwise the weapon's Tool category must
                    ' equal the resource's toolType.
                    If Resource(resNum).toolType = 0 _
                        Or (Resource(resNum).toolType > 0 _
                        And Item(weapon).Tool = Resource(resNum).toolType) Then
                        If Resource(resNum).Int(MyResourceInt.levelReq) >
                           Item(weapon).LevelReq Then
                            If shwMessage Then CreateNumber("Weak!", getColor.Gray, 1, Pos, False, 3)
                            Return False
                        ElseIf Resource(resNum).toolRequired > 0 _
                            And Resource(resNum).toolRequired <> weapon Then
                            If shwMessage Then CreateNumber("Wrong tool!", getColor.Gray, 1, Pos, False, 3)
                            Return False
                        End If
                        tempMP = GetResourceMPCost(resNum, Item(weapon).uInt16(MyItemUInt16.mpReduce))
                        ' A cost of 0 never blocks; otherwise current MP must be at least the
                        ' reduced cost.
                        If tempMP > 0 AndAlso GetPlayerVital(MyIndex, Vitals.MP) < tempMP Then
                            If shwMessage Then CreateLogMsg(GetText(Lang.gNotManaPoints, Nothing), getColor.SkyBlue)
                            Return False
                        End If
                    Else
                        ' A tool category mismatch only shows the message; nothing is returned
                        ' here, so the loop continues and the function can still end with True.
                        If shwMessage Then CreateNumber("Wrong tool!", getColor.Gray, 1, Pos, False, 3)
                    End If
                End If
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Handles an attack request from the local player. After a chain of state gates that exit
    ''' silently, it chooses the attack by the weapon's Tool type and then by class, throttled by
    ''' weapon speed. When an animation was started, it restarts idle, starts the cooldown for the
    ''' spell in Slot, and sends the attack for Selected only if CheckResource passes. ArrowType and
    ''' Slot go on to CheckProjectilLaunch on the class 4 path.
    ''' </summary>
    Public Sub CheckAttack(Optional ArrowType As Long = 0, Optional Slot As Byte = 0)
        Try
            Dim attackspeed As Long

            Dim didAttack As Boolean
            ' Each gate below returns without feedback, so any single failed condition stops the
            ' attack.
            If Not CanInteract() Then Exit Sub

            If InBank OrElse InShop > 0 OrElse InCashShop Then Exit Sub

            If FishingActive Then Exit Sub

            If Player(MyIndex).DrillMod.Active Then Exit Sub

            If StunDuration > 0 Then Exit Sub

            If Not Player(MyIndex).IsAlive Then Exit Sub

            If Player(MyIndex).MagicShield.status Then Exit Sub

            If Player(MyIndex).SpellBuffer.SpellAnim > 0 Then Exit Sub

            If CastNow Then Exit Sub

            If Player(MyIndex).GetPolymorph > 0 Then Exit Sub

            If Player(MyIndex).Temp.Mount > 0 Then Exit Sub

            Dim wType As Integer
            ' With no weapon equipped this reads Item(0); the weapon > 0 test below rejects that
            ' case before any attack starts.
            Dim weapon = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
            wType = Item(weapon).Tool
            With Player(MyIndex)

                If weapon > 0 Then
                    attackspeed = CType(Item(weapon).Speed, Long)
                Else
                    CheckLogMsg(GetText(Lang.NotEquipped, Nothing), getColor.Red) 'No Tiene Equipado el Arma
                    Exit Sub
                End If

                'Hay que consultar si puedo atacar o estoy en lag.
                attackspeed += (.timer.attacking + Ping)
                Select Case wType
                    ' Gathering tools start only when no animation is playing; Attacking becomes
                    ' 13 for Tool value 4 and 14 for the others.
                    Case TemporaryTool.Toolaxe, TemporaryTool.ToolPick, TemporaryTool.ToolCutt, TemporaryTool.ToolFish
                        If attackspeed < GetTickCount() And .Attacking = 0 Then
                            .Attacking = IIf(wType = 4, CByte(13), CByte(14))
                            .timer.attacking = GetTickCount()
                            If Player(MyIndex).GetClass = ClassType.Guerrier Then
                                PlayerComboCount = 1
                            End If
                            didAttack = True
                        End If
                    ' Bows are throttled by speed only; unlike the other branches, an animation in
                    ' progress doesn't block them.
                    Case TemporaryTool.ToolBow
                        If attackspeed < GetTickCount() Then
                            .Attacking = 4
                            .timer.attacking = GetTickCount()
                            didAttack = True
                        End If
                    Case Else
                        ' The class number decides the attack when the weapon is neither a
                        ' gathering tool nor a bow.
                        Select Case Player(MyIndex).GetClass()
                            ' Class 4 fires projectiles and never sets didAttack, so the cooldown
                            ' and Send_Attack block below never runs for it. Outside PvP maps and
                            ' demo mode it needs a loaded arrow in one of the three hunter slots;
                            ' failing that it uses the first arrow item in inventory slots 1 to 49
                            ' instead of shooting.
                            Case 4
                                CheckObject()
                                If Moral(Map.Moral).bool(_MapMoralBool._canPVP) Or
                                   ServerOption.Demo Then
                                    CheckProjectilLaunch(CByte(ArrowType), Slot)
                                Else
                                    For i = 0 To 2
                                        If PlayerClasses.Hunter.Arrow(i).Value > 0 Then
                                            CheckProjectilLaunch(CByte(ArrowType), Slot)
                                            Return
                                        End If
                                    Next

                                    For i = 1 To 49
                                        If Item(GetInvItemNum(CByte(i))).Type = ItemType.Arrow Then
                                            SendUseItem(CByte(i))
                                            Exit Sub
                                        End If
                                    Next

                                    CheckLogMsg(IIf(weapon > 0, GetText(Lang.gArrowNeed, Nothing), GetText(Lang.NotEquipped, Nothing)),
                                                 getColor.Red)
                                End If
                            ' Class 2 always plays the same swing (Attacking 2) and doesn't use
                            ' combos.
                            Case 2
                                If attackspeed < GetTickCount() And
                                   Player(MyIndex).Attacking = 0 Then
                                    KnightIA(GetPlayer(MyIndex).Pos.x, GetPlayer(MyIndex).Pos.y)
                                    .Attacking = 2
                                    PlaySound("dagger_2.wav")
                                    .timer.attacking = GetTickCount()
                                    didAttack = True
                                End If
                            Case Else
                                If attackspeed < GetTickCount() And
                                   Player(MyIndex).Attacking = 0 Then
                                    If Player(MyIndex).GetMap() <> 87 Then
                                        KnightIA(GetPlayer(MyIndex).Pos.x, GetPlayer(MyIndex).Pos.y)
                                    End If
                                    ' Combo chain: if the previous swing was recent
                                    ' (PlayerComboTimer 9 or less), the step goes 1, 2, 3 and back
                                    ' to 1; otherwise it restarts at 1. The timer is zeroed after
                                    ' every swing below.
                                    If PlayerComboTimer <= 9 Then
                                        If PlayerComboCount < 3 Then
                                            PlayerComboCount += 1
                                        Else
                                            PlayerComboCount = 1
                                        End If
                                    Else
                                        PlayerComboCount = 1
                                    End If
                                    ' Only a failing first step aborts with the slots message; a
                                    ' failing second or third step still plays with the cached
                                    ' combo entry.
                                    If Not CanUseCombo(PlayerComboCount) Then
                                        If PlayerComboCount = 1 Then
                                            CheckLogMsg("¡No tienes slots suficientes!", getColor.Red)
                                            Exit Sub
                                        End If
                                    End If
                                    ' The animation frame and sound come from the spell cached for
                                    ' this combo step; SpellAnim 2, for example, plays
                                    ' "sword02.wav".
                                    .Attacking = Spell(ComboCache(PlayerComboCount).Num).Frame
                                    PlaySound(String.Format("sword0{0}.wav", Spell(ComboCache(PlayerComboCount).Num).SpellAnim))
                                    .timer.attacking = GetTickCount()
                                    PlayerComboTimer = 0
                                    didAttack = True
                                End If
                        End Select
                End Select
            End With
            ' Attacking must still be non-zero, since a combo spell with Frame 0 starts nothing
            ' even though didAttack is set.
            If didAttack And Player(MyIndex).Attacking > 0 Then
                CheckObject()
                With Player(MyIndex).equipment.idle
                    .Start()
                End With 'Reset Movements
                ' The cooldown for Slot starts here, backdated by Ping, and its icon comes from
                ' the spell learned in that slot; Slot defaults to 0.
                SpellCD(Slot).CDTimer = GetTickCount - Ping
                SpellCD(Slot).SpellTime = 1
                SpellCD(Slot).Icon = Spell(PlayerSpells(Slot).Spell).Icon
                ' This check runs after the animation and cooldown have started, so a rejected
                ' gather still plays locally but sends no attack packet.
                If Not CheckResource(True) Then Exit Sub
                Send_Attack(Selected)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for a script tile under the player and, on the first match, shows a text line from
    ''' Language(0) as a chat bubble and returns True. The tile must have Data2 0, Data3 equal to
    ''' the tested direction, and Data1 from 1 to 255, which indexes the text. Both entries tested
    ''' use the player's own tile: the first with direction value 4, the second with the current
    ''' facing. An exception leaves the default False.
    ''' </summary>
    Public Function CheckObject() As Boolean
        Dim nPosX = GetPlayerX(MyIndex),
            nPosY = GetPlayerY(MyIndex),
            npcNum As Integer
        Try
            CheckObject = False
            Dim rX(1) As Byte,
                rY(1) As Byte,
                rDir(1) As Byte
            ' CByte throws for coordinates above 255, and the catch then leaves the result False.
            rX(0) = CByte(nPosX)
            rY(0) = CByte(nPosY)
            rDir(0) = 4

            rX(1) = CByte(GetPlayerX(MyIndex))
            rY(1) = CByte(GetPlayerY(MyIndex))
            rDir(1) = GetPlayer(MyIndex).Dir
            For i = 0 To 1
                ' A coordinate past the map bounds ends the scan entirely, skipping the second
                ' entry too.
                If Map.MaxX < rX(i) Or
                   Map.MaxY < rY(i) Then
                    Exit For
                End If
                With Map.Tile(rX(i), rY(i))
                    If .Type = TileType.Script And .Data2 = 0 Then
                        npcNum = .Data1
                        If .Data3 = rDir(i) AndAlso (npcNum > 0 And npcNum <= Byte.MaxValue) Then
                            AddChatBubble(MyIndex, 1, Language(0).Text(npcNum).Message, getColor.Brown, New Vector2(0, 0), 5)
                            Return True
                        End If
                    End If
                End With
            Next
            Return False
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' True when any map NPC, friendly or not, stands on the tile that player Index faces. Facing a
    ''' map edge returns the default False before any search.
    ''' </summary>
    Public Function CanPlayerAttackNpc(Index As Integer) As Boolean
        Try
            Dim x As Integer
            Dim y As Integer

            Select Case GetPlayer(Index).dir
                Case DirectionType.Up
                    ' Exit out if we are not facing the top of the map
                    If GetPlayerY(Index) = 0 Then Exit Function
                    x = GetPlayerX(Index)
                    y = GetPlayerY(Index) - 1 ' Calculate the new distance
                Case DirectionType.Down
                    If GetPlayerY(Index) = Map.MaxY Then Exit Function
                    x = GetPlayerX(Index)
                    y = GetPlayerY(Index) + 1 ' Calculate the new distance
                Case DirectionType.Left
                    If GetPlayerX(Index) = 0 Then Exit Function
                    x = GetPlayerX(Index) - 1  ' Calculate the new distance
                    y = GetPlayerY(Index)
                Case DirectionType.Right
                    If GetPlayerX(Index) = Map.MaxX Then Exit Function
                    x = GetPlayerX(Index) + 1 ' Calculate the new distance
                    y = GetPlayerY(Index)
            End Select

            ' Slots with Num 0 are empty and skipped; the first match ends the search.
            For i = 1 To MapNpc_HighIndex
                If MapNpc(i).Num > 0 Then
                    If MapNpc(i).Pos.x = x And MapNpc(i).Pos.y = y Then
                        CanPlayerAttackNpc = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            CanPlayerAttackNpc = False
        End Try
    End Function

    '-------------------------
    ' Sistema de Puzzles
    '--------------------------
    Public Function IsInEsia() As Boolean
        ' Reads quest 39's entry for the local player; the result is True when its Status is 2, or
        ' when Status is 1 with ActualTask 7.
        Dim numQuest = GetPlayerQuestNum(MyIndex, 39)
        If PlayerQuest(numQuest).Status = 2 Then
            Return True
        ElseIf PlayerQuest(numQuest).Status = 1 And PlayerQuest(numQuest).ActualTask = 7 Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' True when the tile in front of the local player exists, is not Blocked, has no SpecialDeco
    ''' topo, and holds no playing player on the same map. Example: at (3,0) facing Up, y - 1 is
    ''' negative and the result is False. A direction outside the four tests the player's own tile.
    ''' </summary>
    Public Function CanTopoDrill() As Boolean
        Dim x As Integer,
            y As Integer

        CanTopoDrill = False
        x = GetPlayerX(MyIndex)
        y = GetPlayerY(MyIndex)

        Select Case GetPlayer(MyIndex).dir
            Case DirectionType.Down
                If y + 1 > Map.MaxY Then Return False
                y += 1
            Case DirectionType.Up
                If y - 1 < 0 Then Return False
                y -= 1
            Case DirectionType.Right
                If x + 1 > Map.MaxX Then Return False
                x += 1
            Case DirectionType.Left
                If x - 1 < 0 Then Return False
                x -= 1
        End Select

        If Map.Tile(x, y).Type = TileType.Blocked Or Map.Tile(x, y).Topo = TopoType.SpecialDeco Then
            CanTopoDrill = False
        Else
            Dim i As Integer
            ' Only players for whom IsPlaying is true and whose map matches count as occupying the
            ' tile.
            Dim list As List(Of Integer) = GetPlayerList()
            If list.Count > 0 Then
                For z = 1 To list.Count
                    i = list(z - 1)
                    If IsPlaying(i) And Player(i).GetMap = Player(MyIndex).GetMap Then
                        If GetPlayerX(CType(i, UShort)) = x And GetPlayerY(CType(i, UShort)) = y Then
                            Return False
                        End If
                    End If
                Next
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Raises the local player's magic shield from spellSlot and tells the server. It refuses while
    ''' dead, casting, stunned, stopped, or in a bank, trade or shop. It also refuses while the
    ''' shield's slot is on cooldown, when shield HP is 0 or less, or when the shield is already up.
    ''' </summary>
    Public Sub CheckDefensa(spellSlot As Byte)
        Try
            If Not Player(MyIndex).IsAlive Then Exit Sub

            If SpellCasting Then Exit Sub

            ' The cooldown is read from the slot stored by the previous activation, before
            ' spellSlot replaces it below.
            If SpellCD(PlayerMagicShield.Slot).SpellTime > 0 Then Exit Sub

            If Player(MyIndex).MagicShield.HP <= 0 Then Exit Sub

            If InBank Or InTrade Or InShop > 0 Or StunDuration > 0 Or
               StopDuration Then Exit Sub

            If Player(MyIndex).MagicShield.status Then Exit Sub

            ' Both the module-level shield state and the player's own MagicShield flag are set;
            ' the player's flag is the one CheckAttack and the check above read.
            PlayerMagicShield.status = True
            PlayerMagicShield.Slot = spellSlot
            Player(MyIndex).MagicShield.status = True

            'Send a packet
            Using bf As New ByteBuffer
                ' Packet layout: the CDefensa id, then True to raise the shield.
                bf.WriteLong(ClientPackets.CDefensa)
                bf.WriteBoolean(True)
                SendData(bf.ToArray())
            End Using
            PlaySound("shield_4.wav")
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves (x, y) one tile in direction Dir in place through ByRef, unless that would leave the
    ''' map, in which case the value stays. Example: y = 0 facing Up stays 0, while x = 5 facing
    ''' Right becomes 6 when Map.MaxX is at least 6. A Dir matching none of the four cases leaves
    ''' both unchanged, so callers can't tell an edge from a real step without comparing
    ''' coordinates.
    ''' </summary>
    Public Sub SetRealDirection(ByVal Dir As Integer,
                             ByRef x As Integer,
                             ByRef y As Integer)
        Select Case Dir
            Case DirectionType.Up : If y > 0 Then y -= 1
            Case DirectionType.Down : If y < Map.MaxY Then y += 1
            Case DirectionType.Left : If x > 0 Then x -= 1
            Case DirectionType.Right : If x < Map.MaxX Then x += 1
        End Select
    End Sub

    ''' <summary>
    ''' Decides whether Index may step in direction Dir given the map's puzzles, and pushes a
    ''' movable cube as a side effect. It returns True when the map has no puzzles or the faced tile
    ''' hits no cell that stops it. A Block cube stops it. A Move cube is pushed one cell further
    ''' only if the puzzle's Status is 0 and the destination is inside the same puzzle, empty, and
    ''' allowed by its DirBlock.
    ''' </summary>
    Public Function ProcessBlockMove(Index As Integer, Pos As Vector2, Dir As Byte)
        If Map.Puzzle.Count = 0 Then
            Return True
        End If
        Dim block_x As Integer,
            block_y As Integer,
            x As Integer,
            y As Integer,
            var_x As Integer,
            var_y As Integer,
            mapNum = Player(Index).GetMap()
        block_x = GetPlayerX(CType(Index, UShort))
        block_y = GetPlayerY(CType(Index, UShort))
        SetRealDirection(Dir, block_x, block_y)

        For i = 1 To Map.Puzzle.Count
            With PlayPuzzle(Map.Puzzle.Index(i)).Data
                ' Puzzle bounds are inclusive: with Point (10,4) and Size (3,3), tiles 10 to 12
                ' and 4 to 6 belong to it.
                If (block_x >= .Point.x And block_x <= .Point.x + .Size.x - 1) Then
                    If (block_y >= .Point.y And block_y <= .Point.y + .Size.y - 1) Then
                        ' Cube indexes are 1-based: faced tile (11,5) in that puzzle is cube
                        ' (2,2).
                        x = block_x - .Point.x + 1
                        y = block_y - .Point.y + 1
                        If .Cube(x, y).Block Then
                            Return False
                        ElseIf .Cube(x, y).Move Then
                            If PlayPuzzle(Map.Puzzle.Index(i)).Status > 0 Then
                                Return False
                            End If
                            ' The block's destination is one more step in Dir. Because
                            ' SetRealDirection clamps, a block on the map edge gets the same
                            ' coordinates back, lands on its own Move cube, and the push is
                            ' refused.
                            SetRealDirection(Dir, block_x, block_y)
                            If block_y < 0 Or block_y > Map.MaxY Or block_x < 0 Or block_x > Map.MaxX Then
                                Return False
                            End If
                            var_x = block_x - .Point.x + 1
                            var_y = block_y - .Point.y + 1
                            If block_x < .Point.x Or block_x > .Point.x + .Size.x - 1 Then Return False
                            If block_y < .Point.y Or block_y > .Point.y + .Size.y - 1 Then Return False
                            If .Cube(var_x, var_y).Block Or .Cube(var_x, var_y).Move Then
                                Return False
                            End If
                            ' DirBlock is tested with Dir + 1, a numbering one above Dir itself.
                            If isDirBlocked(Map.Tile(block_x, block_y).DirBlock, CByte(Dir + 1)) Then
                                Return False
                            End If
                            ' The cube record is copied to its new cell, the old cell is cleared,
                            ' and isPlayerMove records Index as the pusher.
                            .Cube(var_x, var_y) = .Cube(x, y)
                            .Cube(x, y) = Nothing
                            .Cube(var_x, var_y).isPlayerMove = Index
                        End If
                    End If
                End If
            End With
        Next

        ' True here also follows a successful push.
        Return True
    End Function

#End Region

End Module

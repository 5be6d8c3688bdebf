' Per-tick client routines that advance players, NPCs, projectiles, bars, spell cooldowns,
' drilling, dropped-item bounces and two scrolling texts. They share and mutate global state such
' as Player, MapNpc, MapItem, SpellCD and AnimatedText rather than returning results.
' ProjectilLogic drives ProjectilMove once per projectile slot, and ProjectilMove relies on
' IsNpcVisible and ComparePosition to decide hits. ProcessKeys turns numpad presses into movement,
' demo messages and spell casts when the clone option is on. Most routines are built from counters
' that change by a fixed step on each call, so animation speed depends on how often they are
' called.
Option Explicit On

Imports SFML.Audio
Imports SFML.Graphics

Partial Module modGameLogic

    ''' <summary>
    ''' Advances movement and per-call timers for players, then for map NPCs. Named players are
    ''' collected first and only they are visited. The NPC pass moves each occupied slot and runs a
    ''' vertical bounce driven by Offset.Type and Offset.Toggle.
    ''' </summary>
    Public Sub WalkLogic()
        Dim rIndex As Integer
        ' With this step of 1, the pick-up timer grows by 20 and the master timer by 25 on each
        ' call. A pick-up timer starting at 0 therefore reaches the 400 cut-off on the 20th call.
        Const walkBltAdd As Integer = 1

        Try

            ' Player
            ' Loop through entire player array
            Dim tempPlayer As New List(Of Integer)
            For i = 1 To Player_HighIndex

                If Not String.IsNullOrEmpty(Player(i).GetName) Then
                    tempPlayer.Add(i)
                End If

            Next

            If tempPlayer.Count > 0 Then
                For i = 1 To tempPlayer.Count

                    rIndex = tempPlayer(i - 1)

                    ' Only playing slots are moved, but every named slot still gets its pick-up
                    ' and master timers advanced below.
                    If IsPlaying(rIndex) Then
                        ProcessMovement(rIndex)
                    End If

                    With Player(rIndex).Temp

                        ' Pick Up Timer 
                        If .PickUp.Item.Num > 0 Then
                            .PickUp.Timer += walkBltAdd * 20
                            If .PickUp.Timer >= 400 Then
                                ' Resets the pick-up entry once the timer reaches 400, so the
                                ' Item.Num > 0 test stops further counting.
                                .PickUp = Nothing
                            End If
                        End If

                        ' Text
                        If .MasterSprite > 0 Then
                            .MasterTimer += walkBltAdd * 25
                        End If

                    End With

                Next

            End If

            ' Npcs
            If MapNpc_HighIndex > 0 Then
                For rIndex = 1 To MapNpc_HighIndex

                    If MapNpc(rIndex).Num > 0 Then

                        ProcessNpcMovement(rIndex)

                        ' Bounce: while Toggle is True, Y rises by 2 up to 16, then Toggle flips.
                        ' While False, Y falls by 2 back to 0, and then Type is reset to 0 to end
                        ' the effect. Starting from Y = 0 this takes 8 rising calls, 1 flip call,
                        ' 8 falling calls and a final reset call.
                        If MapNpc(rIndex).Offset.Type > 0 Then
                            Select Case MapNpc(rIndex).Offset.Toggle
                                Case True
                                    If MapNpc(rIndex).Offset.Y < 16 Then
                                        MapNpc(rIndex).Offset.Y += 2
                                    Else

                                        MapNpc(rIndex).Offset.Toggle = False
                                    End If

                                Case False
                                    If MapNpc(rIndex).Offset.Y > 0 Then
                                        MapNpc(rIndex).Offset.Y = CInt(MapNpc(rIndex).Offset.Y) - 2
                                    Else
                                        MapNpc(rIndex).Offset.Type = 0
                                        MapNpc(rIndex).Offset.Toggle = False
                                    End If
                            End Select
                        End If

                        ' Counts one per call for every occupied NPC slot, whether or not it is
                        ' bouncing.
                        MapNpc(rIndex).AnimTimer += 1

                    End If

                Next

            End If

        Catch ex As ArgumentOutOfRangeException

        Catch ex As Exception
            ' Index-range errors are swallowed without a report, which abandons the rest of this
            ' call's pass. Other errors are reported.
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing while a map is being fetched. For every listed player, it calls ProjectilMove
    ''' for slots 1..5 that exist in that player's ProjecTil array. This matches the 1..5 bound
    ''' ProjectilMove enforces.
    ''' </summary>
    Public Sub ProjectilLogic()
        Try
            If GettingMap Then Exit Sub
            Dim tempPlayer = GetPlayerList()
            Dim rIndex As Integer
            If tempPlayer.Count > 0 Then
                For i = 1 To tempPlayer.Count
                    rIndex = tempPlayer(i - 1)
                    For p = 1 To 5
                        If Not IsNothing(Player(rIndex).ProjecTil) Then
                            If UBound(Player(rIndex).ProjecTil) >= p Then
                                ProjectilMove(rIndex, p)
                            End If
                        End If
                    Next

                Next

            End If


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only runs when ServerOption.Clone is set. strKeys is overwritten with a progress marker at
    ''' each stage, so its last value shows how far the method got. A released direction key clears
    ''' its Dir flag. Numpad 2 and 8 map to direction 1 and 0. Numpad 4 and 6 map to 2 and 3 and
    ''' work only outside the class-selection stage.
    ''' </summary>
    Public Sub ProcessKeys()

        If Not ServerOption.Clone Then Exit Sub
        strKeys = "1"
        ' Move Down
        If GetAsyncKeyState(Keys.NumPad2) Then
            MoveToDir(1, False)
            If DemoQuest.stageClass Then
                ' DemoButton_SelectClass latches after the first send, so holding the key sends
                ' the selection only once until something clears the flag.
                If Not DemoQuest.PTwoSelected And DemoButton_SelectClass = False Then
                    SendDemoValue(1, 0, 0)
                    DemoButton_SelectClass = True
                End If
            End If
        Else
            DirDown = False
        End If

        ' Move Up
        If GetAsyncKeyState(Keys.NumPad8) Then
            MoveToDir(0, False)
            If DemoQuest.stageClass Then
                If Not DemoQuest.PTwoSelected And DemoButton_SelectClass = False Then
                    SendDemoValue(0, 0, 0)
                    DemoButton_SelectClass = True
                End If
            End If
        Else
            DirUp = False
        End If

        If Not DemoQuest.stageClass Then

            ' Move Left
            If GetAsyncKeyState(Keys.NumPad4) Then
                MoveToDir(2, False)
            Else
                DirLeft = False
            End If

            ' Move Right
            If GetAsyncKeyState(Keys.NumPad6) Then
                MoveToDir(3, False)
            Else
                DirRight = False
            End If

        End If

        strKeys = "2"

        If GetAsyncKeyState(Keys.NumPad5) Then
            strKeys = "2.5"
            ' In the class stage, numpad 5 sends the accept value once, guarded by
            ' DemoButton_AcceptClass, and returns.
            If DemoQuest.stageClass And DemoButton_AcceptClass = False Then
                SendDemoValue(2, 0, 0)
                DemoButton_AcceptClass = True
                Exit Sub
            End If

            If Not DemoQuest.stageClass Then
                ' Scans spell slots 0..42 and acts on the first class-basic spell whose type is
                ' Attack or HealHP, then returns. Druids attack with the fixed arguments (2, 5)
                ' instead of the slot's spell.
                For i = 0 To 42
                    With PlayerSpells(i)
                        If Spell(.Spell).ClassBasic = True Then
                            Select Case Spell(.Spell).Type
                                Case SpellType.Attack
                                    If CompareClass(MyIndex, PlayerClass.Druid) Then
                                        CheckAttack(2, 5)
                                    Else
                                        CheckAttack(.Spell, i)
                                    End If
                                    Exit Sub

                                Case SpellType.HealHP
                                    CastSpell(i)
                                    Exit Sub
                            End Select

                        End If
                    End With
                Next
            End If
        End If

        strKeys = "3"

        If Not DemoQuest.stageClass Then
            If GetAsyncKeyState(Keys.NumPad3) Then
                strKeys = "3.1"
                If Not inString() Then
                    strKeys = "3.2"
                    ' The consumable cooldown flag is cleared after sending, so item slot 1 is
                    ' used at most once until the flag is set true again.
                    If MyPlayer.cooldown.inventory.consumable Then
                        strKeys = "3.3"
                        SendUseItem(1)
                        MyPlayer.cooldown.inventory.consumable = False
                    End If
                End If
            End If

            strKeys = "4"
            ' Numpad 7 and 9 each return after acting. Numpad 1 is therefore only checked when
            ' neither of them is held.
            If GetAsyncKeyState(Keys.NumPad7) Then
                strKeys = "4.5"
                If Player(MyIndex).GetClass = PlayerClass.Druid Then
                    CastSpell(4)
                Else
                    CastSpell(4)
                End If

                Exit Sub
            End If

            strKeys = "5"
            If GetAsyncKeyState(Keys.NumPad9) Then
                strKeys = "5.5"
                If Player(MyIndex).GetClass = PlayerClass.Druid Then
                    ' Druids launch a projectile with (9, 3) here, while other classes cast spell
                    ' slot 3.
                    CheckProjectilLaunch(9, 3)
                Else
                    CastSpell(3)
                End If

                Exit Sub
            End If

            strKeys = "6"
            If GetAsyncKeyState(Keys.NumPad1) Then
                strKeys = "6.5"
                CastSpell(2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False if either position is Nothing. Otherwise it returns True only when both x and
    ''' y are equal.
    ''' </summary>
    Public Function ComparePosition(ByVal posX As Vector2, ByVal posY As Vector2) As Boolean
        If IsNothing(posX) Or IsNothing(posY) Then
            Return False
        Else
            Return posX.x = posY.x And posX.y = posY.y
        End If
    End Function

    ''' <summary>
    ''' An NPC is visible when it requires no variable (RequireVar = 0). It is also visible when the
    ''' required player variable's set state (value &gt; 0) equals bool(7). Example: RequireVar = 5,
    ''' PlayerVars(5) = 0 and bool(7) = False gives visible, while bool(7) = True hides it. And
    ''' binds tighter than Or here. PlayerVars is read even when RequireVar is 0, so index 0 must
    ''' exist.
    ''' </summary>
    Public Function IsNpcVisible(ByVal npcId As UShort) As Boolean
        Dim varIsSet As Boolean = PlayerVars(Npc(npcId).RequireVar) > 0
        Return Npc(npcId).RequireVar = 0 Or Npc(npcId).RequireVar > 0 And varIsSet = Npc(npcId).bool(7)
    End Function

    ''' <summary>
    ''' Applies the same rule as IsNpcVisible, but reads PlayerVars only when a variable is actually
    ''' required.
    ''' </summary>
    Public Function CanDrawNpc(ByVal npcId As UShort) As Boolean
        If Npc(npcId).RequireVar > 0 Then
            Dim varIsSet As Boolean = PlayerVars(Npc(npcId).RequireVar) > 0
            If varIsSet <> Npc(npcId).bool(7) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Steps one projectile of a player and resolves collisions. The projectile moves one tile each
    ''' time GetTickCount passes TravelTime. It is then destroyed on leaving its range or the map,
    ''' on hitting a blocking tile, or on reaching another hittable player. A visible NPC on the
    ''' tile also clears it. All errors are swallowed silently.
    ''' </summary>
    Public Sub ProjectilMove(ByVal Index As UShort, ByVal playerProjectil As Byte)
        Try
            If Index = 0 Or Index > MAX_PLAYERS Then Exit Sub
            If playerProjectil = 0 Or playerProjectil > 5 Then Exit Sub

            Dim projX, projY, combo As Integer
            Dim canHit As Boolean
            Dim tempPlayer As List(Of Integer)
            Dim target As Integer

            Dim projNum As UShort = Player(Index).ProjecTil(playerProjectil).Num
            ' Projectile numbers rejected by NotValid against 100 are ignored without moving.
            If NotValid(projNum, 100) Then Exit Sub

            If GetTickCount() > Player(Index).ProjecTil(playerProjectil).TravelTime Then
                With Player(Index).ProjecTil(playerProjectil)
                    Select Case .Direction
                        Case 1
                            .Y -= 1
                            ' The projectile dies one tile past its range from the start point.
                            ' Example: StateY = 10, Range = 3, direction 1: Y becomes 9, 8, 7, and
                            ' the step to 6 (10 - 3 - 1) destroys it, so Range tiles are
                            ' travelled.
                            If .Y = .StateY - Projectil(projNum).Range - 1 Then GoTo DestroyProjectil
                        Case 0
                            .Y += 1
                            If .Y = .StateY + Projectil(projNum).Range + 1 Then GoTo DestroyProjectil
                        Case 2
                            .X += 1
                            If .X = .StateX + Projectil(projNum).Range + 1 Then GoTo DestroyProjectil
                        Case 3
                            .X -= 1
                            If .X = .StateX - Projectil(projNum).Range - 1 Then GoTo DestroyProjectil
                    End Select
                    ' Schedules the next step Speed ticks from now, so a larger Speed means a
                    ' slower projectile.
                    .TravelTime = GetTickCount() + Projectil(projNum).Speed
                End With
            End If

            projX = Player(Index).ProjecTil(playerProjectil).X
            projY = Player(Index).ProjecTil(playerProjectil).Y
            combo = Player(Index).ProjecTil(playerProjectil).Combo

            ' Coordinates outside 0..MaxX or 0..MaxY are destroyed before Map.Tile is indexed.
            If projX > Map.MaxX Or projY > Map.MaxY Or projX < 0 Or projY < 0 Then GoTo DestroyProjectil

            ' Tile type 1 always stops the projectile. Type 7 stops it unless the resource on that
            ' tile has ResourceType 4.
            Select Case Map.Tile(projX, projY).Type
                Case 1
                    GoTo DestroyProjectil
                Case 7
                    If Resource(Map.Tile(projX, projY).Data1).ResourceType <> 4 Then GoTo DestroyProjectil
            End Select

            ' Npcs
            If MapNpc_HighIndex > 0 Then
                For npcIndex = 1 To MapNpc_HighIndex
                    ' A null reference from one NPC slot is swallowed, so the scan continues with
                    ' the next NPC.
                    Try
                        If MapNpc(npcIndex).Num > 0 And Not IsNothing(MapNpc(npcIndex).Pos) Then
                            If IsNpcVisible(MapNpc(npcIndex).Num) And projX = MapNpc(npcIndex).Pos.x And projY = MapNpc(npcIndex).Pos.y Then
                                ' An NPC hit clears the projectile directly and returns without
                                ' passing through DestroyProjectil.
                                ClearProjectil(Index, playerProjectil)
                                Exit Sub
                            End If
                        End If
                    Catch ex As NullReferenceException

                    End Try
                Next
            End If

            ' Players
            tempPlayer = GetPlayerList()
            If tempPlayer.Count > 0 Then
                For i = 1 To tempPlayer.Count
                    target = tempPlayer(i - 1)
                    ' The owner can never be hit by its own projectile.
                    If target <> Index And ComparePosition(Player(target).GetPosition, New Vector2(projX, projY)) Then
                        ' Player hits only count when the map's moral allows it via bool(1).
                        ' Otherwise the projectile passes over players.
                        If Moral(Map.Moral).bool(1) Then
                            canHit = True
                            ' Members of the local party are excluded from being hit.
                            If Party.MemberCount > 0 Then
                                For m = 1 To Party.MemberCount
                                    If target = Party.Member(m).index Then
                                        canHit = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If canHit Then
                                Player(Index).SpellBuffer.SpellBoom = False
                                GoTo DestroyProjectil
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception

        End Try

        ' Stops normal flow, including after a swallowed error, from falling into the destroy
        ' label.
        Exit Sub

' Reached by GoTo for range end, map bounds, blocking tiles and player hits. It resets SpellBoom
' and clears the slot.
DestroyProjectil:
        Player(Index).SpellBuffer.SpellBoom = False
        ClearProjectil(Index, playerProjectil)
    End Sub

    ''' <summary>
    ''' Calls SetBarWidth for each max/current pair: the drill bar only while drilling, profession
    ''' bars 0..5, and HP/MP bars only for playing players on the local player's map. It also
    ''' advances Timer(3) by 5 while an earthquake is shown. Errors are shown in a message box.
    ''' </summary>
    Public Sub BarLogic()
        Try
            If Player(MyIndex).DrillMod.Active Then SetBarWidth(BarWidth_GuiDrill_Max, BarWidth_GuiDrill)
            SetBarWidth(BarWidth_GuiHP_Max, BarWidth_GuiHP)
            SetBarWidth(BarWidth_GuiMP_Max, BarWidth_GuiMP)
            SetBarWidth(BarWidth_GuiEXP_Max, BarWidth_GuiEXP)
            SetBarWidth(BarWidth_GuiSolar0_Max, BarWidth_GuiSolar0)
            SetBarWidth(BarWidth_GuiSolar1_Max, BarWidth_GuiSolar1)
            SetBarWidth(BarWidth_Drill_Max, BarWidth_Drill)

            Dim rIndex As Integer
            For rIndex = 0 To 5
                SetBarWidth(BarWidth_Profession_Max(rIndex), BarWidth_Profession(rIndex))
            Next

            Dim tempPlayer As List(Of Integer) = GetPlayerList()
            If tempPlayer.Count > 0 Then
                For i = 1 To tempPlayer.Count
                    rIndex = tempPlayer(i - 1)
                    If IsPlaying(rIndex) And Player(rIndex).GetMap = Player(MyIndex).GetMap Then
                        SetBarWidth(BarWidth_PlayerHP_Max(rIndex), BarWidth_PlayerHP(rIndex))
                        SetBarWidth(BarWidth_PlayerMP_Max(rIndex), BarWidth_PlayerMP(rIndex))
                    End If
                Next
            End If

            If showEarthQuake <> 0 Then
                modGlobals.Timer(3) += 5
            End If

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name, False))
        End Try
    End Sub

    ''' <summary>
    ''' Clears spell cooldowns whose time has passed Tick, for slots 1..42. Nothing runs until
    ''' graphic set 12 has entries. SpellTime and CDTime are multiplied by 1000 and padded by Ping.
    ''' Example: CDTimer = 10000, SpellTime = 2, Ping = 50 clears once Tick exceeds 12050.
    ''' </summary>
    Public Sub SpellLogic(ByVal Tick As Long)
        Try
            If GraphicFiles(12).Max = 0 Then Exit Sub

            Dim weaponNum, spellNum As UShort

            For i = 1 To 42
                If ServerOption.Demo Then
                    ' In demo mode, the second player's cooldowns are cleared by the same timing
                    ' rule using CDTime.
                    If PlayerTwo(i).Icon > 0 And PlayerTwo(i).CDTimer > 0 Then
                        If PlayerTwo(i).CDTimer + PlayerTwo(i).CDTime * 1000 + Ping < Tick Then PlayerTwo(i).CDTimer = 0
                    End If
                End If

                If PlayerSpells(i).Spell > 0 And SpellCD(i).CDTimer > 0 Then
                    weaponNum = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
                    spellNum = PlayerSpells(i).Spell

                    With SpellCD(i)
                        Select Case Spell(spellNum).Type
                            Case SpellType.Attack
                                ' Attack cooldowns last the equipped weapon's Speed, with no Ping
                                ' padding.
                                If .CDTimer + Item(weaponNum).Speed < Tick Then .CDTimer = 0

                            Case 11
                                If .CDTimer + .SpellTime * 1000 + Ping < Tick Then
                                    ' Type 11 also re-enables drilling when its cooldown ends.
                                    canDrill = True
                                    .CDTimer = 0
                                End If

                            Case Else
                                If .CDTimer + .SpellTime * 1000 + Ping < Tick Then
                                    .CDTimer = 0
                                    ' Other spell types additionally reset SpellTime and Icon on
                                    ' expiry.
                                    .SpellTime = 0
                                    .Icon = 0
                                End If
                        End Select
                    End With
                End If
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only for hair when the class value is 1 or 3. Anything that is not hair is
    ''' always drawable.
    ''' </summary>
    Public Function CanDrawHair(ByVal Classes As Byte, ByVal IsHair As Boolean) As Boolean
        If IsHair Then
            Return Classes <> 1 And Classes <> 3
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' While drilling is active and not paused, drillDepth grows by 1 per call. Once it reaches 30,
    ''' CheckTopo(2, Dir) runs, drilling stops and the drill bar empties. drillDepth is not reset
    ''' here, so from 0 the finish happens on the 31st call.
    ''' </summary>
    Public Sub DrillLogic()
        Try
            With Player(MyIndex)
                If .DrillMod.Active Then
                    If Not .DrillMod.Pause Then
                        If drillDepth >= 30 Then
                            CheckTopo(2, .DrillMod.Dir)
                            .DrillMod.Active = False
                            BarWidth_GuiDrill = 0
                        Else
                            drillDepth += 1
                        End If
                    End If
                End If
            End With

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, Reflection.MethodBase.GetCurrentMethod().Name, False))
        End Try
    End Sub

    ''' <summary>
    ''' Animates dropped items with a bounce. Timer rises to 4 while Up, then falls to 0, and the
    ''' bounce repeats while Jump is below 2. The x and y timers decay by 2 per call. Slots with no
    ''' item are cleared.
    ''' </summary>
    Public Sub PickUpLogic()
        Try
            For i = 1 To MapItems_HighIndex
                With MapItem(i)
                    If .Item.num > 0 Then

                        If .Timer <= 4 And .Up Then
                            .Timer += 1
                            ' The same call that sets Up to False also runs the falling branch, so
                            ' Timer drops straight from 4 to 3.
                            If .Timer = 4 Then .Up = False
                        End If

                        If .Timer >= 0 And Not .Up Then
                            .Timer -= 1
                            ' After Jump reaches 2, the next fall takes Timer to -1, which stops
                            ' both branches and leaves the item at rest.
                            If .Timer = 0 And .Jump < 2 Then
                                .Up = True
                                .Jump += 1
                            End If
                        End If

                        If .XTmr > 0 Then
                            .XTmr -= 2
                        End If

                        If .YTmr > 0 Then
                            .YTmr -= 2
                        End If

                    Else
                        ClearMapItem(i, True)
                    End If
                End With
            Next

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString, MsgBoxStyle.OkOnly, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Public Sub Input()
        If CantInput Then Exit Sub
        ' Movement is checked only when input is allowed and CanMoveNow is set.
        If CanMoveNow Then CheckMovement()
    End Sub

    ''' <summary>
    ''' Animates the two AnimatedText entries inside a window about 160 pixels wide. CacheText holds
    ''' the full string, Text the visible part, TextCopy a working copy, and Timer the pixel offset.
    ''' An empty Text restarts the cycle on the next call.
    ''' </summary>
    Public Sub TextLoop()
        Dim textRemaining As Boolean

        Try
            For i = 1 To 2
                With AnimatedText(i)
                    If .InUse Then
                        Dim textX As Integer
                        Dim fontWidth As Integer
                        Dim nextChar As String

                        Select Case .GoLeft
                            Case False
                                If .Text = "" Then
                                    .TextCopy = .CacheText
                                    .Text = .CacheText
                                End If

                                ' The right edge of the text is the position plus Timer plus the
                                ' text width. tooWide means that edge is past 160 pixels.
                                textX = AnimatedText(i).GetPos.x + .Timer + GetFontWidth(.Text, 1)
                                Dim tooWide As Boolean = textX > .GetPos.x + 160

                                If tooWide Then
                                    textRemaining = AnimatedText(i).TextCopy.Length - 1 > 0
                                    If Not textRemaining Then
                                        AnimatedText(i).Timer -= GetAlphaWidth(.Text.Substring(.Text.Length - 1, 1), 1)
                                    End If
                                    ' Each too-wide call trims one character from the end of Text.
                                    ' When it empties, Timer returns to 0, which restarts the
                                    ' cycle.
                                    .Text = .Text.Remove(.Text.Length - 1, 1)
                                    If AnimatedText(i).Text = "" Then .Timer = 0
                                End If

                                If Not tooWide Or textRemaining Then
                                    ' TextCopy shrinks by one character per call from the end, and
                                    ' Text becomes the matching suffix of CacheText. Example:
                                    ' CacheText "ABCD" shows "CD", then "BCD". When TextCopy is
                                    ' one character, Timer grows by Speed instead.
                                    If .TextCopy.Length - 1 > 0 Then
                                        Dim oldText As String = .Text
                                        Dim newText As String = .TextCopy.Substring(.TextCopy.Length - 1, 1)
                                        .TextCopy = .TextCopy.Remove(.TextCopy.Length - 1, 1)
                                        ' When the full text would not fit beside the current
                                        ' offset, the new Text is cut from TextCopy joined to the
                                        ' previous Text, or from CacheText when the two match.
                                        If AnimatedText(i).Timer + GetFontWidth(.CacheText, 1) > 160 Then
                                            If .TextCopy <> .Text Then
                                                newText = AnimatedText(i).TextCopy & oldText
                                            Else
                                                newText = .CacheText
                                            End If
                                            .Text = newText.Remove(0, .TextCopy.Length - 1)
                                        Else
                                            .Text = .CacheText.Remove(0, .TextCopy.Length - 1)
                                        End If
                                    Else
                                        .Timer += .Speed
                                    End If
                                End If

                            Case True
                                If .Text = "" Then
                                    .TextCopy = .CacheText
                                    .Text = ""
                                    .Timer = 0
                                End If

                                ' In this mode the left edge moves left as Timer grows. Text keeps
                                ' growing until the edge is 154 pixels left of the position.
                                textX = AnimatedText(i).GetPos.x - .Timer

                                If textX >= .GetPos.x - 154 Then
                                    If .Text <> .CacheText Then
                                        If Len(.CacheText) - Len(.Text) > 0 Then
                                            ' Text grows by one leading character of CacheText per
                                            ' call, and Timer advances by that character's width.
                                            ' Example: "ABC" shows "A", "AB", "ABC", and then
                                            ' Timer grows by Speed.
                                            .Text = .CacheText.Remove(Len(.Text) + 1, Len(.CacheText) - (Len(.Text) + 1))
                                            .TextCopy = .Text
                                            .Timer += GetAlphaWidth(.Text.Substring(.Text.Length - 1, 1), 1)
                                        Else
                                            .Timer += .Speed
                                        End If
                                    Else
                                        .Timer += .Speed
                                    End If
                                Else
                                    If Len(.Text) > 0 Then
                                        fontWidth = GetFontWidth(.CacheText, 1)
                                        AnimatedText(i).Timer = AnimatedText(i).Timer
                                        ' For text wider than the window, the next unseen
                                        ' character of CacheText is appended while the first is
                                        ' dropped, so the visible part keeps scrolling.
                                        If fontWidth > 160 Then
                                            If .TextCopy <> .CacheText Then
                                                If Len(.CacheText) > Len(.TextCopy) Then
                                                    nextChar = .CacheText.Substring(Len(.TextCopy), 1)
                                                    AnimatedText(i).TextCopy &= nextChar
                                                    .Text &= .TextCopy.Substring(Len(.TextCopy) - 1, 1)
                                                End If
                                            End If
                                        End If
                                        ' One leading character is dropped per call until Text
                                        ' empties.
                                        .Text = .Text.Remove(0, 1)
                                    Else
                                        .Text = ""
                                        .Timer = 0
                                    End If
                                End If
                        End Select
                    End If
                End With
            Next

        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

End Module

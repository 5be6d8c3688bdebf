' Runs the client's main frame loop until the game is destroyed. Each pass polls input, updates
' the FPS count and keeps region music looping. It then runs either the in-game logic or the menu
' logic, renders, updates the UI, pumps window messages and sleeps 1 ms. Periodic work is
' scheduled with one deadline variable per task, compared against GetTickCount, and all state is
' shared through module-level globals. The cw string names the section currently running so that
' logged exceptions point to it. An exception that no inner Try catches leaves the While and ends
' the loop.
Option Explicit On
Imports SFML.Audio
Partial Module modGameLogic

    ''' <summary>
    ''' Never returns normally: it exits either through End when GameDestroyed is set, or through an
    ''' exception that escapes the loop.
    ''' </summary>
    Sub GameLoop()

        'Used for ping stuff
        Dim ShowScreenShotMessage As Boolean = True

        'debug
        Dim g As Graphics = frmMainGame.picscreen.CreateGraphics
        g.Dispose()
        ' The FPS window starts at entry time, so the first GameFPS value is published one second
        ' after the loop begins.
        Dim FPSTimer As Long = GetTickCount()
        Dim FPS As Long
        Dim newTime As Long
        Dim i As Integer
        Dim s As String = ""

        ' lastTime starts at 0 and only advances on in-game passes, so the first in-game
        ' elapsedTime equals the whole current tick value.
        Dim lastTime As Long
        ' Holds the label of the section now running; GetExceptionInfo receives it so a logged
        ' error names the section where it happened.
        Dim cw = "None"

        ' Each variable holds the tick at which its task may run next. All start at 0, so every
        ' task fires on the first pass and is then rescheduled as newTime plus its interval.
        ' Because the next deadline is measured from newTime, intervals are minimum spacings and
        ' late passes are not caught up.
        Dim timer1, timer2, timer3, timer4, timer5, timer6, timer7, timer9, timer10, timer12, timer13, timer14, timer15, timer16, timer17, timer18, timer19, timer20, timer21, timer22, timer23, timer28 As Long
        Dim Timer8, Timer11, Timer25, Timer26, timeUpdatePickUp, tmrPlayerEquipIdle As Long
        Dim tmrMusic, tmrFog, tmrWalk, tmrProjectil, tmrTip, tmr15000, tmr60Min, tmrCredits, tmrMenu25, tmrMenu50, tmrMenu100 As Long
        Dim tmrNpcTileFade, tmrNpcTileFrame, tmrNpcTileLife As Long

        Try
            While (True)

                ' End stops the whole process at once, without unwinding this loop.
                If modUpdateUI.GameDestroyed Then End


                'fps
                newTime = GetTickCount()

                ' Counts passes inside a one-second window and publishes the count when the window
                ' closes. For example, 60 passes in 1000 ms give GameFPS = 60. The pass that
                ' closes the window resets the count instead of adding to it.
                If newTime - FPSTimer >= 1000 Then
                    GameFPS = FPS
                    FPS = 0
                    FPSTimer = newTime
                Else
                    FPS += 1
                End If

                ' Input is polled on every pass, before both the in-game branch and the menu
                ' branch.
                Input()
                cw = "MusicPlayer"
                If Not IsNothing(MusicPlayer) Then

                    ' Loop points are not enforced while a map is being fetched.
                    If Not GettingMap Then

                        Try
                            ' In the cash shop, region 26's loop points are used whatever the map
                            ' is. Otherwise the current region's points are used, and only when
                            ' its music is marked loopeable. For example, with StartPoint 10 s and
                            ' EndPoint 90 s, playback reaching 90 s jumps back to 10 s.
                            Select Case InCashShop
                                Case True
                                    ' Guards against a MapRegion array that has no index 26.
                                    If UBound(MapRegion) >= 26 Then
                                        If MusicPlayer.PlayPosition >= MapRegion(26).music.EndPoint Then
                                            MusicPlayer.PlayPosition = MapRegion(26).music.StartPoint
                                        End If
                                    End If
                                Case Else
                                    ' Skips looping when the map's region index is past the end of
                                    ' MapRegion.
                                    If Map.Region <= UBound(MapRegion) Then

                                        If MapRegion(Map.Region).music.loopeable Then
                                            If MusicPlayer.PlayPosition >= MapRegion(Map.Region).music.EndPoint Then
                                                MusicPlayer.PlayPosition = MapRegion(Map.Region).music.StartPoint
                                            End If

                                        End If
                                    End If
                            End Select

                        Catch ex As Exception
                            ' Errors are only logged, so a bad region entry does not stop the
                            ' loop.
                            GetExceptionInfo(ex, cw)
                        End Try

                    End If

                End If

                cw = "MenuTmr500"
                ' MusicLoop runs every 500 ms, both in menus and in game.
                If tmrMusic < newTime Then 'msg timer update
                    MusicLoop()
                    tmrMusic = newTime + 500
                End If

                ' Decrements once per second down to 0, so signinCooldownTime counts whole
                ' seconds.
                If timeUpdatePickUp < newTime Then
                    If signinCooldownTime > 0 Then
                        signinCooldownTime = signinCooldownTime - 1
                    End If
                    timeUpdatePickUp = newTime + 1000
                End If

                cw = "MenuTmr15"
                ' ParallaxLogic (every 15 ms) and FadeLogic (every 20 ms) run whether or not the
                ' game has started.
                If Timer8 < newTime Then
                    ParallaxLogic()
                    Timer8 = newTime + 15
                End If

                cw = "FadeTmr"
                If Timer11 < newTime Then
                    FadeLogic()
                    Timer11 = newTime + 20
                End If

                If GameStarted() Then
                    ' elapsedTime is the number of milliseconds between consecutive in-game
                    ' passes.
                    elapsedTime = newTime - lastTime
                    lastTime = newTime

                    ' These calls run on every in-game pass, without a timer, so how often they
                    ' run follows the frame rate.
                    GetPing()
                    frmmaingamevisible = True
                    ProcessKeys()
                    HandleJoystickDown()
                    SpellLogic(newTime)
                    If showEarthQuake > 0 Then
                        DoEarthQuake()
                    End If

                    cw = "Tick 5"
                    If timer1 < newTime Then
                        If Not IsNothing(interfaceSpinnerWheelInstance) Then
                            interfaceSpinnerWheelInstance.Rotate()
                        End If

                        timer1 = newTime + 5
                    End If

                    cw = "Tmr10"
                    If timer4 < newTime Then
                        BarLogic()

                        ' TreeFall grows by 0.5 every 10 ms and flips TreeDir each step. It stops
                        ' once it reaches 3, which is six steps from 0.
                        If TreeFall < 3 Then
                            TreeFall += 0.5
                            TreeDir = Not TreeDir
                        End If

                        Try
                            If Resource_Index > 0 Then
                                ' A resource with FallAngle > 0 is falling: it gains one degree
                                ' per 10 ms tick until 80 and is then reset to 0. Starting from 1,
                                ' that takes 79 ticks, about 0.8 s. A resource that is not falling
                                ' but has FallDir > 0 instead raises HitWood by 0.5 per tick, up
                                ' to 3.
                                For i = 1 To Resource_Index
                                    If MapResource(i).FallAngle > 0 Then
                                        If MapResource(i).FallAngle < 80 Then
                                            MapResource(i).FallAngle += 1
                                        Else
                                            MapResource(i).FallAngle = 0
                                        End If
                                    Else
                                        If MapResource(i).FallDir > 0 Then
                                            If MapResource(i).HitWood < 3 Then
                                                MapResource(i).HitWood += 0.5
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' MsgBox is modal, so an error here halts the whole loop until the box
                            ' is dismissed.
                            MsgBox(GetExceptionInfo(ex, "Map-Tree"))
                        End Try

                        timer4 = newTime + 10
                    End If

                    cw = "Tmr25"
                    If timer2 < newTime Then

                        ' NightAmount moves one step per 25 ms toward 255 while NightAgain is set,
                        ' and toward 0 otherwise. A full ramp from 0 to 255 takes about 6.4 s.
                        If NightAgain Then
                            If NightAmount < 255 Then
                                NightAmount += 1
                            End If
                            ' While rising, NightAmount passes 80 on exactly one tick, so the
                            ' October sound plays once per nightfall, and only when music is
                            ' enabled outside demo mode.
                            If NightAmount = 80 And Options.Music And Not ServerOption.Demo Then
                                If Now.Month = 10 Then
                                    PlaySound("halloween_night.wav")
                                End If
                            End If
                        Else
                            If NightAmount > 0 Then
                                NightAmount -= 1
                            End If
                        End If

                        DefineTimer()
                        If cadenaBoolean Then
                            ' While cadenaBoolean is set, Timer(5) gains 50 per 25 ms tick, which
                            ' is twice real time.
                            Timer(5) += 50
                        End If
                        ' Typewriter effect: each 25 ms tick reveals one more character of the
                        ' quest message, after "@name" has been replaced by the player's name. For
                        ' example, a 40-character message finishes writing after 41 ticks, about
                        ' one second, when the counter passes the length. An empty message never
                        ' advances and never clears QuestWriteDialog here.
                        If QuestWriteDialog Then
                            Dim MsgCopy As String = QuestTalk(1).Lang(1).Message(QuestTalkDialog)
                            Dim MsgReplace As String = Replace(MsgCopy, "@name", Player(MyIndex).GetName)

                            If Len(MsgReplace) > 0 Then
                                QuestTextCharacter += 1

                                If QuestTextCharacter > MsgReplace.Length Then
                                    QuestWriteDialog = False
                                Else
                                    QuestTextDialog = Left(MsgReplace, QuestTextCharacter)
                                End If

                            End If

                        End If

                        ProcessWeather()
                        ProcessEarth()
                        PickUpLogic()
                        If CompareClass(MyIndex, PlayerClass.Hunter) Then
                            ' The hunter's shooting direction is refreshed from its current target
                            ' every 25 ms.
                            PlayerClasses.Hunter.targetDir = ShootIA(0, PlayerClasses.Hunter.Target)
                        End If

                        ' Demo quest text is typed one character per tick from originalText into
                        ' copyText. Once the two match, textTimer counts down. When textTimer can
                        ' no longer be decremented, the task conditions are checked. With
                        ' textTimer 3, the check happens on the fourth tick after the text
                        ' completes.
                        If ServerOption.Demo AndAlso Not ServerOption.Clone Then

                            If DemoQuest.showText And Not DemoQuest.stageClass Then
                                If DemoQuest.originalText <> DemoQuest.copyText Then
                                    DemoQuest.copyText += Mid(DemoQuest.originalText, DemoQuest.copyText.Length + 1, 1)
                                Else
                                    If (DemoQuest.textTimer - 1) >= 0 Then
                                        DemoQuest.textTimer -= 1
                                    Else

                                        ' Task 1 warps once 15 or more NPCs are counted. Task 2
                                        ' depends on whether player 1 (not necessarily MyIndex) is
                                        ' on map 82: there it needs exactly 1 item and 50 NPCs,
                                        ' elsewhere exactly 20 items and 40 NPCs. Task 3 needs an
                                        ' NPC count of 1.
                                        Select Case DemoQuest.QuestTask
                                            Case 1
                                                If DemoQuest.NpcCount >= 15 Then
                                                    SendWarpMap(2)
                                                End If
                                            Case 2
                                                If Player(1).map = 82 Then
                                                    If DemoQuest.ItemCount = 1 AndAlso DemoQuest.NpcCount = 50 Then
                                                        SendWarpMap(3)
                                                    End If
                                                Else
                                                    If DemoQuest.ItemCount = 20 AndAlso DemoQuest.NpcCount = 40 Then
                                                        SendWarpMap(3)
                                                    End If
                                                End If
                                            Case 3
                                                If DemoQuest.NpcCount = 1 Then
                                                    SendWarpMap(5)
                                                End If
                                        End Select
                                        ' showText is cleared whether or not a warp was sent, so
                                        ' the conditions are checked only once per text display.
                                        DemoQuest.showText = False
                                    End If


                                End If
                            End If
                        End If

                        ' FishingCount moves in steps of 3. Starting from 0 it climbs 0, 3, …,
                        ' 159, takes one more step to 162 and stops, then falls back by the same
                        ' steps to 0 once the rod is put away.
                        If FishingRod Then
                            If FishingCount < 160 Then
                                FishingCount += 3
                            End If
                        Else
                            If FishingCount > 0 Then
                                FishingCount -= 3
                            End If
                        End If

                        timer2 = newTime + 25
                    End If

                    cw = "Tick 45"
                    If timer28 < newTime Then
                        DrillLogic()
                        timer28 = newTime + 45
                    End If

                    cw = "Tick 50"
                    If timer3 < newTime Then
                        timer3 = newTime + 50
                    End If

                    cw = "Tick Fishing"
                    If timer10 < newTime Then
                        FishingLogic()
                        ' The fishing interval shrinks as FishingSpeed grows. For example, a speed
                        ' of 40 runs FishingLogic every 60 ms; a speed of 100 or more runs it on
                        ' every pass.
                        timer10 = newTime + (100 - FishingSpeed)
                    End If

                    cw = "Tick 100"
                    If timer5 < newTime Then
                        'Logic Tile Loading

                        If TileToLoadProgress <> -1 Then
                            If TileToLoad(TileToLoadProgress).TextureNum > 0 Then
                                If TileToLoad(TileToLoadProgress).Waiting = False Then
                                    TileToLoad(TileToLoadProgress).Waiting = True
                                End If

                            Else
                                If TileToLoadProgress = 3 Then
                                    TileToLoadProgress = -1
                                Else
                                    TileToLoadProgress += 1
                                End If
                            End If
                        End If
                        ' The bank UI is refreshed here only while the bank is open and
                        ' GraphicFiles(8) has entries.
                        If GraphicFiles(8).Max > 0 Then
                            If InBank Then
                                DrawUI_Bank()
                            End If
                        End If

                        ' In game Timer(2) gains 25 every 100 ms; the menu branch gains the same
                        ' 25 every 50 ms.
                        Timer(2) += 25 'bank dragging
                        Try
                            ' Each environment timer 1..tmrEnvinromentIndex advances by 25 per 100
                            ' ms tick.
                            If tmrEnvinromentIndex > 0 Then
                                For i = 1 To tmrEnvinromentIndex
                                    tmrEnvinroment(i).tmr += 25
                                Next
                            End If
                        Catch ex As Exception
                            MsgBox(GetExceptionInfo(ex, "Map-Envinroment"))
                        End Try

                        'Logic Sound
                        SoundLoop()

                        ' While a combo is active, the combo timer counts up one step per 100 ms
                        ' and stops at 11.
                        If PlayerComboCount > 0 And PlayerComboTimer <= 10 Then
                            PlayerComboTimer += 1
                        End If
                        If Not IsNothing(Chat) Then
                            ' Chat entries start at index 1. OffTmr counts down to 1 and holds
                            ' there while Tsp drops by 13 per tick. OffTmr is cleared only once
                            ' Tsp is exactly 0. For example, Tsp 26 steps to 13, then 0, and on
                            ' the next tick OffTmr becomes 0.
                            For i = 1 To Chat.Length - 1
                                With Chat(i)
                                    If .OffTmr > 0 Then
                                        If .OffTmr <> 1 Then .OffTmr -= 1
                                        If .Tsp > 0 And .OffTmr = 1 Then
                                            .Tsp -= 13
                                        ElseIf .Tsp = 0 Then
                                            .OffTmr = 0
                                        End If
                                    End If
                                End With
                            Next
                        End If
                        If ServerOption.Demo Then
                            ' The demo mount slides 2 units per 100 ms up to 1100, then wraps to
                            ' 0.
                            If DemoMountX < 1100 Then
                                DemoMountX += 2
                            Else
                                DemoMountX = 0
                            End If
                        End If

                        ' Two-phase cycle: projectilAnimation counts 1 to 10 over ten ticks, then
                        ' projectilMoveAnimation counts 10 down to 0 over ten more ticks and
                        ' resets the animation. A full cycle is 20 ticks, about 2 s.
                        If projectilMoveAnimation > 0 Then

                            projectilMoveAnimation -= 1
                            If projectilMoveAnimation = 0 Then
                                projectilAnimation = 0
                            End If

                        Else
                            projectilAnimation += 1
                            If projectilAnimation >= 10 Then
                                projectilMoveAnimation = 10
                            End If
                        End If


                        ' Timer(21) takes the 11 values 0, 125, …, 1250 and then wraps, a period
                        ' of about 1.1 s.
                        If Timer(21) >= 1250 Then
                            Timer(21) = 0
                        Else
                            Timer(21) += 125
                        End If

                        cw = "Tick fishing"
                        If FishingTime > 0 Then
                            ' The rod drains FishingTime by the weapon's Speed/10 per tick. For
                            ' example, Speed 50 with FishingTime 100 reaches 0 after 20 ticks,
                            ' about 2 s. Send_ProfessionEnd fires on the tick where it crosses to
                            ' zero or below, and is not sent again because the outer test then
                            ' fails.
                            FishingTime -= (Item(GetPlayerEquip(MyIndex, Equipment.Weapon).num).Speed / 10)
                            If FishingTime <= 0 Then
                                Send_ProfessionEnd()
                            End If
                        End If

                        ' The due flags are sampled once, before the NPC loop, so every NPC and
                        ' tile sees the same decision on this tick. Because this block only runs
                        ' on the 100 ms tick, the 30 ms fade deadline makes fading run every tick,
                        ' the 150 ms frame deadline roughly every other tick, and the 700 ms life
                        ' deadline about every eighth tick.
                        Dim npcTileFadeDue As Boolean = newTime > tmrNpcTileFade
                        Dim npcTileFrameDue As Boolean = newTime > tmrNpcTileFrame
                        Dim npcTileLifeDue As Boolean = newTime > tmrNpcTileLife
                        Try
                            If MapNpc_HighIndex > 0 Then
                                For i = 1 To MapNpc_HighIndex
                                    ' Only NPCs whose Int(15) is above 0 have their 40 tile slots
                                    ' processed.
                                    If Npc(MapNpc(i).Num).Int(15) > 0 Then

                                        For x = 1 To 40
                                            With MapNpc(i).Tile(x)

                                                If npcTileFadeDue Then

                                                    If .Type > TileType.None And .fadeOut Then
                                                        ' Alpha drops by 5 per step and stops once a further
                                                        ' step would go below 0.
                                                        If .Alpha - 5 >= 0 Then
                                                            .Alpha -= 5
                                                        End If
                                                    End If

                                                    ' Each deadline is pushed forward at tile 40 of
                                                    ' every qualifying NPC. The flags were already
                                                    ' captured, so later NPCs on this tick are still
                                                    ' processed.
                                                    If x = 40 Then
                                                        tmrNpcTileFade = GetTickCount() + 30
                                                    End If
                                                End If

                                                If npcTileFrameDue Then
                                                    ' When NotValid returns False for the Crystal type,
                                                    ' the tile cycles frames 1 to maxFrame; a tile with
                                                    ' a single frame is pinned to frame 1.
                                                    If Not NotValid(.Type, TileType.Crystal) Then
                                                        If .maxFrame > 1 Then
                                                            .frame += 1
                                                            If .frame > .maxFrame Then
                                                                .frame = 1
                                                            End If
                                                        Else
                                                            .frame = 1
                                                        End If
                                                    End If

                                                    If x = 40 Then
                                                        tmrNpcTileFrame = GetTickCount() + 150
                                                    End If
                                                End If

                                                If npcTileLifeDue Then

                                                    ' Each life step lowers Timer by 1. At 5 or below
                                                    ' the tile starts fading, and at 0 it is cleared.
                                                    ' For example, Timer 10 begins fading after five
                                                    ' life steps.
                                                    If .Type > TileType.None Then
                                                        If .Timer > 0 Then
                                                            .Timer -= 1
                                                            If .Timer <= 5 Then
                                                                .fadeOut = True
                                                            End If
                                                        Else
                                                            ClearMapNpcTile(i, x)
                                                        End If
                                                    End If
                                                    If x = 40 Then
                                                        tmrNpcTileLife = GetTickCount() + 700
                                                    End If
                                                End If
                                            End With
                                        Next
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' Logged without a message box, unlike the other map loops.
                            GetExceptionInfo(ex, "map-slime")
                        End Try

                        timer5 = newTime + 100
                    End If

                    cw = "Tick 125"
                    If timer6 < newTime Then
                        ' During the demo class stage, both players' class previews are animated
                        ' every 125 ms.
                        If ServerOption.Demo And DemoQuest.stageClass Then
                            GifLogic(DemoQuest.POneClass, False)
                            GifLogic(DemoQuest.PTwoClass, True)
                        End If
                        timer6 = newTime + 125
                    End If

                    If tmrFog < newTime Then
                        ' The fog scrolls diagonally by one unit per step, and each offset wraps
                        ' back to 0 once it goes below -256.
                        If CurrentFogSpeed > 0 Then

                            fogOffsetX = fogOffsetX - 1
                            fogOffsetY = fogOffsetY - 1

                            If fogOffsetX < -256 Then
                                fogOffsetX = 0
                            End If

                            If fogOffsetY < -256 Then
                                fogOffsetY = 0
                            End If
                        End If

                        ' A faster fog gives a shorter interval. For example, CurrentFogSpeed 200
                        ' steps every 55 ms; speed 0 leaves the offsets still and checks every 255
                        ' ms.
                        tmrFog = newTime + 255 - CurrentFogSpeed
                    End If

                    cw = "Tick 150"
                    If timer9 < newTime Then
                        If Player(MyIndex).DrillMod.Active Then
                            If Not Player(MyIndex).DrillMod.Pause Then
                                ' While drilling, unpaused, with Timer(4) > 0 and drillDepth > 0,
                                ' Timer(4) counts up every 150 ms. Starting from 1, the third tick
                                ' sees a value above 2, calls CheckTopo and stops the drill, which
                                ' is about 450 ms.
                                If Timer(4) > 0 And drillDepth > 0 Then
                                    If Timer(4) > 2 Then
                                        CheckTopo(3, Player(MyIndex).DrillMod.Dir)
                                        Player(MyIndex).DrillMod.Active = False
                                    End If
                                    Timer(4) += 1
                                End If
                            End If
                        End If

                        ' emoticonAnim cycles through 0, 1, 2.
                        If emoticonAnim > 1 Then
                            emoticonAnim = 0
                        Else
                            emoticonAnim += 1
                        End If

                        timer9 = newTime + 150
                    End If

                    cw = "Tick 200"
                    If timer17 < newTime Then
                        TextLoop()
                        If ServerOption.Demo Then
                            ' DemoMountAnim cycles through 0 to 3 every 200 ms.
                            If DemoMountAnim > 2 Then
                                DemoMountAnim = 0
                            Else
                                DemoMountAnim += 1
                            End If
                        End If
                        timer17 = newTime + 200
                    End If

                    cw = "Tick 250"
                    If timer7 < newTime Then
                        ' These two flags toggle every 250 ms, giving a two-state animation.
                        MapAnim = Not MapAnim
                        LightRadiant = Not LightRadiant

                        If Not ServerOption.Clone Then

                            If Not IsNothing(Sound) Then
                                For i = 1 To 255
                                    If Sound(i) IsNot Nothing Then

                                        If Sound(i).Status = SoundStatus.Stopped Then

                                        End If
                                    End If
                                Next i
                            End If

                        End If

                        timer7 = newTime + 250
                    End If

                    cw = "Ticket 300"
                    If timer12 < newTime Then
                        If Not IsNothing(interfaceStrengthGameInstance) Then
                            interfaceStrengthGameInstance.Decrease()
                        End If

                        timer12 = newTime + 300
                    End If

                    cw = "Tick 350"
                    If timer14 < newTime Then
                        ' The cursor toggles between "l" and "" every 350 ms.
                        menuShowLine = IIf(menuShowLine = "l", "", "l")

                        ' s marks the wrap: "..." sets s, which turns the next value into "." and
                        ' clears s. The dots therefore cycle ".", "..", "...". The menu branch
                        ' shares pointCount and s.
                        If pointCount = "..." Then s = "."
                        If s <> "." Then

                            If pointCount = "." Then
                                pointCount = ".."
                            Else
                                pointCount = "..."
                            End If
                        Else
                            pointCount = "."
                            s = Nothing
                        End If
                        timer14 = newTime + 350
                    End If

                    cw = "Tick Parallax"
                    If timer18 < newTime Then
                        ' Parallax_Logic, with its own ParallaxTimer interval, is separate from
                        ' ParallaxLogic, which runs every 15 ms above.
                        Parallax_Logic()
                        timer18 = newTime + ParallaxTimer
                    End If

                    cw = "Tick 500"
                    If timer15 < newTime Then
                        If chatShowLine = "|" Then
                            chatShowLine = ""
                        Else
                            chatShowLine = "|"
                        End If

                        Try

                            ' Reservations on map items held for another player are dropped once
                            ' their pTimer has passed. Items reserved for MyIndex are left as they
                            ' are.
                            If MapItems_HighIndex > 0 Then
                                For i = 1 To MapItems_HighIndex
                                    If MapItem(i).pIndex > 0 Then
                                        If MapItem(i).pIndex <> MyIndex Then
                                            If MapItem(i).pTimer < GetTickCount() Then
                                                MapItem(i).pTimer = 0
                                                MapItem(i).pIndex = 0
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                        Catch ex As Exception
                            MsgBox(GetExceptionInfo(ex, "Map-Items").ToString)
                        End Try

                        ndrillAnim = Not ndrillAnim

                        ' The consumable-use flag is restored every 500 ms.
                        If Not MyPlayer.cooldown.inventory.consumable Then
                            MyPlayer.cooldown.inventory.consumable = True
                        End If

                        ' mephusClockAnim cycles through 0 to 5.
                        If mephusClockAnim + 1 > 5 Then
                            mephusClockAnim = 0
                        Else
                            mephusClockAnim += 1
                        End If
                        timer15 = newTime + 500
                    End If

                    cw = "Tick 600"
                    If timer16 < newTime Then
                        timer16 = newTime + 600
                    End If

                    cw = "Tick 650"
                    If timer20 < newTime Then
                        breathingMove = Not breathingMove

                        timer20 = newTime + 650
                    End If

                    cw = "Tick 750"
                    If timer22 < newTime Then
                        FishingDir = rand(2, 3)
                        timer22 = newTime + 750
                    End If

                    cw = "Tick 1000"
                    If timer13 < newTime Then

                        ' The server clock is advanced locally by one second per 1000 ms tick,
                        ' between updates.
                        ServerTimezone = ServerTimezone.AddSeconds(1)

                        If ServerOption.Demo Then
                            If Not MyPlayer.cooldown.inventory.consumable Then
                                MyPlayer.cooldown.inventory.consumable = True
                            End If
                        End If


                        ' A positive patotest counts up once per second. At 3 it reloads the map's
                        ' tileB tiles and returns to 0, so a start value of 1 reloads after two
                        ' seconds.
                        If patotest > 0 Then
                            patotest += 1
                            If patotest = 3 Then
                                If Map.tileB > 0 Then
                                    LoadAllTiles(Map.tileB)
                                End If
                                patotest = 0
                            End If
                        End If

                        If ServerTimer > 0 Then
                            ServerTimer = ServerTimer - 1
                        End If

                        If ServerOption.Demo And ServerOption.Clone Then
                            If DemoButton_SelectClass Then
                                DemoButton_SelectClass = False
                            End If
                            If DemoButton_AcceptClass Then
                                DemoButton_AcceptClass = False
                            End If
                        End If


                        ' mapTopoIconRotation cycles from 1 to maxTopoIconRotation.
                        If mapTopoIconRotation > maxTopoIconRotation - 1 Then
                            mapTopoIconRotation = 1
                        Else
                            mapTopoIconRotation += 1
                        End If

                        If Player(MyIndex).DrillMod.Active Then
                            Timer(19) += 100
                        End If


                        ' GameSeconds counts up to 60 and holds. ServerTime is built as GameHour *
                        ' 60 + GameSeconds; for example, hour 5 and 30 gives formatMinutes(330).
                        If GameSeconds < 60 Then
                            GameSeconds += 1
                        End If

                        ServerTime = formatMinutes((GameHour * 60) + GameSeconds)

                        If MapRankTimer > 0 Then
                            MapRankTimer = MapRankTimer - 1
                        End If
                        ' TimeToRespawn counts whole seconds. In demo mode, SendDeathType(3) is
                        ' sent on the tick it reaches 0. After that it is sent every second for as
                        ' long as the player stays dead.
                        If TimeToRespawn > 0 Then
                            TimeToRespawn = TimeToRespawn - 1
                            If TimeToRespawn = 0 And ServerOption.Demo Then
                                SendDeathType(3)
                            End If
                        Else
                            If Not Player(MyIndex).IsAlive And ServerOption.Demo Then
                                SendDeathType(3)
                            End If
                        End If

                        If TimeToRespawn2 > 0 Then
                            TimeToRespawn2 = TimeToRespawn2 - 1
                        End If

                        breathingBool = Not breathingBool

                        GameTime = GameTime + 1

                        ' The demo stage clock runs only for MyIndex 1, outside the class stage,
                        ' away from map 147, and while counting is not stopped. On map 83 it warps
                        ' to 1 when 180 seconds remain, and it warps to 6 when 1 second remains.
                        ' During the class stage, the choices are sent once both players have
                        ' selected.
                        If ServerOption.Demo And DemoQuest.stageTime > 0 Then
                            If MyIndex = 1 Then
                                If Not DemoQuest.stageClass Then

                                    If Player(MyIndex).GetMap <> 147 Then
                                        If Not DemoQuest.stopCount Then
                                            If (DemoQuest.stageTime - 1) >= 0 Then
                                                DemoQuest.stageTime -= 1
                                                If Player(MyIndex).GetMap = 83 Then
                                                    If DemoQuest.stageTime = 180 Then
                                                        SendWarpMap(1)
                                                    End If
                                                End If
                                                If DemoQuest.stageTime = 1 Then
                                                    SendWarpMap(6)
                                                End If
                                            Else
                                            End If
                                        End If
                                    Else
                                    End If
                                Else


                                    If DemoQuest.POneSelected And DemoQuest.PTwoSelected Then
                                        SendDemoValue(3, DemoQuest.POneClass, DemoQuest.PTwoClass)
                                        DemoQuest.stageClass = False
                                    End If

                                End If
                            End If

                        End If

                        CreateTrack()

                        If Party.PartyQuest.time > 0 Then
                            Party.PartyQuest.time -= 1
                        End If

                        ' Buff slots 1 to 15 count their timers down in seconds.
                        For i = 1 To 15
                            If PlayerBuffs(i).Type > 0 Then
                                If PlayerBuffs(i).Timer > 0 Then
                                    PlayerBuffs(i).Timer -= 1
                                End If

                            End If
                        Next i


                        ' Each second while forging, a random forge sound plays and ForgeTimer
                        ' rises. Once ForgeTimer reaches 30, the sound stops and Send_ForgeAction
                        ' is called instead.
                        If ForgeActive Then
                            If ForgeTimer >= 30 Then
                                Call Send_ForgeAction()
                            Else
                                PlaySound(String.Format("forge_{0}.wav", rand(1, 3)))
                                ForgeTimer += 1
                            End If
                        End If
                        If ExpPerMinuteActive Then
                            If ExpPerMinuteTimer > 0 Then
                                ExpPerMinuteTimer -= 1
                            Else
                                ' ExpPerMinute holds the experience at the start of the minute.
                                ' The percentage works out to the gain divided by TNL, times 100,
                                ' truncated to two decimals. For example, a gain of 333 with TNL
                                ' 1000: 3.33 / 10 = 0.333, times 10000 gives 3330, divided by 100
                                ' gives 33.3%.
                                Call AddText(String.Format("You've collected {0}({1}%) exp in a minute.", PlayerExperience - ExpPerMinute, Math.Truncate((PlayerExperience - ExpPerMinute) / 100.0 / (TNL / 100) * 100 * 100) / 100), getColor.Yellow)
                                ExpPerMinute = 0
                                ExpPerMinuteActive = False
                            End If
                        End If

                        If WorldBless.time > 0 Then
                            WorldBless.time -= 1
                        End If

                        If Player(MyIndex).Moving Then

                            ' FixOffset counts the seconds spent moving at offset -32; the
                            ' 5-second tick resets it to 0.
                            If Player(MyIndex).graphics.offset.x = -32 Or Player(MyIndex).graphics.offset.y = -32 Then
                                FixOffset += 1
                            End If

                            If FixOffset >= 3 Then
                            End If
                        End If

                        If PlayerStore.Status Then
                            If PlayerStore.Timer > 0 Then
                                PlayerStore.Timer -= 1
                            End If
                        End If

                        ' For each server mode index from 0 to the enum maximum whose Value is
                        ' above 1, the mode's timer counts down in seconds.
                        Dim maxMods As Integer = GetEnumMax(Of MyServerMod)()

                        For i = 0 To maxMods
                            If ServerOption.Mode(i).Value > 1 Then
                                If ServerOption.Mode(i).Timer > 0 Then
                                    ServerOption.Mode(i).Timer -= 1
                                End If
                            End If

                        Next


                        timer13 = newTime + 1000
                    End If

                    cw = "Tick 2500"
                    If timer19 < newTime Then
                        timer19 = newTime + 2500
                    End If

                    cw = "Tick 3000"
                    If timer21 < newTime Then
                        timer21 = newTime + 3000
                    End If

                    cw = "Tick 5000"
                    If timer23 < newTime Then
                        If (FixOffset > 0) Then
                            FixOffset = 0
                        End If

                        If ChangeSolar Then
                            ChangeSolar = False
                        End If

                        ' Selection changes are batched, and at most one Send_Selected goes out
                        ' every 5 seconds.
                        If SaveSelected Then
                            Call Send_Selected(Selected)
                            SaveSelected = False
                        End If


                        timer23 = newTime + 5000
                    End If

                    cw = "Tick 10000"
                    If Timer26 < newTime Then
                        ' Every 10 seconds PvP is re-enabled and, if requested, the interface
                        ' layout is saved.
                        If Not canPVP Then
                            canPVP = True
                        End If

                        If TrySaveInterface Then
                            saveInterface()
                        End If

                        Timer26 = newTime + 10000
                    End If

                    cw = "Tick 15000"
                    If tmr15000 < newTime Then

                        tmr15000 = newTime + 15000
                    End If

                    cw = "Ticket 60m"
                    If tmr60Min < newTime Then

                        tmr60Min = newTime + 60000
                    End If


                    cw = "Tick 15 Min"
                    If tmrTip < newTime Then
                        ' tmrTip starts at 0, so a tip shows on the first in-game pass and then
                        ' every 15 minutes.
                        ShowTip()
                        tmrTip = newTime + 900000
                    End If

                    cw = "Tick Spell"
                    If SpellBuffer > 0 Then
                        ' The buffered spell is dropped once its cooldown (CDTime in seconds) has
                        ' passed since buffering. For example, CDTime 3 buffered at tick 10000
                        ' clears after tick 13000.
                        If SpellBufferTimer + (Spell(PlayerSpells(SpellBuffer).Spell).CDTime * 1000) < newTime Then
                            SpellBuffer = 0
                            SpellBufferTimer = 0
                            If SpellCasting Then SpellCasting = False
                        End If
                    End If

                    ' Decremented by 10 on every pass rather than on a timer, so how fast it
                    ' drains follows the frame rate.
                    If PlayerWalkDelay > 0 Then PlayerWalkDelay = PlayerWalkDelay - 10

                    ' The due check is repeated per player, but the deadline is only moved after
                    ' the last index. All drawable players therefore tick together on the same
                    ' pass, every 500 ms.
                    For i = 1 To Player_HighIndex
                        If newTime > tmrPlayerEquipIdle Then
                            If CanDrawPlayer(i) Then
                                Player(i).equipment.idle.Tick()
                            End If
                            If i = Player_HighIndex Then
                                tmrPlayerEquipIdle = GetTickCount() + 500
                            End If
                        End If
                    Next

                    cw = "Tick Walk"

                    ' MapLock is held while the map image is read and projectiles and walking are
                    ' stepped, so other code that takes this lock cannot change the map in the
                    ' middle of these steps.
                    SyncLock MapLock
                        forceCloseMinimap = Map.Image = 0

                        ' ProjectilLogic runs on every pass; WalkLogic is throttled to every 5 ms.
                        ProjectilLogic()
                        'walk and projectil
                        If tmrWalk < newTime Then
                            WalkLogic()
                            tmrWalk = newTime + 5
                        End If
                        If tmrProjectil < newTime Then
                            tmrProjectil = newTime + 5
                        End If

                    End SyncLock

                Else
                    'Logica Menus
                    If gameLoad Then
                        cw = "Load Textures"
                        ' Texture preloading starts once on a background task and is not awaited,
                        ' so the menu keeps rendering while textures load; clearing gameLoad stops
                        ' it from being started again.
                        Dim loadTask As New Task(Sub()

                                                     preloadTextures()

                                                 End Sub)
                        loadTask.Start()
                        gameLoad = False
                    End If

                    cw = "Menu-Parallax"

                    ' Once LogoAlpha has been set to 1 below, it rises by 2 per pass (1, 3, …,
                    ' 255), reaching 255 after 127 more passes, and then stops.
                    If LogoAlpha > 0 And LogoAlpha < 255 Then
                        LogoAlpha += 2
                    End If
                    cw = "Menu-Credits"
                    If tmrCredits < newTime Then
                        CreditsLogic()

                        tmrCredits = newTime + 20
                    End If

                    If tmrMenu25 < newTime Then

                        DefineTimer()
                        tmrMenu25 = newTime + 25
                    End If

                    cw = "Menu-Timer"
                    If tmrMenu50 < newTime Then
                        ' Menu counters advance every 50 ms: CharSelecTimer and Timer(15) by 50,
                        ' and Timer(2) by 25.
                        CharSelecTimer += 50
                        Timer(15) += 50
                        Timer(2) += 25
                        tmrMenu50 = newTime + 50
                    End If

                    If tmrMenu100 < newTime Then
                        ' The class-selection preview animates every 100 ms.
                        GifLogic(createChar.ClassSelect, False)

                        Select Case MenuGUIs
                            Case 16
                                ' On screen 16, LogoTime grows by 100 per 100 ms tick. At exactly
                                ' 5000 with alpha 0, the fade-in starts and that tick skips the
                                ' increment. Once LogoTime passes 7000 (at 7100), MenuState(12) is
                                ' called with the attenuation reset, and LogoTime stops growing.
                                If LogoTime = 5000 And LogoAlpha = 0 Then
                                    LogoAlpha = 1
                                    Exit Select
                                ElseIf LogoTime > 7000 Then
                                    MenuState(12)
                                    AtenuarType = 1
                                    MontoAtenuar = 0
                                    Exit Select
                                End If

                                LogoTime = LogoTime + 100
                        End Select

                        tmrMenu100 = newTime + 100
                    End If

                    cw = "Menu-Temporal"
                    If Timer25 < newTime Then
                        ' Same cursor and dots cycle as the in-game 350 ms tick, sharing
                        ' menuShowLine, pointCount and s.
                        If menuShowLine = "l" Then
                            menuShowLine = ""
                        Else
                            menuShowLine = "l"
                        End If

                        If pointCount = "..." Then s = "."
                        If s <> "." Then

                            If pointCount = "." Then
                                pointCount = ".."
                            Else
                                pointCount = "..."
                            End If
                        Else
                            pointCount = "."
                            s = Nothing
                        End If
                        Timer25 = newTime + 350
                    End If


                End If


                cw = "Render-Graphics"
                If GameStarted() Then
                    ' The camera is updated before chat and rendering so the frame is drawn from
                    ' the current position; tiles and fonts are reloaded only when flagged.
                    UpdateCamera()
                    ChatLogic()
                    If ReloadingTiles Then ReloadTileLogic()
                    If TryReloadFont Then Init_Fonts()
                    Render_Game()
                Else

                    Render_Menu()

                End If

                cw = "Update-UI"
                ' UpdateUI runs after rendering on every pass. DoEvents then processes pending
                ' window messages on this thread, and Sleep(1) yields the CPU between passes.
                UpdateUI(newTime)
                DoEvents()
                System.Threading.Thread.Sleep(1)

            End While
        Catch ex As Exception
            ' An exception that reaches here ends the loop; it is reported with the label of the
            ' last section that was entered.
            GetExceptionInfo(ex, cw, True)

        End Try
    End Sub
End Module

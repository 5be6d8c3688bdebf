''' <summary>
''' Runs the two-player demo mode: it holds the demo quest progress, chooses the narrator lines for
''' each quest step, and draws the demo HUD, a map-select panel and the closing mount scene.
''' ShowDemoQuest reads DemoQuest.QuestTask with its kill and item counters, updates the stage clock
''' and the stopCount flag, and loads DemoQuest's text fields with the line to show. drawDemoQuestUI
''' reads the same record every frame to draw the clock, both players' potion counts and the current
''' objective. drawDemoFinish animates riders using DemoMountX and DemoMountAnim, which
''' ShowDemoQuest resets to 0 when the task reaches 5.
''' </summary>
Module modDemo

    ''' <summary>
    ''' Shared progress of a demo run. QuestTask selects the step, NpcCount and ItemCount are
    ''' compared against fixed targets, stageTime accumulates the run clock, and originalText,
    ''' copyText and textTimer hold the line being shown.
    ''' </summary>
    Structure DemoQuestRec
        Dim QuestTask As Integer
        Dim ItemCount As Integer
        Dim NpcCount As Integer
        Dim textTimer As Integer
        Dim itemTimer As Integer
        Dim originalText As String
        Dim copyText As String
        Dim showText As Boolean
        Dim stageState As Boolean
        Dim stageClass As Boolean
        Dim stageTime As Integer
        Dim stopCount As Boolean
        Dim bestTime As Integer
        Dim myScore As Integer
        Dim POnePotion As Integer
        Dim PTwoPotion As Integer
        Dim POneClass As Byte
        Dim PTwoClass As Byte
        Dim POneSelected As Boolean
        Dim PTwoSelected As Boolean
    End Structure

    Public DemoQuest As DemoQuestRec
    Public DemoWin As Boolean
    Public DemoButton_SelectClass As Boolean
    Public DemoButton_AcceptClass As Boolean
    Public DemoMountX As Integer
    Public DemoMountAnim As Byte

    Public Structure PlayerTwoRec
        Dim CDTime As Integer
        Dim Icon As Integer
        Dim CDTimer As Long
    End Structure

    ''' <summary>
    ''' VB array bounds are inclusive, so PlayerTwo has 43 entries (0 to 42) and the two arrays
    ''' below have two entries each.
    ''' </summary>
    Public PlayerTwo(42) As PlayerTwoRec
    Public DemoCards As Byte = 36
    Public PlayerNewCharAnim(1) As Integer
    Public PlayerNewCharTimer(1) As Integer

    ''' <summary>
    ''' Picks a narrator line from QuestTask and the counters. mapNum chooses the map-specific line,
    ''' and isStart matters only for task 1's greeting. Counts between the thresholds assign no
    ''' text, so the line already showing is left untouched.
    ''' </summary>
    Public Sub ShowDemoQuest(mapNum As UShort, isStart As Boolean)
        Dim theTEXT As String = "NoText"

        Select Case DemoQuest.QuestTask

            Case 1
                ' Task 1 ends at exactly 15 kills, and stopCount then freezes counting. At 0 kills
                ' the stage clock restarts from time1 and GameTime is zeroed.
                If DemoQuest.NpcCount = 15 Then
                    DemoQuest.stopCount = True
                    theTEXT = "No hay tiempo que perder, el malvado jefe los espera, derrotenlo o será el fin de Dragonia, los llevaré a su guarida."

                ElseIf DemoQuest.NpcCount = 0 Then
                    DemoQuest.stopCount = False
                    DemoQuest.stageState = False
                    DemoQuest.stageTime = time1
                    GameTime = 0
                    If isStart Then
                        theTEXT = "Bienvenidos a DarkStory, no se asusten, están viajando en mi Halcón Gigante, los llevaré a su destino."
                    Else
                        theTEXT = "Los reptilianos han invadido Terion, necesitamos de su ayuda para derrotarlos antes de que destruyan la ciudad por completo."
                    End If

                End If

            Case 2
                ' Targets follow player 1's map: map 82 needs 50 kills and 1 item, any other map
                ' needs 40 kills and 20 items. Both must match exactly, so 40 kills with 19 items
                ' shows nothing.
                If DemoQuest.NpcCount = CInt(IIf(Player(1).map = 82, 50, 40)) And DemoQuest.ItemCount = CInt(IIf(Player(1).map = 82, 1, 20)) Then
                    DemoQuest.stopCount = True
                    theTEXT = "Muy bien, han vencido a todos esos molestos mounstruos. Preparen sus armas para enfrentarse al jefe."

                ElseIf DemoQuest.NpcCount = 0 And DemoQuest.ItemCount = 0 Then
                    DemoQuest.stopCount = False
                    ' Entering task 2 adds time2 to stageTime instead of resetting it, so the
                    ' clock carries over from task 1.
                    DemoQuest.stageTime += time2

                    Select Case mapNum

                        Case 77 : theTEXT = QuestTalk(26).Lang(1).Message(5)
                        Case 81 : theTEXT = QuestTalk(26).Lang(1).Message(6)
                        Case 82 : theTEXT = QuestTalk(26).Lang(1).Message(7)
                        Case 144 : theTEXT = QuestTalk(26).Lang(1).Message(8)

                    End Select
                End If

            Case 3
                ' In task 3 a count of 0 opens the boss fight and a count of 1 closes it. Both
                ' lines are chosen by map (78, 79, 80 or 143); other maps get no text.
                If DemoQuest.NpcCount = 0 Then
                    DemoQuest.stopCount = False
                    DemoQuest.stageTime += time3

                    Select Case mapNum
                        Case 78 : theTEXT = "Bienvenidos sean a mi calabozo, parece que estan dispuestos a nadar en el pozo de la muerte, ¡Prepárense!."
                        Case 79 : theTEXT = "¿Quién se atreve a molestarme?, voy a golpearlos hasta volverlos papel, preparense para recibir su regalo."
                        Case 80 : theTEXT = "¿Se atreven a irrumpir mi guarida?, ¡Los derretiré con mi veneno mortal!"
                        Case 143 : theTEXT = "¡Squish, squish, squish!"
                    End Select

                ElseIf DemoQuest.NpcCount = 1 Then
                    DemoQuest.stopCount = True

                    Select Case mapNum
                        Case 78 : theTEXT = "Han derrotado al Rey Morburn y a sus esbirros, hoy han marcado la historia, gracias por salvar Dragonia."
                        Case 79 : theTEXT = "Han derrotado al poderoso duende Dreggardf y a su fábrica de mounstruos, han marcado la historia de Dragonia, ¡Muchas Gracias!"
                        Case 80 : theTEXT = "Han derrotado a Bongrim y a su feroz ejercito, han marcado la historia de Dragonia, ¡Muchas Gracias!"
                        Case 143 : theTEXT = "Han vencido al poderoso Lich y a su macabro ejercito, han marcado la historia de Dragonia, ¡Muchas gracias!"
                    End Select
                End If

            Case 4
                If DemoQuest.NpcCount = 0 Then
                    DemoQuest.stopCount = False
                    ' Task 4 adds a fixed 100 to stageTime when the soul challenge opens, and the
                    ' challenge closes at exactly 25.
                    DemoQuest.stageTime += 100
                    theTEXT = "¡No tan rápido!, han destruido a mi maestro y a cambio me llevaré el alma de su compañero, si quieren recuperarla tendrán que vencerme en mi desafio."

                ElseIf DemoQuest.NpcCount = 25 Then
                    DemoQuest.stopCount = True
                    theTEXT = "Gracias por salvarme de ese terrible fantasma, se siente extraño perder el alma por un tiempo, espero verlos pronto, han sido unos guerreros formidables."

                End If

            Case 5
                ' Task 5 marks the stage finished. Nothing assigned to these numeric fields gives
                ' 0, so drawDemoFinish starts at mount X 0 and frame 0.
                DemoQuest.stageState = True
                DemoMountAnim = Nothing
                DemoMountX = Nothing

            Case 6
                DemoQuest.stageState = False
                ' Assigning Nothing sets stageTime to 0 when task 6 is reached.
                DemoQuest.stageTime = Nothing

        End Select

        ' Starting a line stores the full text, seeds copyText with its first character and sets
        ' textTimer to 180.
        If theTEXT <> "NoText" Then
            DemoQuest.showText = True
            If DemoQuest.showText = True Then
                DemoQuest.originalText = theTEXT
                DemoQuest.copyText = Mid$(DemoQuest.originalText, 1, 1)
                DemoQuest.textTimer = 180
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a box 36 pixels high from three slices of UI texture 53: a 2-wide left cap, a middle
    ''' strip stretched to width starting 2 past pos.X, and a 2-wide right cap taken from source X
    ''' 188 and placed at pos.X + width + 2. The total span is width + 4, so width 100 at X 50
    ''' covers 50 to 154.
    ''' </summary>
    Public Sub DrawUIBox(pos As Vector2, width As Integer, color As SFML.Graphics.Color)
        RenderTexture(Tex_UI(53).graphic.texture, pos.X, pos.Y, 0, 0, 2, 36, 2, 36, color, GameWindow)
        RenderTexture(Tex_UI(53).graphic.texture, pos.X + 2, pos.Y, 2, 0, width, 36, 1, 36, color, GameWindow)
        RenderTexture(Tex_UI(53).graphic.texture, pos.X + (width + 2), pos.Y, 188, 0, 2, 36, 2, 36, color, GameWindow)
    End Sub

    ''' <summary>
    ''' Centres demo image 1 on screen, then places the 48×64 marker image and the upper-cased map
    ''' name at the chosen map's offsets from that image's top-left corner.
    ''' </summary>
    Public Sub DrawMapSelect()
        Dim centerX As Integer, startY As Integer, width As Integer, height As Integer
        Dim tX As Integer, tY As Integer, mapName As String
        Dim n() As Integer = {0}

        width = Convert.ToInt32(Tex_Demo(1).Size.X)
        height = Convert.ToInt32(Tex_Demo(1).Size.Y)
        ' For example, a 1280-wide screen and a 1000-wide image give centerX 640 - 500 = 140;
        ' startY is found the same way from the heights.
        centerX = Convert.ToInt32(ScreenWidth / 2) - Convert.ToInt32(Tex_Demo(1).Size.X / 2)
        startY = Convert.ToInt32(ScreenHeight / 2) - Convert.ToInt32(Tex_Demo(1).Size.Y / 2)
        ReDim n(3)

        ' Each branch sets the label, the marker offset and NPC sprite ids in n. The selector is
        ' the constant 1, so the first branch is the one taken; Case Else would return before
        ' anything is drawn.
        Select Case 1
            Case 1
                mapName = "Mazmorra del Master Gumby"
                tX = centerX + 300
                tY = startY + 400
                n(0) = Npc(134).int(1)
                n(1) = Npc(137).int(1)
                n(2) = Npc(139).int(1)

            Case 2
                mapName = "Calabozo del Rey Mórburn"
                tX = centerX + 594
                tY = startY + 200
                n(0) = Npc(141).int(1)
                n(1) = Npc(142).int(1)
                n(2) = Npc(143).int(1)

            Case 3
                mapName = "Fabrica de Dreggardf"
                tX = centerX + 643
                tY = startY + 400
                n(0) = Npc(138).int(1)
                n(1) = Npc(140).int(1)

            Case 4
                mapName = "Bosque Blúfan"
                tX = centerX + 205
                tY = startY + 165
                n(0) = Npc(142).int(1)
                n(1) = Npc(143).int(1)

            Case 5
                mapName = "Bosque Goldum"
                tX = centerX + 447
                tY = startY + 196
                n(0) = Npc(130).int(1)
                n(1) = Npc(131).int(1)

            Case 6
                mapName = "Ciudad de Esía"
                tX = centerX + 687
                tY = startY + 258
                n(0) = Npc(152).int(1)
                n(1) = Npc(136).int(1)

            Case 7
                mapName = "Montaña Rokkun"
                tX = centerX + 796
                tY = startY + 137
                n(0) = Npc(145).int(1)
                n(1) = Npc(146).int(1)

            Case 8
                mapName = "Pantano Lardum"
                tX = centerX + 860
                tY = startY + 277
                n(0) = Npc(148).int(1)
                n(1) = Npc(149).int(1)

            Case Else
                Exit Sub
        End Select

        mapName = mapName.ToUpper
        RenderTexture(Tex_Demo(1), centerX, startY, 0, 0, width, height, width, height, dfColor, GameWindow)
        RenderTexture(Tex_Demo(2), tX, tY, 0, 0, 48, 64, 48, 64, dfColor, GameWindow)

        ' The label sits 16 pixels above the marker, with tX + 22 passed to AlignCenter as its
        ' reference point.
        DrawFonte(mapName, dfColor, AlignCenter(mapName, tX + 22, 1), tY - 16, 0, GameWindow)
    End Sub

    ''' <summary>
    ''' Draws the demo HUD each frame. A top bar shows the stage clock and both players' potion
    ''' counts; for quest tasks 1 to 4, an objective panel at the right screen edge follows, with
    ''' content chosen by task and map.
    ''' </summary>
    Public Sub drawDemoQuestUI()
        If Not ServerOption.Demo Then Exit Sub
        Dim centerX As Integer = ScreenWidth - 166
        ' startY is 0 while the top bar is drawn and is set only before the quest panel.
        Dim startY As Integer
        Dim halfX As Integer = Convert.ToInt32(ScreenWidth / 2) - 95
        Dim fontColor As SFML.Graphics.Color
        Dim theText As String
        Dim reqItem As Integer
        Dim mapNum As Integer = Player(MyIndex).GetMap

        Select Case mapNum
            ' Maps 147 and 83 draw no top bar.
            Case 147, 83
            Case Else
                DrawBox(260, 51, halfX - 34, startY + 5, getColor.Original)
                theText = String.Format("TIEMPO {0}", formatMinutes(DemoQuest.stageTime))
                ' At scale 2 the text is twice its measured width, so subtracting one measured
                ' width from half the screen centres it. For example, a width of 40 on a 1280
                ' screen gives 640 - 40 + 3 = 603.
                DrawFonte(theText, dfColor, Convert.ToInt32(ScreenWidth / 2 - GetFontWidth(theText, 2) * 2 / 2) + 3, 10, 0, GameWindow, , 2, , , 2.0!)

                ' Player one's potion box sits left of the clock box and player two's sits to its
                ' right, each showing item texture 329 drawn 48 wide.
                DrawBox(100, 51, halfX - 136, startY + 5, getColor.Original)
                RenderTexture(Tex_Item(329), halfX - 80, startY + 5, 0, 0, Convert.ToInt64(48.0), Convert.ToInt64(48.0), 32, 32, dfColor, GameWindow, , , , , True)
                DrawFonte(DemoQuest.POnePotion.ToString, dfColor, halfX - 118, 10, 0, GameWindow, , 2, , , 2.0!)

                DrawBox(100, 51, halfX + 228, 5, getColor.Original)
                RenderTexture(Tex_Item(329), halfX + 225, 5, 0, 0, Convert.ToInt64(48.0), Convert.ToInt64(48.0), 32, 32, dfColor, GameWindow, , , , , True)
                DrawFonte(DemoQuest.PTwoPotion.ToString, dfColor, halfX + 272, 10, 0, GameWindow, , 2, , , 2.0!)
        End Select

        ' Task 0 and tasks 5 and above have no objective panel.
        If DemoQuest.QuestTask = 0 Or DemoQuest.QuestTask >= 5 Then Exit Sub
        ' Demo mode was checked on entry, so startY becomes 2 here.
        startY = If(ServerOption.Demo, 2, 168)

        ' On map 83 the panel frames are skipped, but the task contents below are still drawn.
        If Not mapNum = 83 Then
            DrawBox(225, 50, ScreenWidth - 228, 4, getColor.Original)
            DrawFonte("Misión", dfColor, centerX + 10, startY + 6, 0, GameWindow, , 2, , , 2.0!)

            DrawBox(225, 150, ScreenWidth - 228, startY + 51, getColor.Original)
        End If

        Select Case DemoQuest.QuestTask

            Case 1
                If mapNum = 76 Then
                    RenderTexture(Tex_Npc(13), centerX - 82, startY + 26, 0, 0, 192, 192, 64, 64, dfColor, GameWindow)
                    DrawFonte(String.Format("{0}/15", DemoQuest.NpcCount), dfColor, centerX + 75, startY + 105, 0, GameWindow, , 2, , , 2.0!)
                End If

            Case 2
                ' Task 2 adds a third box for the item objective. Its targets, 50 and 1 on map 82
                ' and 40 and 20 elsewhere, are the same numbers ShowDemoQuest tests for
                ' completion.
                DrawBox(225, 75, ScreenWidth - 228, startY + 51 + 149, getColor.Original)

                Select Case mapNum
                    Case 77
                        RenderTexture(Tex_Npc(7), centerX - 75, startY + 42, 0, 0, 162, 162, 64, 64, dfColor, GameWindow)
                        RenderTexture(Tex_Item(Item(307).Pic), centerX - 50, startY + 188, 0, 0, 32 * 3, 32 * 3, 32, 32, dfColor, GameWindow)

                    Case 81
                        RenderTexture(Tex_Npc(81), centerX - 70, startY + 45, 0, 0, 162, 162, 64, 64, dfColor, GameWindow)
                        RenderTexture(Tex_Item(Item(141).Pic), centerX - 56, startY + 205, 0, 0, 32 * 2, 32 * 2, 32, 32, dfColor, GameWindow)

                    Case 82
                        RenderTexture(Tex_Npc(76), centerX - 78, startY + 45, 0, 0, 162, 162, 64, 64, dfColor, GameWindow)
                        RenderTexture(Tex_Item(Item(105).Pic), centerX - 56, startY + 190, 0, 0, 32 * 3, 32 * 3, 32, 32, dfColor, GameWindow)

                    Case 144
                        RenderTexture(Tex_Npc(156), centerX - 116, startY + 15, 0, 0, 162, 162, 64, 64, dfColor, GameWindow)
                        RenderTexture(Tex_Item(Item(406).Pic), centerX - 50, startY + 192, 0, 0, 32 * 3, 32 * 3, 32, 32, dfColor, GameWindow)
                End Select

                If reqItem > 0 Then RenderTexture(Tex_Item(Item(reqItem).Pic), centerX - 56, startY + 190, 0, 0, 32 * 3, 32 * 3, 32, 32, dfColor, GameWindow)
                DrawFonte(String.Format("{0}/{1}", DemoQuest.NpcCount, IIf(Player(MyIndex).GetMap = 82, "50", "40")), dfColor, centerX + 70, startY + 105, 0, GameWindow, , 2, , , 2.0!)
                DrawFonte(String.Format("{0}/{1}", DemoQuest.ItemCount, IIf(Player(MyIndex).GetMap = 82, "1", "20")), dfColor, centerX + 75, startY + 215, 0, GameWindow, , 2, , , 2.0!)

            Case 3
                ' The boss name turns red once NpcCount is above 0; ShowDemoQuest treats a count
                ' of 1 as the boss defeated.
                fontColor = If(DemoQuest.NpcCount > 0, getColor.Red, dfColor)

                Select Case mapNum
                    Case 78
                        RenderTexture(Tex_Npc(Npc(168).int(1)), centerX - 5, startY + 60, 0, 0, 64 * 2, 64 * 2, 96, 96, dfColor, GameWindow)
                        DrawFonte("Rey Morburn", fontColor, centerX - 26, startY + 160, 0, GameWindow, , 2, , , 1.5!)

                    Case 79
                        RenderTexture(Tex_Npc(Npc(167).int(1)), centerX - 17, startY + 62, 0, 0, 64 * 2, 64 * 2, 96, 96, dfColor, GameWindow, 0, , , , True)
                        DrawFonte("Dreggardf", fontColor, centerX - 5, startY + 160, 0, GameWindow, , 2, , , 1.5!)

                    Case 80
                        RenderTexture(Tex_Npc(Npc(169).int(1)), centerX - 40, startY + 29, 0, 0, 64 * 3, 64 * 3, 96, 96, dfColor, GameWindow)
                        DrawFonte("Bongrim", fontColor, centerX + 4, startY + 160, 0, GameWindow, , 2, , , 1.5!)

                    Case 143
                        ' On map 143, while the first map NPC is number 286, the Lich portrait is
                        ' drawn as a dark silhouette (black, alpha 200).
                        If MapNpc(1).Num <> 286 Then
                            RenderTexture(Tex_Npc(Npc(285).int(1)), centerX - 40, startY + 32, 0, 0, 64 * 3, 64 * 3, 96, 96, dfColor, GameWindow)

                        Else
                            RenderTexture(Tex_Npc(Npc(285).int(1)), centerX - 40, startY + 32, 0, 0, 64 * 3, 64 * 3, 96, 96, ColorRGBA(0, 0, 0, 200), GameWindow)

                        End If

                        DrawFonte("Lich", fontColor, centerX + 35, startY + 160, 0, GameWindow, , 2, , , 1.5!)
                End Select

            Case 4
                RenderTexture(Tex_Resources(6), centerX + 38, startY + 48, 0, 0, 32 * 3, 32 * 3, 32, 32, dfColor, GameWindow)
                ' The soul count is shown against 25, the value that ends task 4 in ShowDemoQuest.
                DrawFonte("Almas " & DemoQuest.NpcCount & "/25", dfColor, centerX + 41, startY + 110, 0, GameWindow, , 2, , , 1.0!)

        End Select
    End Sub

    ''' <summary>
    ''' Draws the closing flight on map 147 for players 1 and 2 when they are in game. Each gets a
    ''' shadow, body, hair and paperdoll layers, then the mount on top, all from source row Y 128 of
    ''' their sheets and shifted right by DemoMountX.
    ''' </summary>
    Public Sub drawDemoFinish()
        Dim mountX As Integer
        Dim DemoMountY As Integer
        Dim h As UShort
        Dim index As UShort

        If Player(MyIndex).GetMap <> 147 Then Exit Sub
        For i As UShort = 1 To 2
            If Not IsPlaying(i) Then Continue For
            ' Player 1 is drawn 45 pixels further left and at Y 132, player 2 at offset 0 and Y
            ' 155, so the two mounts are staggered.
            mountX = CInt(IIf(i = 1, -45, 0))
            DemoMountY = CInt(IIf(i = 1, 132, 155))

            ' The shadow is the current mount frame tinted translucent black, placed 9 pixels left
            ' of the mount.
            RenderTexture(Tex_Mount(1).sprite, mountX + DemoMountX - 9, DemoMountY, 64 * DemoMountAnim, 64 * 2, 64, 64, 64, 64, ColorRGBA(0, 0, 0, 100), GameWindow, -5)
            ' Rider layers drop 2 pixels on mount frames 0 and 2, so they bob with the mount
            ' animation.
            RenderTexture(Tex_Player(Player(i).GetSprite).body, mountX + DemoMountX, DemoMountY + CByte(IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0)), 0, 64 * 2, 64, 64, 64, 64, dfColor, GameWindow)

            ' The emoji icon shows until stageState turns True, which ShowDemoQuest does at task
            ' 5.
            If Not DemoQuest.stageState Then DrawEmojiIcon(1, mountX + DemoMountX + 22, DemoMountY - 8, 1)
            ' In each slot, a cash item with an id above 0 replaces the regular equipment. Hair is
            ' drawn at the helmet slot only when CanDrawHair allows it for the class and the
            ' helmet's isHair flag.
            For DrawEqSlot As Byte = 1 To Equipment.Count - 1

                ' Load graphics by equipment
                index = (If(GetPlayerCashEquipment(i, GetCashEquip(DrawEqSlot)) > 0, GetPlayerCashEquipment(i, GetCashEquip(DrawEqSlot)), Player(i).GetEquipmentId(DrawEqSlot)))
                If DrawEqSlot = Equipment.Helmet Then

                    h = GetPaperdollItem(i, Equipment.Helmet, False)
                    If CanDrawHair(Player(i).GetClass, Item(h).isHair <> 0) Then RenderTexture(Tex_Hair(Player(i).GetHair), mountX + DemoMountX, DemoMountY + CByte(IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0)), 0, 64 * 2, 64, 64, 64, 64, Player(i).GetHairColor, GameWindow)
                End If

                If Item(index).Paperdoll.sprite > 0 Then RenderTexture(PaperDollGFX(Item(index).Paperdoll.sprite), mountX + DemoMountX, DemoMountY + CByte(IIf(DemoMountAnim = 0 Or DemoMountAnim = 2, 2, 0)), 0, 64 * 2, 64, 64, 64, 64, dfColor, GameWindow)
            Next

            ' The mount is drawn last so it overlays every rider layer.
            RenderTexture(Tex_Mount(1).sprite, mountX + DemoMountX, DemoMountY, 64 * DemoMountAnim, 64 * 2, 64, 64, 64, 64, dfColor, GameWindow)
        Next
    End Sub
End Module

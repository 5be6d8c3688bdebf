' Draws the client's quest book window and its side panels, and keeps the list of quests the
' player could still take. DrawUI_QuestBook sorts the player's quest slots into in-progress and
' completed lists and resolves the selected quest for the current tab. It then calls
' DrawQuestRewards, DrawQuestMapMiniature and DrawQuestBookObjetive to fill the panels around that
' selection. UpdateAvailableQuests rebuilds the shared AvailableQuests array, which the book reads
' on tab 0, so it has to run before that tab can list anything. AddQuestToLog toggles a quest in
' the tracked list QuestLog, which is capped at six, and writes it to the options store;
' getQuestObjetive and GetResourceAction build task text.
Imports System.Collections.Generic
Imports SFML.Graphics
Imports SFML.Window
Imports ORPGCore


Module modUI_Quest
    ''' <summary>
    ''' Every DrawQuestMapMiniature call resets this to False, and only its map-tile branch sets it
    ''' back to True. It therefore records whether the last preview drawn was a world-map tile
    ''' rather than an NPC, portrait or icon picture.
    ''' </summary>
    Public CanQuestWorldMap As Boolean

    Public Sub DrawQuestDialogue()
    End Sub

    ''' <summary>
    ''' Index 0 is a padding slot and quest ids start at index 1, so UBound gives the number of
    ''' available quests. UpdateAvailableQuests rebuilds it, and DrawUI_QuestBook indexes it with
    ''' QuestSelectedIndex on tab 0.
    ''' </summary>
    Public AvailableQuests() As Integer = New Integer(0) {}

    ''' <summary>
    ''' Image is a 1-based cell number in a sheet laid out 14 cells per row, each cell 204 pixels
    ''' square. For example, Image 17 gives row (16 \ 14) = 1 and column (16 Mod 14) = 2, so the
    ''' source starts at (408, 204).
    ''' </summary>
    Public Sub DrawMapMiniature(Image As Integer, X As Integer, Y As Integer)
        Dim sizeToUse As Integer = 204
        Dim XInt As Integer = (Image - 1) \ 14
        Dim ix As Integer = (Image - 1) Mod 14
        ' The source region is one cell plus 11 extra pixels of width (215 by 204), and it is
        ' drawn into a 170 by 110 box at X, Y.
        RenderTexture(Tex_UI(25).graphic.texture, X, Y, sizeToUse * ix, sizeToUse * XInt, 170, 110, sizeToUse + 11, sizeToUse, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
    End Sub

    ''' <summary>
    ''' QuestData.x is the quest number and QuestData.y the task index. Because the vector is passed
    ''' ByVal, the task bump below stays local to this call. Tab 0 previews the quest owner NPC's
    ''' data; the other tabs preview the task's own image and marker position.
    ''' </summary>
    Public Sub DrawQuestMapMiniature(uiPos As Vector2, QuestData As Vector2)
        Dim ImageLocation As Integer
        Dim ImageVec As Vector2

        Try

            ' The preview sits at a fixed offset of (293, 246) inside the quest book window whose
            ' origin is uiPos.
            Dim questX As Integer = uiPos.x + 293
            Dim questY As Integer = uiPos.y + 246

            ' The flag is cleared before any early exit, so a call that draws nothing leaves it
            ' False.
            CanQuestWorldMap = False
            Dim SizeNormal As Integer
            Dim xInt As Integer
            Dim ix As Integer
            SizeNormal = 204

            ' On the available-quests tab, the caller passes task 0, and the picture comes from
            ' the owner NPC's Int(20) value and its portrait vector.
            If QuestTabSelected = 0 Then
                ImageLocation = Npc(Quest(QuestData.x).Owner).Int(20)
                ImageVec = Npc(Quest(QuestData.x).Owner).Vec(NpcDataVec.Portrait)
            Else
                ' An investigate task with no image of its own still gets picture 1, so the panel
                ' is drawn anyway. ImageVec stays unset in that case.
                If Quest(QuestData.x).Task(QuestData.y).order = QuestTaskType.investigate And Quest(QuestData.x).Task(QuestData.y).Image = 0 Then
                    ImageLocation = 1
                Else
                    ' The image check runs on the requested task before any bump. A task with
                    ' image 0 draws nothing at all.
                    If Quest(QuestData.x).Task(QuestData.y).Image = 0 Then Exit Sub
                    ' A request for task 0 reads image and marker data from task 1 instead. Task 0
                    ' must still have a nonzero Image to get this far.
                    If QuestData.y = 0 Then
                        QuestData.y += 1
                    End If
                    ImageLocation = Quest(QuestData.x).Task(QuestData.y).Image
                    ImageVec = Quest(QuestData.x).Task(QuestData.y).ImageVec
                End If
            End If

            ' A value of 0 here, for example an owner NPC whose Int(20) is 0, skips the frame, the
            ' header and every picture.
            If ImageLocation > 0 Then
                RenderTexture(Tex_UI(180).graphic.texture, questX, questY - 22, 0, 0, 170, 132, 170, 132, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawFonte(GetText(72, Nothing), ColorRGBA(90, 20, 77, 255), questX + 6, questY - 21, 0, GameWindow, False, 3, 0, 0, 1.0F)

                ' The task type decides the picture: investigate and gett show a portrait or an
                ' icon, and every other type shows a map tile. On tab 0 the task index is 0, so
                ' task 0's type decides.
                Select Case Quest(QuestData.x).Task(QuestData.y).order

                    Case QuestTaskType.investigate
                        'REPRESENTAR UNA NPC
                        If Quest(QuestData.x).Task(QuestData.y).npc > 0 Then
                            ' An NPC whose AttackSay field holds "Animated" is drawn as a fixed 64
                            ' by 64 crop from its sheet origin. Any other NPC is drawn through
                            ' DrawNpcWalk.
                            If Npc(Quest(QuestData.x).Task(QuestData.y).npc).AttackSay = "Animated" Then
                                RenderTexture(Tex_Npc(Npc(Quest(QuestData.x).Task(QuestData.y).npc).Int(NpcDataInt.Sheet)), questX + 52, questY + 22, 0, 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Else
                                DrawNpcWalk(Npc(Quest(QuestData.x).Task(QuestData.y).npc).Int(NpcDataInt.Sheet), New Vector2(questX + 52, questY + 22), 0, False, False)
                            End If
                        Else
                            ' This icon sheet holds 5 cells per row, each 96 pixels square. For
                            ' example, ImageLocation 7 gives row 1 and column 1, so the source is
                            ' (96, 96). The forced value 1 maps to cell (0, 0).
                            xInt = (ImageLocation - 1) \ 5
                            ix = (ImageLocation - 1) Mod 5
                            RenderTexture(Tex_UI(31).graphic.texture, questX + 37, questY + 6, 96 * ix, 96 * xInt, 96, 96, 96, 96, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If
                    Case QuestTaskType.gett
                        xInt = (ImageLocation - 1) \ 5
                        ix = (ImageLocation - 1) Mod 5
                        RenderTexture(Tex_UI(31).graphic.texture, questX + 37, questY + 6, 96 * ix, 96 * xInt, 96, 96, 96, 96, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ' Only this branch sets CanQuestWorldMap, because only here is the preview a
                    ' map tile.
                    Case Else
                        CanQuestWorldMap = True
                        DrawMapMiniature(ImageLocation, questX, questY)

                        'dibuja si encuentra una ubicacion en la miniatura.
                        If Not IsNothing(ImageVec) Then
                            ' Positive coordinates in ImageVec are a marker spot relative to the
                            ' tile's top-left corner. If either coordinate is 0 or negative, the
                            ' code falls back to a live NPC search.
                            If ImageVec.x > 0 And ImageVec.y > 0 Then
                                DrawTarget(questX + ImageVec.x, questY + ImageVec.y, True)
                            Else

                                ' For talk tasks, the first NPC on the current map whose number
                                ' matches the task's npc gets the marker. Its tile position is
                                ' scaled by 3 horizontally and 2 vertically: a position of (10,
                                ' 20) lands at questX + 27, questY + 24.
                                Select Case Quest(QuestData.x).Task(QuestData.y).order
                                    Case QuestTaskType.talk
                                        For i As Integer = 1 To MapNpc_HighIndex
                                            If MapNpc(i).Num = Quest(QuestData.x).Task(QuestData.y).npc Then
                                                DrawTarget(questX + MapNpc(i).Pos.x * 3 - 3, questY + MapNpc(i).Pos.y * 2 - 16, True)
                                                Exit For
                                            End If
                                        Next
                                End Select
                            End If

                        End If
                End Select
            End If
        Catch ex As Exception
            ' Any exception stops drawing for this call and is passed to GetExceptionInfo.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws one row of reward icons 36 pixels apart. X counts the slots used, so the first icon
    ''' lands at uiPos.x + 496, uiPos.y + 298. Spell, recipe and RewardCalavera rewards come from
    ''' the tasks first, then the quest's item rewards fill the row until seven slots are used.
    ''' </summary>
    Public Sub DrawQuestRewards(uiPos As Vector2, questNum As Integer, questTask As Integer)
        Dim experience As Long
        Dim X As Integer
        Dim Icon As Integer
        ' Each slot number holds the id of what was drawn there, so a repeat can be detected.
        ' Spell and recipe slots keep 0.
        Dim ItemCheck(25) As Integer
        Dim PosTarget As New Vector2(460, 298)

        'EXP SUM
        For i = 1 To 10
            ' The loop stops at the first task whose predecessor is marked QuestEnd. If
            ' Task(3).QuestEnd is set, tasks 1 to 3 are read and the loop exits at i = 4.
            If Quest(questNum).Task(i - 1).QuestEnd Then Exit For
            experience += Quest(questNum).Task(i).RewardEXP
            ' A task lists up to three spell rewards, and reading stops at the first zero entry. A
            ' spell is shown only when it has no class requirement or it matches the local
            ' player's class.
            For tS = 0 To 2
                If Quest(questNum).Task(i).SpellReward(tS) > 0 Then
                    If Spell(Quest(questNum).Task(i).SpellReward(tS)).ClassReq = 0 Or Spell(Quest(questNum).Task(i).SpellReward(tS)).ClassReq = Player(MyIndex).GetClass() Then
                        X += 1
                        Icon = Spell(Quest(questNum).Task(i).SpellReward(tS)).Icon
                        RenderTexture(Tex_SpellIcon(Icon), uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                Else
                    Exit For
                End If
            Next tS

            ' A recipe reward gets the slot background, then item-icon picture 123 drawn with item
            ' 0, then the icon of the item the recipe crafts, all stacked in one slot.
            If Quest(questNum).Task(i).RewardRecipe > 0 Then
                X += 1
                RenderTexture(Tex_UI(18).graphic.texture, uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawItemIcon(0, New Vector2(uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y), dfColor, 123, Nothing, 0, Flip.Normal, False)
                DrawItemIcon(Crafting(Quest(questNum).Task(i).RewardRecipe).Reward, New Vector2(uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y), dfColor, 0, Nothing, 0, Flip.Normal, False)
            End If

            ' RewardCalavera marks its slot with 1 and draws item 1's icon. If an earlier slot
            ' already holds 1, the counter steps back after drawing, so the next icon is placed on
            ' the same spot.
            If Quest(questNum).Task(i).RewardCalavera > 0 Then
                X += 1
                ItemCheck(X) = 1
                RenderTexture(Tex_UI(18).graphic.texture, uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawItemIcon(1, New Vector2(uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y), dfColor, 0, Nothing, 0, Flip.Normal, False)

                'buscar key repetidas
                For tX = 1 To X
                    If Not tX = X And ItemCheck(tX) = ItemCheck(X) Then
                        X -= 1
                        Icon = 0
                        Exit For
                    End If
                Next
            End If

        Next i

        ' Item rewards are read from entries 1 to 10. Reading stops once the next slot would be
        ' the eighth.
        For I = 1 To 10
            If X + 1 > 7 Then Exit For
            ' Only entries of type Item or Key are shown.
            If Quest(questNum).Item(I).Type = Item_Types.Item OrElse Quest(questNum).Item(I).Type = Item_Types.Key Then
                X += 1
                Icon = Item(Quest(questNum).Item(I).Item).Pic
                ItemCheck(X) = Quest(questNum).Item(I).Item
                ' The class test does not depend on tX, so it decides on the first pass. A reward
                ' restricted to another class gives its slot back and clears Icon. Otherwise the
                ' item id is compared with the earlier slots, and a repeat gives the slot back as
                ' well.
                For tX = 1 To X
                    If Not Quest(questNum).Item(I).Classes = ClassEnum.None And Not Quest(questNum).Item(I).Classes = Player(MyIndex).GetClass() Then
                        X -= 1
                        Icon = 0
                        Exit For
                    Else
                        If Not tX = X And ItemCheck(tX) = ItemCheck(X) Then
                            X -= 1
                            Icon = 0
                            Exit For
                        End If
                    End If


                Next
                ' A released slot, or an item whose Pic is 0, draws nothing.
                If Icon > 0 Then
                    RenderTexture(Tex_UI(18).graphic.texture, uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawItemIcon(Quest(questNum).Item(I).Item, New Vector2(uiPos.x + X * 36 + PosTarget.x, uiPos.y + PosTarget.y), dfColor, 0, Nothing, 0, Flip.Normal, False)
                End If
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Draws the selected task's icon at Pos, with Count on the first text row and a short subject
    ''' (Concept) below it. Msg is ByRef and receives the hint text the caller passes in; Count is
    ''' ByVal, so overrides of it change only what is drawn here. sizeToUse picks the icon style
    ''' after the Select.
    ''' </summary>
    Public Sub DrawQuestBookObjetive(questData As Vector2, ByVal Pos As Vector2, Count As String, Optional selectedQuest As Integer = Nothing, Optional ByRef Msg As String = Nothing)
        ' The empty Catch means any failure simply ends the drawing silently.
        Try

            Dim Concept As String = Nothing
            Dim sizeToUse As Integer
            Dim Image As Integer
            Dim itemNum As Integer
            Dim colorteto = ColorRGBA(15, 15, 15, 255)
            With Quest(questData.x).Task(questData.y)
                ' Each case fills Concept, Msg and either itemNum or Image. The kill, mobCard,
                ' condition and unmatched cases draw their own picture and leave sizeToUse at 0,
                ' so the shared icon code below draws nothing for them.
                Select Case Quest(questData.x).Task(questData.y).order

                    Case QuestTaskType.resource
                        Concept = GetResourceName(.Resource)
                        sizeToUse = 10
                    Case QuestTaskType.mobHunt
                        Image = Npc(.npc).Int(NpcDataInt.Sheet)
                        Concept = GetNpcName(.npc)
                        Msg = GetText(50, Nothing)
                        sizeToUse = 4
                    Case QuestTaskType.gather
                        itemNum = .Item
                        Concept = GetItemName(itemNum, 0)
                        Msg = GetText(49, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.buy
                        itemNum = .Item
                        Concept = GetItemName(.Item, 0)
                        Msg = GetText(77, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.sell
                        itemNum = .Item
                        Concept = GetItemName(itemNum, 0)
                        Msg = GetText(78, New String() {GetItemName(itemNum, 0)})
                        sizeToUse = 8
                    Case QuestTaskType.talk
                        Concept = GetNpcName(.npc)
                        Image = Npc(.npc).Int(NpcDataInt.Sheet)
                        Msg = GetText(346, Nothing)
                        sizeToUse = 4
                    Case QuestTaskType.gatherTo
                        itemNum = .Item
                        Concept = GetItemName(itemNum, 0)
                        Msg = GetText(343, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.reach
                        ' A reach task names its map when Map is positive. Otherwise it shows the
                        ' task's translated log text.
                        Concept = IIf(.Map > 0, GetMapName(MapList(.Map).Name(GetClientLanguage())), GetTranslatedText(.TaskLog))
                        Image = 199
                        Msg = GetText(344, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.kill
                        ' Kill tasks draw their own progress line at offset (248, 284) from
                        ' CurrentCount and Amount. Concept stays empty, so only the Count row
                        ' follows.
                        DrawFonte("Kills: " & PlayerQuest(selectedQuest).CurrentCount & "/" & .Amount, dfColor, Pos.x + 248, Pos.y + 284, 0, GameWindow, False, 1, 0, 0, 1.0F)
                    Case QuestTaskType.walk
                        Image = 200
                        ' The label is hard-coded per language: Spanish gives "Pasos" and every
                        ' other language gives "Steps".
                        Concept = IIf(GetClientLanguage() = MyLanguage.ES, "Pasos", "Steps")
                        sizeToUse = 8
                        Msg = GetText(345, Nothing)
                    Case QuestTaskType.level
                        Image = 313
                        Concept = GetText(174, Nothing)
                        Msg = GetText(347, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.craft
                        itemNum = Crafting(.Recipe).Reward
                        Concept = GetItemName(Crafting(.Recipe).Reward, 0)
                        Msg = GetText(348, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.spell
                        Image = Spell(.SpellUse).Icon
                        Concept = GetSpellName(.SpellUse)
                        Msg = GetText(349, Nothing)
                        sizeToUse = 12
                    Case QuestTaskType.ptyQuest
                        Image = 215
                        Concept = GetTranslatedText(.TaskLog)
                        sizeToUse = 8
                    Case QuestTaskType.digging
                        Concept = GetItemName(.Item, 0)
                        Msg = GetText(350, Nothing)
                        ' A digging task with an item shows that item's picture as an item icon.
                        ' Without an item, it shows spell icon 23.
                        If .Item > 0 Then
                            Image = Item(.Item).Pic
                            sizeToUse = 8
                        Else
                            Image = 23
                            sizeToUse = 12
                        End If
                    Case QuestTaskType.ptyLevel
                        Image = 189
                        Concept = $"Reach Party Lv. {.Amount}"
                        Msg = GetText(351, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.mobCard
                        Image = Npc(.npc).Int(NpcDataInt.Sheet)
                        Msg = GetText(352, Nothing)
                        Concept = $"{GetNpcName(.npc)} card"
                        ' The card frame comes from a strip of 36-pixel steps indexed by the
                        ' card's Icon, so Icon 1 starts at x = 2. The NPC sheet is cropped at the
                        ' card's Offset to 30 by 31 pixels.
                        RenderTexture(Tex_Misc(22), Pos.x - 1, Pos.y, 36 * (Card(Npc(.npc).CardId).Icon - 1) + 2, 2, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_Npc(Image), Pos.x, Pos.y + 1, Card(Npc(.npc).CardId).Offset.x, Card(Npc(.npc).CardId).Offset.y, 30, 31, 30, 31, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    Case QuestTaskType.use
                        itemNum = .Item
                        Msg = GetText(353, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.condition
                        ' A condition task always shows CurrentCount/1, whatever the caller
                        ' passed. Its picture is cell Amount of a strip of 32-pixel cells.
                        Count = $"{PlayerQuest(selectedQuest).CurrentCount}/1"
                        Msg = GetText(354, Nothing)
                        Image = .Amount
                        RenderTexture(Tex_Misc(25), Pos.x - 1, Pos.y, 32 * Image, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        Concept = GetTranslatedText(.TaskLog)

                    Case QuestTaskType.fishing
                        itemNum = .Item
                        Concept = GetItemName(.Item, 0)
                        Msg = GetText(355, Nothing)
                        sizeToUse = 8
                    Case QuestTaskType.mobCatch
                        Image = Npc(.npc).Int(NpcDataInt.Sheet)
                        Concept = GetNpcName(.npc)
                        Msg = GetText(356, Nothing)
                        sizeToUse = 4
                    Case QuestTaskType.investigate
                        Image = 459
                        Msg = GetText(357, Nothing)
                        Concept = IIf(.npc > 0, GetNpcName(.npc), GetText(535, Nothing))
                        ' Investigate tasks also show progress out of 1.
                        Count = $"{PlayerQuest(selectedQuest).CurrentCount}/1"
                        sizeToUse = 8
                    Case QuestTaskType.forge
                        itemNum = .Item
                        Concept = GetItemName(.Item, 0)
                        sizeToUse = 8
                    Case QuestTaskType.mannequin
                        itemNum = .Item
                        Concept = GetItemName(.Item, 0)
                        sizeToUse = 8
                    Case QuestTaskType.gett
                        itemNum = .Item
                        Concept = GetItemName(.Item, 0)
                        sizeToUse = 8
                    ' An unknown task type falls back to default texts and a fixed UI icon.
                    Case Else
                        Concept = GetText(74, Nothing)
                        Msg = GetText(73, Nothing)
                        RenderTexture(Tex_UI(174).graphic.texture, Pos.x - 1, Pos.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End Select

                ' The value 10 draws a resource icon, 4 an NPC, 8 an item icon, and 12 a spell
                ' icon.
                If sizeToUse = 10 Then
                    DrawResourceIcon(.Resource, Pos)
                ElseIf sizeToUse = 4 Then
                    ' A sheet number above the loaded NPC graphics count ends the call before any
                    ' text is drawn.
                    If Image > GraphicFiles(4).Max Then Exit Sub
                    ' An NPC without a card shows a 32 by 32 crop from (16, 16) of its sheet. An
                    ' NPC with a card shows a portrait cut at the card's offset.
                    If Not Npc(.npc).cardId > 0 Then
                        RenderTexture(Tex_Npc(Image), Pos.x - 1, Pos.y, 16, 16, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    Else
                        DrawNpcPortrait(Npc(.npc).Int(NpcDataInt.Sheet), New Vector2(Pos.x - 1, Pos.y), New Vector2(Card(Npc(.npc).cardId).Offset.x, Card(Npc(.npc).cardId).Offset.y), New Vector2(32, 32))
                    End If
                ElseIf sizeToUse = 8 Then
                    ' Item-type tasks pass the item number. Picture-only tasks such as walk, level
                    ' and reach pass item 0 with Image set instead.
                    DrawItemIcon(itemNum, New Vector2(Pos.x - 1, Pos.y), dfColor, Image, Nothing, 0, Flip.Normal, False)
                ElseIf sizeToUse = 12 Then
                    If Image > GraphicFiles(12).Max Then Exit Sub
                    RenderTexture(Tex_SpellIcon(Image), Pos.x, Pos.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
                ' Both text rows share one dark colour, 39 pixels right of the icon. Concept is
                ' skipped when empty.
                DrawFonte(Count, colorteto, Pos.x + 39, Pos.y + 2, 0, GameWindow, False, 3, 0, 0, 1.0F)
                If Not String.IsNullOrEmpty(Concept) Then DrawFonte(Concept, colorteto, Pos.x + 39, Pos.y + 14, 0, GameWindow, False, 3, 0, 0, 1.0F)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds AvailableQuests from quest ids 1 to 255 for the given level and class. questCount
    ''' is the number of filled PlayerQuest slots, used to skip quests the player already holds. The
    ''' array is replaced, not merged.
    ''' </summary>
    Public Sub UpdateAvailableQuests(level As Integer, classes As Integer, questCount As Integer, Optional regionNum As Integer = -1)
        Try
            ' This resets the array to the single padding slot, so an empty result has UBound 0.
            ReDim AvailableQuests(0)
            Dim Allow As Boolean

            For questID As Integer = 1 To 255
                'add to available quests
                If Quest(questID).Status And Quest(questID).RequiredLevel <= level And Not Quest(questID).Type = QuestType.ADailyQuest And Not Quest(questID).Bool(TaskDataBool.Completed) Then
                    Allow = True
                    ' When RequiredClass(1) is None, no class is required. Otherwise any of slots
                    ' 1 to 6 that equals classes allows the quest; a match exits before the i = 6
                    ' test, so only a full miss sets Allow to False. For example, classes 3
                    ' against {2, 3, …} matches at i = 2.
                    For i = 1 To 6
                        If Quest(questID).RequiredClass(1) = ClassEnum.None Then Exit For
                        If Not classes = Quest(questID).RequiredClass(i) Then
                        Else
                            Exit For
                        End If

                        If i = 6 Then
                            Allow = False
                            Exit For
                        End If
                    Next

                    ' Quests below level 10 are offered only in the listed regions. The default
                    ' regionNum of -1 is not in the list, so a call without a region hides all of
                    ' them.
                    If Quest(questID).RequiredLevel < 10 Then
                        Select Case regionNum
                            Case 0, 1, 2, 3, 4, 6, 11, 12, 13, 20, 46
                            Case Else
                                Allow = False
                        End Select
                    End If

                    If Allow Then

                        'Check if the player has the quest 
                        If questCount > 0 Then
                            For d = 1 To questCount
                                If PlayerQuest(d).QuestNum = questID Then Exit For
                                If Not d = questCount Then
                                Else
                                    ' Each addition grows the array by one element and keeps the
                                    ' earlier entries.
                                    ReDim Preserve AvailableQuests(UBound(AvailableQuests) + 1)
                                    AvailableQuests(UBound(AvailableQuests)) = questID
                                End If
                            Next
                        Else 'player has zero quest
                            ReDim Preserve AvailableQuests(UBound(AvailableQuests) + 1)
                            AvailableQuests(UBound(AvailableQuests)) = questID
                        End If
                    End If

                End If
            Next
        Catch ex As Exception
            ' Errors are reported, and the array keeps whatever was added before the failure.
            GetExceptionInfo(ex, CStr(False), False)
        End Try
    End Sub


    ''' <summary>
    ''' Draws the whole quest book at X, Y with a background of the given Size. Tab 0 lists
    ''' AvailableQuests, tab 1 the quests in progress and tab 2 the completed ones.
    ''' QuestSelectedIndex chooses a row, and the detail panels for that quest are drawn around the
    ''' list.
    ''' </summary>
    Public Sub DrawUI_QuestBook(X As Integer, Y As Integer, Size As Vector2)
        Dim colorlol As SFML.Graphics.Color = dfColor
        ' Both lists keep a padding slot at index 0. They hold PlayerQuest slot numbers, not quest
        ' ids.
        Dim QuestInProgress(0) As Integer
        Dim QuestCompleted(0) As Integer
        Dim i, K, realQuest As Integer
        Dim TaskPosScroll As UShort
        Dim currentUiMsq As String
        Dim currentUiCount As String
        Dim taskName As String
        Dim selectedQuestColor As SFML.Graphics.Color
        Dim tempPic As Integer
        Dim TempColor As SFML.Graphics.Color
        Dim Image As Integer
        Dim questTaskPos As Integer
        Dim Quest_taskNum As UShort
        Try
            ' Nothing is drawn while a map is loading or before the local player has a name.
            If GettingMap OrElse Player(MyIndex).GetName() = "" Then Exit Sub

            Try
                tempPic = GUIWindow(19).pic
                TempColor = ColorRGBA(15, 15, 15, 255)

                'Extraer las misiones
                If Player(MyIndex).AmountOfQuests > 0 Then
                    ' Each PlayerQuest slot goes into the in-progress or completed list according
                    ' to its status. Any other status goes into neither.
                    For i = 1 To Player(MyIndex).AmountOfQuests
                        Select Case PlayerQuest(i).Status
                            Case QuestStatus.InProcess
                                ReDim Preserve QuestInProgress(UBound(QuestInProgress) + 1)
                                QuestInProgress(UBound(QuestInProgress)) = i
                            Case QuestStatus.Completed
                                ReDim Preserve QuestCompleted(UBound(QuestCompleted) + 1)
                                QuestCompleted(UBound(QuestCompleted)) = i
                        End Select
                    Next

                End If

                ' realQuest is a quest id on tab 0 and a PlayerQuest slot on tabs 1 and 2.
                ' TaskPosScroll takes the list length for the scrollbar.
                Select Case QuestTabSelected
                    Case 0
                        If Not IsNothing(AvailableQuests) Then
                            TaskPosScroll = UBound(AvailableQuests)
                            ' A selection past the end falls back to 0, the padding slot.
                            ' realQuest then stays 0, so no quest is selected.
                            If QuestSelectedIndex > UBound(AvailableQuests) Then
                                QuestSelectedIndex = 0
                            Else
                                realQuest = AvailableQuests(QuestSelectedIndex)
                            End If
                        Else
                            Exit Sub
                        End If
                    Case 1
                        TaskPosScroll = UBound(QuestInProgress)
                        If QuestSelectedIndex > UBound(QuestInProgress) Then
                            QuestSelectedIndex = 0
                        Else
                            realQuest = QuestInProgress(QuestSelectedIndex)
                        End If
                    Case 2
                        TaskPosScroll = UBound(QuestCompleted)
                        If QuestSelectedIndex > UBound(QuestCompleted) Then
                            ' On the completed tab, an out-of-range selection is not reset; the
                            ' quest is only cleared for this draw.
                            realQuest = 0
                        Else
                            realQuest = QuestCompleted(QuestSelectedIndex)
                        End If
                End Select

            Catch nulo As IndexOutOfRangeException
                ' An out-of-range read while resolving the selection resets it instead of aborting
                ' the draw.
                QuestSelectedIndex = 0
            End Try


            ' Quest_taskNum ends up as the quest id. questTaskPos is read only on tabs 1 and 2, so
            ' it stays 0 on tab 0. Selection 0 leaves the id at 0, which hides every detail panel
            ' below.
            If QuestTabSelected = 0 Then
                If QuestSelectedIndex > 0 Then Quest_taskNum = CUShort(realQuest)
            Else
                If QuestSelectedIndex > 0 Then Quest_taskNum = CUShort(PlayerQuest(realQuest).QuestNum)
                If Quest_taskNum > 0 Then questTaskPos = PlayerQuest(realQuest).ActualTask
            End If

            RenderTexture(Tex_UI(tempPic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' The title shows the number of completed quests against AvailableQuestCount.
            DrawUITitle(UIEnum.QUESTBOOK, New Vector2(X, Y + 2), Lang.titleQuestBook, $"({UBound(QuestCompleted)}/{AvailableQuestCount})", 4)

            Dim TWidth As Integer = X + 299
            ' The scroll range is the list length minus 16, the number of rows visible at once.
            DrawScrollBar(New Vector2(TWidth - 27, Y + 79), ColorRGBA(90, 20, 77, 255), UI_QuestBook.Scroll, TaskPosScroll - 16, 260)
            DrawFonte(GetText(69, Nothing), getColor.Lilac, TWidth, Y + 42, 0, GameWindow, False, 3, 0, 0, 1.0F)
            DrawFonte(GetText(70, Nothing), getColor.Lilac, TWidth, Y + 103, 0, GameWindow, False, 3, 0, 0, 1.0F)

            DrawFonte(GetText(504, Nothing), getColor.Lilac, TWidth, Y + 167, 0, GameWindow, False, 3, 0, 0, 1.0F)
            ' The active tab's label uses the default colour and the others are gray. Labels are
            ' centred at X + 70, X + 160 and X + 250.
            If QuestTabSelected = 0 Then
                selectedQuestColor = dfColor
            Else
                selectedQuestColor = getColor.Gray
            End If
            DrawFonte(GetText(514, Nothing), selectedQuestColor, AlignCenter(GetText(514, Nothing), X + 70, 5), Y + 43, 0, GameWindow, False, 5, 0, 0, 1.0F)
            If QuestTabSelected = 1 Then
                selectedQuestColor = dfColor
            Else
                selectedQuestColor = getColor.Gray
            End If
            DrawFonte(GetText(133, Nothing), selectedQuestColor, AlignCenter(GetText(133, Nothing), X + 160, 5), Y + 43, 0, GameWindow, False, 5, 0, 0, 1.0F)
            If QuestTabSelected = 2 Then
                selectedQuestColor = dfColor
            Else
                selectedQuestColor = getColor.Gray
            End If

            DrawFonte(GetText(132, Nothing), selectedQuestColor, AlignCenter(GetText(132, Nothing), X + 250, 5), Y + 43, 0, GameWindow, False, 5, 0, 0, 1.0F)
            ' The detail panels are drawn only when a quest is selected.
            If Quest_taskNum > 0 Then
                Dim npcTemp As Integer
                Dim selfData As String
                Dim TWidth2 As Integer
                Dim txt As String

                ' The extra right-hand panel, with rewards, dialogue and a tip, appears only on
                ' the in-progress tab. It is placed just past the background texture's width.
                If QuestTabSelected = 1 Then
                    RenderTexture(Tex_UI(185).graphic.texture, X + Tex_UI(GUIWindow(19).pic).graphic.texture.Size.X, Y + 28, 0, 0, 278, 318, 278, 318, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawQuestRewards(New Vector2(X, Y), Quest_taskNum, questTaskPos)
                    If Not questTaskPos < 0 Then
                        With Quest(Quest_taskNum).Task(questTaskPos)
                            ' A task with no start quote (empty or "Null") shows generated task
                            ' dialogue. Otherwise it shows the end-of-task quote with its tags
                            ' replaced for this quest and task.
                            If .StartQuote(0) = "Null" Or .StartQuote(0) = "" Then
                                currentUiMsq = getQuestTaskDialog(New Vector2(Quest_taskNum, questTaskPos), Choice.genDialog)
                            Else
                                currentUiMsq = GetQuestQuote(New Vector2(Quest_taskNum, questTaskPos), MyDialogType.endQuestTask)
                                currentUiMsq = ReplaceTags(currentUiMsq, New Tuple(Of UShort, Byte)(Quest_taskNum, CByte(questTaskPos)))
                            End If

                            TWidth = X + 499
                            DrawFonte(GetText(76, Nothing), ColorRGBA(90, 20, 77, 255), TWidth, Y + 45, 0, GameWindow, False, 3, 0, 0, 1.0F)

                            ' K becomes the first task number marked QuestEnd, or 10 if none is
                            ' marked. For example, with task 4 marked and ActualTask 2, the header
                            ' reads "[… 2/4]".
                            For r = 1 To 10
                                K = r
                                If Quest(Quest_taskNum).Task(r).QuestEnd Then Exit For
                            Next r

                            DrawFonte($"[{GetText(133, Nothing)} {PlayerQuest(realQuest).ActualTask}/{K}]", TempColor, TWidth, Y + 66, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            DrawFonte(currentUiMsq, TempColor, TWidth, Y + 80, 0, GameWindow, False, 3, 14, 205, 1.0F)
                            DrawFonte("Tip", ColorRGBA(90, 20, 77, 255), TWidth, Y + 207, 0, GameWindow, False, 3, 0, 0, 1.0F)

                            ' The tip shows an icon at about X + 498, Y + 232 and a wrapped
                            ' sentence to its right, both chosen by the task type.
                            Select Case .order
                                Case QuestTaskType.gatherTo
                                    RenderTexture(Tex_Npc(Npc(.npc).Int(NpcDataInt.Sheet)), X + 455 + 45, Y + 232, 16, 16, 31, 32, 31, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(173, New String() {GetItemName(.Item, 0)}) & GetNpcName(.npc), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.mobHunt
                                    If Npc(.npc).cardId > 0 Then
                                        DrawNpcPortrait(Npc(.npc).Int(NpcDataInt.Sheet), New Vector2(X + 498, Y + 232), New Vector2(Card(Npc(.npc).cardId).Offset.x, Card(Npc(.npc).cardId).Offset.y), New Vector2(32, 32))
                                    Else
                                        RenderTexture(Tex_Npc(Npc(.npc).Int(NpcDataInt.Sheet)), X + 453 + 45, Y + 232, 16, 16, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    End If
                                    DrawFonte(GetText(268, StrArray(1, GetNpcName(.npc), "", "", "")), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.gather
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(173, StrArray(1, GetItemName(.Item, 0), "", "", "")) & GetNpcName(Quest(Quest_taskNum).Owner), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.reach
                                    DrawItemIcon(0, New Vector2(X + 498, Y + 232), dfColor, 199, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(15, New String() {IIf(.Map > 0, GetMapName(MapList(.Map).Name(GetClientLanguage())), GetTranslatedText(.TaskLog))}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.craft
                                    DrawItemIcon(Crafting(.Recipe).Reward, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(175, New String() {GetItemName(Crafting(.Recipe).Reward, 0)}) & GetNpcName(.npc), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.mobCard
                                    RenderTexture(Tex_Npc(Npc(.npc).Int(NpcDataInt.Sheet)), X + 455 + 45, Y + 232, 16, 16, 31, 32, 31, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(176, StrArray(1, GetNpcName(.npc), "", "", "")), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 160, 1.0F)
                                Case QuestTaskType.condition
                                    RenderTexture(Tex_Misc(25), X + 453 + 45, Y + 232, 32 * Quest(Quest_taskNum).Task(questTaskPos).Amount, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(179, New String() {GetTranslatedText(.TaskLog)}), TempColor, X + 498 + 45, Y + 227, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.spell
                                    RenderTexture(Tex_SpellIcon(Spell(.SpellUse).Icon), X + 453 + 45, Y + 232, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(512, New String() {GetSpellName(.SpellUse)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.sell
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(221, StrArray(1, GetItemName(.Item, 0), "", "", "")), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.level
                                    RenderTexture(Tex_Item(313), X + 453 + 45, Y + 232, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(224, StrArray(1, .Amount.ToString, "", "", "")), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.fishing
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(229, StrArray(1, GetItemName(.Item, 0), "", "", "")), TempColor, X + 494 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.resource
                                    DrawResourceIcon(.Resource, New Vector2(X + 453 + 45, Y + 232))
                                    DrawFonte(GetResourceAction(Resource(.Resource).ResourceType, GetResourceName(.Resource)), TempColor, X + 494 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.mobCatch
                                    RenderTexture(Tex_Npc(Npc(.npc).Int(NpcDataInt.Sheet)), X + 453 + 45, Y + 232, 16, 16, 31, 32, 31, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(240, New String() {GetNpcName(.npc)}), TempColor, X + 494 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.talk
                                    RenderTexture(Tex_Npc(Npc(.npc).Int(NpcDataInt.Sheet)), X + 453 + 45, Y + 232, 16, 16, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(342, New String() {GetNpcName(.npc)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.walk
                                    RenderTexture(Tex_Item(200), X + 453 + 45, Y + 235, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte(GetText(341, New String() {CStr(.Amount)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.digging
                                    If (.Item > 0) Then
                                        DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                        DrawFonte(GetText(710, New String() {GetItemName(.Item, 0)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                    Else
                                        RenderTexture(Tex_SpellIcon(23), X + 455 + 43, Y + 232, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                        DrawFonte(GetText(340, New String() {CStr(.Amount)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                    End If
                                Case QuestTaskType.investigate
                                    RenderTexture(Tex_Item(459), X + 453 + 45, Y + 235, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    Dim mensaje As String = IIf(.npc > 0, GetText(66, New String() {GetNpcName(.npc)}), GetText(539, Nothing))
                                    DrawFonte(mensaje, TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)

                                Case QuestTaskType.ptyQuest
                                    RenderTexture(Tex_UI(12).graphic.texture, X + 454 + 45, Y + 231, 0, 0, 32, 32, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    DrawFonte($"Complete {GetTranslatedText(Quest(Quest_taskNum).Task(questTaskPos).TaskLog)}.", TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.buy
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    ' For a buy task, the place named depends on the item: rarity
                                    ' 2 points to the premium shop, anything else to a seller.
                                    ' Both wordings follow the client language.
                                    DrawFonte(GetText(540, New String() {GetItemName(.Item, 0), IIf(Item(.Item).Rarity = 2, IIf(GetClientLanguage() = MyLanguage.EN, "Premium Shop", "la Tienda Premium"), IIf(GetClientLanguage() = MyLanguage.EN, "a seller", "una tienda"))}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.forge
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(538, New String() {GetItemName(.Item, 0)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.mannequin
                                    DrawItemIcon(.Item, New Vector2(X + 498, Y + 232), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(GetText(538, New String() {GetItemName(.Item, 0)}), TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                                Case QuestTaskType.gett
                                    RenderTexture(Tex_Item(459), X + 453 + 45, Y + 235, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    Dim mensaje As String = GetText(539, Nothing)
                                    DrawFonte(mensaje, TempColor, X + 498 + 45, Y + 233, 0, GameWindow, False, 3, 14, 170, 1.0F)
                            End Select
                            DrawFonte(GetText(75, Nothing), ColorRGBA(90, 20, 77, 255), TWidth, Y + 272, 0, GameWindow, False, 3, 0, 0, 1.0F)
                        End With
                    End If
                End If

                ' The preview is drawn on every tab with the current quest id and task position.
                DrawQuestMapMiniature(New Vector2(X, Y), New Vector2(Quest_taskNum, questTaskPos))

                ' Admins with debug enabled also see the slot number and the quest id.
                If GetPlayerAccess(MyIndex) = AccessLevel.Admin And Options.Debug Then DrawFonte($"#{realQuest} ID: {Quest_taskNum}", dfColor, X + 350, Y + 15, 0, GameWindow, False, 1, 0, 0, 1.0F)

                ' This quest name is handed to DrawQuestBookObjetive as its ByRef Msg, which may
                ' overwrite it with the task hint.
                currentUiMsq = Quest(Quest_taskNum).Name

                If Quest(Quest_taskNum).Task(questTaskPos).Amount > 0 Then
                    If Not PlayerQuest(realQuest).CurrentCount < Quest(Quest_taskNum).Task(questTaskPos).Amount Then colorlol = getColor.Yellow
                Else
                    If PlayerQuest(realQuest).CurrentCount > 0 Then colorlol = getColor.Yellow
                End If

                npcTemp = Quest(Quest_taskNum).Task(questTaskPos).Amount
                TWidth = X + 299
                TWidth2 = (Y + 128)

                ' The objective row needs a task position above 0, so tab 0 never shows it.
                If questTaskPos > 0 Then
                    If (Quest(Quest_taskNum).Task(questTaskPos).Amount > 0) Then
                        ' The count normally reads CurrentCount/Amount. For gatherTo tasks, the
                        ' inventory count of the task item is shown instead, capped at Amount:
                        ' holding 7 against an Amount of 5 shows "5/5".
                        currentUiCount = $"{PlayerQuest(realQuest).CurrentCount}/{Quest(Quest_taskNum).Task(questTaskPos).Amount}"
                        If Quest(Quest_taskNum).Task(questTaskPos).order = QuestTaskType.gatherTo Then


                            currentUiCount = CStr(HasItem(Quest(Quest_taskNum).Task(questTaskPos).Item, False))
                            If CDbl(currentUiCount) > npcTemp Then
                                currentUiCount = CStr(npcTemp)
                            End If
                            currentUiCount = $"{currentUiCount}/{npcTemp}"

                        End If
                    Else
                        ' A task without an Amount counts toward a single goal.
                        currentUiCount = $"{PlayerQuest(realQuest).CurrentCount}/1"
                    End If
                    selfData = Nothing
                    DrawQuestBookObjetive(New Vector2(Quest_taskNum, questTaskPos), New Vector2(TWidth, TWidth2), currentUiCount, realQuest, currentUiMsq)
                End If

                DrawFonte($"{GetText(59, Nothing)}{Quest(Quest_taskNum).RequiredLevel}", TempColor, TWidth, TWidth2 + 62, 0, GameWindow, False, 3, 0, 0, 1.0F)
                txt = New String(CType("", Char()))
                ' Tab 0 reads the quest's classes directly by id; the other tabs go through the
                ' PlayerQuest slot. The names are joined as "A, B, ", trimmed to "A, B,", and the
                ' trailing comma is dropped through the ">" marker to give "A, B". An empty result
                ' shows text 505 instead.
                For K = 1 To 6
                    If QuestTabSelected = 0 Then
                        If Quest(realQuest).RequiredClass(K) > 0 Then txt &= $"{GetClassName(Quest(realQuest).RequiredClass(K))}, "
                    Else
                        If Quest(PlayerQuest(realQuest).QuestNum).RequiredClass(K) > 0 Then txt &= $"{GetClassName(Quest(PlayerQuest(realQuest).QuestNum).RequiredClass(K))}, "
                    End If
                Next K
                If Not String.IsNullOrEmpty(txt) Then
                    txt = $"{Trim(txt)}>".Replace(",>", "")
                Else
                    txt = GetText(505, Nothing)
                End If

                DrawFonte(txt, TempColor, TWidth, TWidth2 + 75, 0, GameWindow, False, 3, 0, 0, 1.0F)

                ' The owner row sits 88 pixels above the objective row. It shows a 32 by 38 crop
                ' of the owner NPC's sheet and the NPC's name.
                TWidth2 -= 88
                TWidth -= 2
                If Quest(Quest_taskNum).Owner > 0 Then
                    RenderTexture(Tex_Npc(Npc(Quest(Quest_taskNum).Owner).Int(NpcDataInt.Sheet)), TWidth, TWidth2 + 22, 16, 12, 32, 38, 32, 38, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte(GetNpcName(Quest(Quest_taskNum).Owner), TempColor, TWidth + 42, TWidth2 + 32, 0, GameWindow, False, 3, 0, 0, 1.0F)
                End If

                ' The quest type picks a cell from a strip of 16-pixel icons, and repeatable
                ' quests use cell 13 whatever their type. A type not listed leaves cell 0.
                Select Case Quest(Quest_taskNum).Type
                    Case QuestType.MainQuest
                        Image = 7
                    Case QuestType.SidequestAvailable
                        Image = 6
                    Case QuestType.ADailyQuest
                        Image = 10
                End Select

                If Quest(Quest_taskNum).Repeat Then Image = 13
                RenderTexture(Tex_UI(12).graphic.texture, TWidth + 150, TWidth2 + 2, 16 * Image, 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If

            ' Rows are 18 pixels apart, and only indexes strictly between Scroll and Scroll + 17
            ' are drawn, which is 16 rows. With Scroll 0, row 1 lands at Y + 65.
            X += 10
            If QuestTabSelected = 0 Then
                For i = 1 To UBound(AvailableQuests)
                    If i > UI_QuestBook.Scroll And i < UI_QuestBook.Scroll + 17 Then
                        If i > UBound(AvailableQuests) Then Exit For
                        taskName = GetQuestName(AvailableQuests(i))
                        If QuestSelectedIndex = i Then
                            selectedQuestColor = getColor.Yellow
                        Else
                            selectedQuestColor = dfColor
                        End If
                        DrawFonte(taskName, selectedQuestColor, X + 21, Y + 47 + ((i - UI_QuestBook.Scroll) * 18), 0, GameWindow, False, 1, 0, 0, 1.0F)
                    End If
                Next
            Else
                ' The loop runs to the player's total quest count but reads the filtered list for
                ' the tab, and stops once the index passes that list's end.
                If Player(MyIndex).AmountOfQuests > 0 Then

                    For i = 1 To Player(MyIndex).AmountOfQuests
                        If i > UI_QuestBook.Scroll And i < UI_QuestBook.Scroll + 17 Then
                            selectedQuestColor = dfColor
                            Select Case QuestTabSelected

                                Case 2
                                    If i > UBound(QuestCompleted) Then Exit For
                                    taskName = GetQuestName(PlayerQuest(QuestCompleted(i)).QuestNum)
                                    If QuestSelectedIndex = i Then
                                        selectedQuestColor = getColor.Yellow
                                    Else
                                        selectedQuestColor = getColor.Gray
                                    End If
                                ' In-progress rows use the default colour unless selected;
                                ' completed rows are gray unless selected.
                                Case Else
                                    If i > UBound(QuestInProgress) Then Exit For
                                    taskName = GetQuestName(PlayerQuest(QuestInProgress(i)).QuestNum)
                                    If QuestSelectedIndex = i Then selectedQuestColor = getColor.Yellow
                            End Select
                            DrawFonte(taskName, selectedQuestColor, X + 21, Y + 47 + ((i - UI_QuestBook.Scroll) * 18), 0, GameWindow, False, 1, 0, 0, 1.0F)
                        End If
                    Next i
                End If

            End If
            ' On the in-progress tab, hovering shows the description of the task's item 5 pixels
            ' from the cursor.
            If UI_QuestBook.Hover Then
                If QuestTabSelected = 1 And Quest(Quest_taskNum).Task(questTaskPos).Item > 0 Then DrawItemDescription(Quest(Quest_taskNum).Task(questTaskPos).Item, GlobalX + 5, GlobalY + 5, 0, 0, Nothing)
            End If

        Catch ex As Exception
            ' The quest id and task position are included with any reported error.
            GetExceptionInfo(ex, $"real{Quest_taskNum} actualtask{questTaskPos}", False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a resource's image as a 32 by 32 icon at Pos. Numbers rejected by NotValid against
    ''' 100, an image of 0, and images beyond the loaded resource graphics all draw nothing.
    ''' </summary>
    Public Sub DrawResourceIcon(ResourceNum As Integer, Pos As Vector2)
        ' make sure it exists
        Dim normalX As Integer
        If NotValid(ResourceNum, 100) Then Exit Sub
        With Resource(ResourceNum)
            normalX = .ResourceImage
            If normalX = 0 Then Exit Sub
            If normalX > GraphicFiles(10).Max Then Exit Sub

            ' Animated resources read a fifth of the texture's width, scaled to 32 by 32. Type 3
            ' also gets a coloured square drawn behind it.
            If .NormalAnim Then
                If .ResourceType = 3 Then
                    RenderTexture(Tex_White, Pos.x - 1, Pos.y, 0, 0, 32, 32, 32, 32, ColorRGBA(67, 145, 177, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
                RenderTexture(Tex_Resources(normalX), Pos.x - 1, Pos.y, 0, 0, 32, 32, Tex_Resources(normalX).Size.X / 5, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' For random resources, type 2 takes a 32 by 32 crop. Other types have the whole
            ' texture shrunk to 32 by 32.
            ElseIf .NormalRandom Then
                If .ResourceType = 2 Then
                    RenderTexture(Tex_Resources(normalX), Pos.x, Pos.y, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
                Else
                    RenderTexture(Tex_Resources(normalX), Pos.x, Pos.y, 0, 0, 32, 32, Tex_Resources(normalX).Size.X, Tex_Resources(normalX).Size.Y, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
                End If
            Else
                ' we now know it exists
                RenderTexture(Tex_Resources(normalX), Pos.x, Pos.y, 0, 0, 32, 32, IIf(Tex_Resources(normalX).Size.X = 128, 128, 32), IIf(Tex_Resources(normalX).Size.X = 128, 128, 32), dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Maps resource types 1 to 4 to an action sentence containing the resource name. Any other
    ''' type returns Nothing, so the caller draws no text.
    ''' </summary>
    Public Function GetResourceAction(resType As Byte, resName As String)
        Select Case resType
            Case 4
                Return GetText(294, New String() {resName})
            Case 2
                Return GetText(295, New String() {resName})
            Case 3
                Return GetText(296, New String() {resName})
            Case 1
                Return GetText(299, New String() {resName})
            Case Else
                '((1 = Pesca, 2= Talar, 3= Minar, 4= Colectar)

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Toggles the PlayerQuest slot ListIndex in the tracked list, which holds at most six entries,
    ''' then saves the list. An entry already present is removed, and a missing one is added. When
    ''' the list is full and the entry is missing, it replaces the first entry.
    ''' </summary>
    Public Sub AddQuestToLog(ListIndex As Integer, Optional AutoClose As Boolean = True)
        Try
            If IsNothing(QuestLog) Then
                ' A missing list is handled the same way as an empty one.
                GoTo Si
            ElseIf QuestLog.Count = 0 Then
Si:
                ' A completed quest is refused only when the list starts empty; the other paths do
                ' not check status.
                If PlayerQuest(ListIndex).Status = QuestStatus.Completed Then Exit Sub
                QuestLog = New List(Of Integer)
                QuestLog.Add(ListIndex)
            Else

                ' With six entries, a match is removed. Because the removal exits before the i = 6
                ' test, only a full miss overwrites entry 0.
                If QuestLog.Count = 6 Then
                    For i As Integer = 1 To 6
                        If QuestLog(i - 1) = ListIndex Then
                            If QuestLog.Count - 1 >= 0 Then
                                QuestLog.RemoveAt(i - 1)
                            End If
                            Exit For
                        End If
                        If i = 6 Then QuestLog(0) = ListIndex
                    Next
                Else
                    ' Indexes past the current count are skipped, so the i = 6 test is reached
                    ' only when no entry matched, and the slot is then appended. With AutoClose
                    ' False, a quest already tracked is left in place and nothing is saved.
                    For i As Integer = 1 To 6
                        If Not i > QuestLog.Count Then
                            If QuestLog(i - 1) = ListIndex Then
                                If Not AutoClose Then Exit Sub
                                If QuestLog.Count - 1 >= 0 Then
                                    QuestLog.RemoveAt(i - 1)
                                End If
                                Exit For
                            End If
                        End If
                        If i = 6 Then
                            If QuestLog.Count + 1 <= 6 Then
                                QuestLog.Add(ListIndex)
                            End If
                        End If
                    Next
                End If
            End If

            'guardar en JSOn
            OptionsQuestLog.Player(playerQuestLogTemp).QuestList = Nothing
            ' The saved array has slots 0 to 6. Entries are copied to slots 1 onward, and slot 0
            ' stays 0.
            OptionsQuestLog.Player(playerQuestLogTemp).QuestList = New Integer(6) {}
            For i As Integer = 1 To QuestLog.Count
                If Not i > UBound(OptionsQuestLog.Player(playerQuestLogTemp).QuestList) Then
                    OptionsQuestLog.Player(playerQuestLogTemp).QuestList(i) = QuestLog(i - 1)
                End If
            Next
            saveOptionsQuestLog(False)


        Catch ex As NullReferenceException


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the one-line objective text for a task from Count and the task's Amount. Count is
    ''' ByRef and is rewritten only for gatherTo (inventory count, capped at Amount) and ptyLevel
    ''' (current party level).
    ''' </summary>
    Public Function getQuestObjetive(QuestNum As Integer, TaskNum As Integer, ByRef Count As Integer) As String


        With Quest(QuestNum).Task(TaskNum)
            Select Case .order
                Case QuestTaskType.resource
                    Return $"{Count}/{.Amount} {GetResourceName(.Resource)}"
                Case QuestTaskType.mobHunt
                    Return $"{Count}/{.Amount} {GetNpcName(.npc)}"
                Case QuestTaskType.gather
                    Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                Case QuestTaskType.buy
                    Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                Case QuestTaskType.sell
                    Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                Case QuestTaskType.talk
                    Return GetText(47, New String() {GetNpcName(.npc)})
                Case QuestTaskType.gatherTo
                    ' Holding 3 against an Amount of 5 gives "3/5 name". Holding 6 sets Count to 5
                    ' and returns the talk-to-NPC text instead.
                    Count = HasItem(.Item, False)

                    If Not Count < .Amount Then
                        Count = CInt(.Amount)
                        Return GetText(47, New String() {GetNpcName(.npc)})
                    Else
                        Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                    End If
                Case QuestTaskType.reach

                    Dim concept As String = GetMapName(MapList(.Map).Name(GetClientLanguage()))
                    ' The map name is used when Map is positive. Otherwise the task's translated
                    ' log text is used.
                    Return GetText(57, New String() {IIf(.Map > 0, concept, GetTranslatedText(.TaskLog))})
                Case QuestTaskType.kill
                    Return GetText(250, New String() {$"{Count}/{.Amount}"})
                Case QuestTaskType.walk
                    ' Below the goal, StepTiles / 100 is added to show partial progress. Count 3
                    ' with StepTiles 50 reads "3.5/10"; once Count reaches Amount, it reads
                    ' Amount/Amount.
                    Return GetText(56, New String() {IIf(Count >= .Amount, $"{.Amount}/{.Amount}", $"{Count + (StepTiles / 100)}/{.Amount}")})
                Case QuestTaskType.level
                    ' Level tasks ignore Count and compare the local player's current level with
                    ' Amount.
                    Return $"{GetText(174, Nothing)}{Player(MyIndex).GetLevel()}/{.Amount}"
                Case QuestTaskType.craft
                    Return $"{GetText(220, Nothing)}{Count}/{.Amount} {GetItemName(Crafting(.Recipe).Reward, 0)}"
                Case QuestTaskType.spell
                    Return $"{Count}/{.Amount} {GetSpellName(.SpellUse)}"
                Case QuestTaskType.ptyQuest
                    Return $"{Count}/{.Amount} {GetTranslatedText(.TaskLog)}"
                Case QuestTaskType.digging
                    If .Item > 0 Then
                        Return GetText(53, New String() {$"{Count}/{.Amount} {GetItemName(.Item, 0)}"})
                    Else
                        Return GetText(53, New String() {$"{Count}/{.Amount}"})
                    End If

                Case QuestTaskType.ptyLevel
                    Count = Party.Level
                    Return $"Reach Party level {Count}/{.Amount}"

                Case QuestTaskType.mobCard
                    Return GetText(249, New String() {Card(Npc(.npc).cardId).Name})
                Case QuestTaskType.use
                    Return GetText(248, New String() {$"{Count}/{.Amount} {GetItemName(.Item, 0)}"})
                Case QuestTaskType.condition
                    Return GetTranslatedText(.TaskLog)
                Case QuestTaskType.fishing
                    Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                Case QuestTaskType.mobCatch
                    Return $"{Count}/{.Amount} {GetNpcName(.npc)}"
                Case QuestTaskType.investigate
                    Dim WrittenTask As String = GetTranslatedText(.TaskLog)
                    ' An investigate task with no log text falls back to the NPC's name.
                    If String.IsNullOrEmpty(WrittenTask) Then WrittenTask = GetNpcName(.npc)
                    Return $"{GetText(357, Nothing)} {WrittenTask}"
                Case QuestTaskType.forge
                    Return $"Forge {Count}/{.Amount} {GetItemName(.Item, 0)}"
                Case QuestTaskType.mannequin
                    Return $"{Count}/{.Amount} {GetItemName(.Item, 0)}"
                ' Unknown task types return the same default text that DrawQuestBookObjetive uses.
                Case Else
                    Return GetText(74, Nothing)

            End Select
        End With

    End Function
End Module

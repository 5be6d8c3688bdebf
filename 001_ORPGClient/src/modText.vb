' Draws the client's on-screen text with SFML. This covers player and NPC name plates with their
' level, quest and badge icons, a debug overlay for staff, floating action messages, and three
' timed message queues (task messages, log messages and right-side notifications). Text is
' measured in one of two ways: by summing a per-character width table (FontData indexed through
' GetAlphabeth), or from the local bounds of SFML text. Wrapping works by inserting line breaks at
' measured overflow points. Each queue follows one pattern: Create* shifts the entries down a slot
' and fills slot 1 with a GetTickCount timestamp, Draw* renders one slot and calls Clear* once its
' time and fade run out, and Clear* resets that slot and decrements the queue's high index. Small
' helpers convert "x;y" strings to Vector2, format minutes and parse dates.
Imports SFML.Graphics

Module modText

    ''' <summary>
    ''' Within this module it is only read, by the FOCUS line of the DrawGameInfo debug overlay.
    ''' </summary>
    Public focusGame As Boolean

    ''' <summary>
    ''' Draws one string at Pos using GameFont(fontNum) at fontSize. When JumpWidth is positive, the
    ''' text is first wrapped to that pixel width by WrapSFMLText. FontStyle 0 to 3 picks regular,
    ''' bold, italic or a regular face with a 0.9-pixel black outline. Any exception is swallowed
    ''' and sets TryReloadFont, so a failing font leaves the text undrawn instead of breaking the
    ''' caller.
    ''' </summary>
    Public Sub DrawText(ByVal fontNum As Byte, ByVal Text As String, ByVal Pos As Vector2, ByVal Color As SFML.Graphics.Color,
                        ByVal Target As SFML.Graphics.RenderWindow, Optional ByVal FontStyle As Long = 0,
                        Optional ByVal JumpWidth As Integer = 0, Optional ByVal fontSize As Byte = 13)

        Try
            ' A lone carriage return counts as empty. VB string equality treats Nothing as "", so
            ' this test does not throw on a null Text even though Or evaluates both sides.
            If String.IsNullOrEmpty(Text) Or Text = vbCr Then Exit Sub
            ' Wrapping happens before the font check and passes 0 as the jump count, so
            ' WrapSFMLText always starts measuring from the first line.
            If JumpWidth > 0 Then Text = WrapSFMLText(Text, JumpWidth, 0, fontSize)

            'Stop if no font selected
            If IsNothing(GameFont) Then Exit Sub

            Using Line As New SFML.Graphics.Text(Text, GameFont(fontNum), fontSize)
                Line.FillColor = Color
                Line.Position = New SFML.System.Vector2f(Pos.x, Pos.y)

                ' Values outside 0 to 3 match no case, so the text keeps SFML's default style and
                ' gets no outline.
                Select Case FontStyle
                    Case 0 'Normal
                        Line.Style = SFML.Graphics.Text.Styles.Regular
                    Case 1 'Bold
                        Line.Style = SFML.Graphics.Text.Styles.Bold
                    Case 2 'Italic
                        Line.Style = SFML.Graphics.Text.Styles.Italic
                    Case 3 'Outline
                        Line.Style = SFML.Graphics.Text.Styles.Regular
                        Line.OutlineThickness = 0.9F
                        Line.OutlineColor = ColorRGBA(0, 0, 0, 255)
                End Select

                GameWindow.Draw(Line)
                Line.Dispose()
            End Using
        Catch ex As Exception
            ' Any failure in building or drawing the text only raises the reload flag; the string
            ' is not drawn and nothing reaches the caller.
            TryReloadFont = True
        End Try

    End Sub


    ''' <summary>
    ''' Returns the screen position where text should start so that it sits centred over the player.
    ''' The horizontal centre is the tile's screen x plus the walk offset plus 16, and half of the
    ''' GetFontWidth width is subtracted from it. For example, tile x 100, offset 0 and text width
    ''' 40 give 100+0+16-20 = 96.
    ''' </summary>
    Public Function alignTextByCharacter(ByVal playerIndex As UShort, text As String) As Vector2
        Dim res As New Vector2(0, 0)
        With Player(playerIndex)

            Try
                ' With no position or offset there is nothing to align to, so the function returns
                ' Nothing before any arithmetic.
                If IsNothing(.Pos) OrElse IsNothing(.GetOffset) Then
                    Return Nothing
                End If

                res.x = ConvertMapX(.Pos.x * PIC_X) + .GetOffset.x + 16 - GetFontWidth(text) / 2
                ' Sprite 0, or a number above GraphicFiles(2).Max, has no texture to measure, so
                ' the label goes a fixed 16 pixels above the tile. Otherwise it rises by a quarter
                ' of the body texture height and comes back down 16. For example, a body 128
                ' pixels tall gives -32+16 = -16.
                If .GetSprite = 0 OrElse .GetSprite > GraphicFiles(2).Max Then
                    res.y = ConvertMapY(.Pos.y * PIC_Y) + Player(playerIndex).GetOffset.y - 16
                Else
                    'There is sprite male and female
                    'Temporal patch for aligning the player name
                    res.y = ConvertMapY(.Pos.y * PIC_Y) + .GetOffset.y - (Tex_Player(.GetSprite).body.Size.Y / 4) + 16
                End If
            Catch ex As NullReferenceException
                'Null ref exception drawing name (probably pos or offset is nothing)
            End Try

            ' If a NullReferenceException hit partway through, res still holds whatever was
            ' assigned before it, and starts as (0,0).
            Return res

        End With

    End Function


    ''' <summary>
    ''' Draws the name plate for one player. In demo mode it shows the level, then the class name,
    ''' then a respawn countdown. Otherwise it shows the username with a second line above it
    ''' (developer tag, mentor tag or level). Finally it draws the target marker if this player is
    ''' targeted. Every exception is swallowed, so one bad player entry skips only that plate.
    ''' </summary>
    Public Sub DrawPlayerName(playerIndex As UShort)

        Try
            If Not IsPlaying(playerIndex) Then Exit Sub

            Dim pName = Player(playerIndex).GetName
            ' The localised level prefix is joined straight onto the level number, with no
            ' separator.
            Dim pLvl = String.Format("{0}{1}", GetText(Lang.Lvl), Player(playerIndex).GetLevel)

            Dim align As Vector2
            Dim color As New SFML.Graphics.Color


            ' Only these access levels pick a colour; any other level keeps the Color constructed
            ' above.
            Select Case GetPlayerAccess(playerIndex)
                Case AccessLevel.Player
                    color = dfColor
                Case AccessLevel.Admin, AccessLevel.Guide
                    color = getColor.SkyBlue
            End Select

            If ServerOption.Demo Then

                'The name is only the player level...
                align = alignTextByCharacter(playerIndex, pLvl)
                ' The level line sits 12 pixels above the class line. The local player is drawn in
                ' yellow and everyone else in dfColor.
                DrawFonte(pLvl, IIf(MyIndex = playerIndex, getColor.Yellow, dfColor), align.x, align.y - 12)

                'The name is his class...
                align = alignTextByCharacter(playerIndex, GetClassName(Player(playerIndex).GetClass))
                DrawFonte(GetClassName(Player(playerIndex).GetClass), IIf(MyIndex = playerIndex, getColor.Yellow, dfColor), align.x, align.y)

                ' TimeToRespawn is shown only over the local player and TimeToRespawn2 only over
                ' other players. Both are drawn at size 11, shifted 2 pixels left and 32 up from
                ' the name position.
                If TimeToRespawn > 0 And playerIndex = MyIndex Then
                    align = alignTextByCharacter(playerIndex, TimeToRespawn.ToString)
                    DrawFonte(TimeToRespawn, IIf(MyIndex = playerIndex, getColor.Yellow, dfColor), align.x - 2, align.y - 32, , , , 11)
                ElseIf TimeToRespawn2 > 0 And playerIndex <> MyIndex Then
                    align = alignTextByCharacter(playerIndex, TimeToRespawn2.ToString)
                    DrawFonte(TimeToRespawn2.ToString, getColor.Yellow, align.x - 2, align.y - 32, , , , 11)
                End If

            Else
                'The name is normal, just the username
                align = alignTextByCharacter(playerIndex, pName)
                DrawFonte(pName, color, align.x, align.y)

                ' The developer tag takes precedence over the mentor tag. A player with neither
                ' tag gets the level line instead, 12 pixels above the name.
                If Player(playerIndex).IsDeveloper Then
                    align = alignTextByCharacter(playerIndex, GetText(Lang.Developer))
                    DrawFonte(GetText(Lang.Developer), color, align.x - 1, align.y - 12)
                ElseIf Player(playerIndex).IsMentor Then
                    align = alignTextByCharacter(playerIndex, GetText(Lang.Mentor))
                    DrawFonte(GetText(Lang.Mentor), ColorRGBA(235, 52, 198, 255), align.x, align.y - 12) '(Mentor)
                Else
                    align = alignTextByCharacter(playerIndex, pLvl)
                    DrawFonte(pLvl, color, align.x, align.y - 12)
                End If

            End If

            'Draw target?
            If MyTarget > 0 AndAlso MyTargetType = TargetType.Player Then
                ' The marker position is worked out again from graphics.offset rather than the
                ' GetOffset used for the name. It is anchored 80 pixels above the tile and then
                ' moved 3 pixels left and 1 up.
                If MyTarget = playerIndex Then

                    With Player(MyTarget)
                        align.x = ConvertMapX(.Pos.x * PIC_X) + .graphics.offset.x
                        align.y = ConvertMapY(.Pos.y * PIC_Y) + .graphics.offset.y - 80
                    End With

                    DrawTarget(align.x - 3, align.y - 1)
                End If

            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Returns the display name of an NPC with its first "(...)" section removed. In Spanish the
    ''' name is also translated. InStr is 1-based, so leftPos-1 is the 0-based start. For example,
    ''' "Slime(2)" gives leftPos 6 and rightPos 8, Remove(5, 3) runs, and the result is "Slime".
    ''' </summary>
    Public Function GetNpcName(npcId As UShort) As String

        Dim res As String, name As String = Trim(Npc(npcId).name)
        Dim leftPos As Integer = InStr(name, "(")
        Dim rightPos As Integer = InStr(name, ")")

        If leftPos > 0 And rightPos > 0 Then name = name.Remove(leftPos - 1, rightPos - leftPos + 1)

        ' Only Spanish is translated; every other language gets the stripped name unchanged.
        Select Case GetClientLanguage()

            Case MyLanguage.lang_spanish

                res = name

                'Monsters
                If name = "Firefly" Then
                    res = "Luciernaga"
                End If

                If name = "Cherry Beetle" Then
                    res = "Escarabajo Guinda"
                End If
                ' These substring replacements work on res anywhere in the name. The exact-name
                ' checks below compare the untranslated name and overwrite res, so they win. For
                ' example, "Ghost Triko" first becomes "Fantasma Triko", then the exact match sets
                ' "Triko Fantasma".
                res = res.Replace("Ghost", "Fantasma")
                res = res.Replace("Specter", "Espectro")
                res = res.Replace("Reptilian", "Reptiliano")

                res = res.Replace("Boris the Mole", "Boris el Topo")
                res = res.Replace("Boris the Gumbo", "Boris el Gumbo")
                res = res.Replace("Impostor Gumy", "Gumy Impostor")
                res = res.Replace("The Lost Gumy", "El Gumy Perdido")

                '-- Specific names

                If name = "King Balloon" Then
                    res = "Rey Globo"
                End If
                If name = "Murok's Soul" Then
                    res = "Alma de Murok"
                End If
                If name = "King's Soul" Then
                    res = "Alma del Rey"
                End If
                If name = "Geiko's Soul" Then
                    res = "Alma de Geiko"
                End If
                If name = "Kamum's Soul" Then
                    res = "Alma de Kamum"
                End If
                If name = "Merkar's Soul" Then
                    res = "Alma de Merkar"
                End If
                If name = "Draku's Soul" Then
                    res = "Alma de Draku"
                End If
                If name = "Defeated" Then
                    res = "Derrotado"
                End If
                '--
                If name = "Villager" Then
                    res = "Aldeano"
                End If
                If name = "Hawk Guard" Then
                    res = "Halcón Guardia"
                End If
                If name = "Pumpkino" Then
                    res = "Calabazo"
                End If
                '--

                If name = "Fake Triko" Then
                    res = "Triko Falso"
                End If
                If name = "Imposter King" Then
                    res = "Rey Impostor"
                End If
                If name = "Ghost Triko" Then
                    res = "Triko Fantasma"
                End If
                If name = "Guard" Then
                    res = "Guardia"
                End If

                If name = "Blufan Spirit" Then
                    res = "Espíritu Blufan"
                End If

                Return res

            Case Else
                Return name

        End Select


    End Function


    ''' <summary>
    ''' Returns where an NPC's name should be drawn. It is centred horizontally through AlignCenter
    ''' on the tile centre (screen x + XOffset + 16) with font 1. It is placed vertically according
    ''' to the NPC's texture, and finally the per-NPC offset from Npc(npcId).offset is added. It
    ''' returns (0,0) when the map NPC has no position or a null reference occurs.
    ''' </summary>
    Public Function GetNpcNamePos(npcIndex As Byte, npcName As String) As Vector2
        Dim align As Vector2

        Try
            Dim npcId As UShort = MapNpc(npcIndex).Num
            ' int(1) of the NPC record is the texture number used to index Tex_Npc below.
            Dim graph As Integer = Npc(npcId).int(1)

            align = New Vector2(0, 0)

            With MapNpc(npcIndex)

                'Pos missing?
                If IsNothing(.Pos) Then Return align

                align.x = AlignCenter(npcName, ConvertMapX(.Pos.x * PIC_X) + .XOffset + 16, 1)

                ' Texture 0, or one above GraphicFiles(4).Max, cannot be measured, so the name
                ' goes a fixed 16 pixels above the tile.
                If graph = 0 Or graph > GraphicFiles(4).Max Then
                    align.y = ConvertMapY(.Pos.y * PIC_Y) + .YOffset - 16
                Else

                    ' The exact string "Animated" in AttackSay raises the name by the full texture
                    ' height; any other value uses a quarter of it. For a texture 96 pixels tall,
                    ' "Animated" gives -96+24 = -72 and any other value gives -24+16 = -8.
                    Select Case Npc(npcId).AttackSay
                        Case "Animated"
                            align.y = ConvertMapY(.Pos.y * PIC_Y) + .YOffset - Tex_Npc(Npc(npcId).int(1)).Size.Y + 24
                        Case Else
                            align.y = ConvertMapY(.Pos.y * PIC_Y) + .YOffset - (Tex_Npc(Npc(npcId).int(1)).Size.Y / 4) + 16
                    End Select

                End If
                ' The per-NPC offset is applied last, so it moves the name in every branch, the
                ' fallback included.
                align.x += Npc(npcId).offset.x
                align.y += Npc(npcId).offset.y

                Return align

            End With

        Catch ex As NullReferenceException
            'Probably it deleted when loop
            Return New Vector2(0, 0)
        End Try

    End Function

    ''' <summary>
    ''' Draws everything over one map NPC. In order: the level and name (skipped in demo mode), a
    ''' quest icon, a role or category badge, and then either the target marker or a tracking
    ''' animation. Null references are ignored silently; other exceptions go to GetExceptionInfo.
    ''' </summary>
    Public Sub DrawNpcName(npcIndex As UShort)

        Dim align As Vector2 = New Vector2(0, 0)
        Dim x As Integer
        Dim questCompleted As Boolean
        ' Six flags, one for each QuestList slot 0 to 5, mark which quests the local player is
        ' eligible for. They feed the fallback choice below.
        Dim updatedQuestList(5) As Boolean

        Try

            'The npc number
            Dim npcId As Integer = MapNpc(npcIndex).Num

            ' The NPC number is checked by NotValid against 500 before it is used to index Npc.
            If NotValid(npcId, 500) Then Exit Sub

            'If is a quest npc, check the variable
            If Npc(npcId).RequireVar > 0 Then
                ' A quest-gated NPC is drawn only while the required player variable equals
                ' bool(7). For example, RequireVar 12 hides the NPC unless PlayerVars(12) matches
                ' that flag.
                If PlayerVars(Npc(npcId).RequireVar) <> (Npc(npcId).bool(7)) Then Exit Sub
            End If


            Dim texteColor As SFML.Graphics.Color
            Dim npcName As String
            Select Case Npc(npcId).behaviour
                ' Totems and followers get yellow text; every other behaviour uses dfColor.
                Case NpcRec.NpcBehaviour.totem, NpcRec.NpcBehaviour.follower
                    texteColor = getColor.Yellow
                Case Else
                    texteColor = dfColor
            End Select

            ' In debug mode, a developer sees the NPC number prefixed as "#id name".
            If Options.Debug And Player(MyIndex).IsDeveloper Then
                npcName = String.Format("#{0} {1}", npcId, GetNpcName(npcId))
            Else
                npcName = GetNpcName(npcId)
            End If

            ' The position is computed from the final string, so a debug "#id" prefix is included
            ' in the centring.
            align = GetNpcNamePos(npcIndex, npcName)

            If Not ServerOption.Demo Then
                Dim levelString = GetText(Lang.LvlNum, {CStr(Npc(npcId).int(4))})
                ' By De Morgan this condition reads: behaviour is friendly or aggressive, or
                ' bool(23) is set. The level line is drawn only in those cases, and only when
                ' int(4) is positive.
                If Not (Npc(npcId).behaviour <> NpcRec.NpcBehaviour.friendly AndAlso Npc(npcId).behaviour <> NpcRec.NpcBehaviour.aggressive) OrElse Npc(npcId).bool(23) Then
                    'The lvl...
                    If Npc(npcId).int(4) > 0 Then
                        ' The level is centred over the name: half the name width is added and
                        ' half the size-8 level width is subtracted. For example, name width 60
                        ' and level width 20 give align.x + 30 - 10, drawn 14 pixels above the
                        ' name.
                        DrawFonte(levelString, texteColor, (align.x + (GetFontWidth(npcName) / 2) - (GetFontWidth(levelString, 8) / 2)), (align.y - 14), , , , 8)
                    End If
                End If


                DrawFonte(npcName, texteColor, align.x, align.y)
            End If

            ' x is the NPC's left screen edge, used to place the quest icon and badge. It stays 0
            ' if the NPC has no position.
            Try
                With MapNpc(npcIndex)
                    If Not IsNothing(.Pos) Then x = ConvertMapX(.Pos.x * PIC_X) + .XOffset
                End With
            Catch ex As NullReferenceException
            End Try

            ' y3 holds the QuestList slot whose icon will be shown, or -1 when none has been
            ' chosen.
            Dim y3 As Integer = -1

            'Check the quest list
            If Npc(npcId).QuestList(0) > 0 And Player(MyIndex).GetMap <> 147 Then

                ' count tallies eligible quests. Slots are scanned from 0 and the loop stops at
                ' the first empty slot, so quests listed after a zero entry are ignored.
                Dim count = 0
                For c = 0 To 5

                    If Npc(npcId).QuestList(c) > 0 Then

                        Dim questIndex = Npc(npcId).QuestList(c)
                        Dim playerQuestSlot = GetPlayerQuestNum(MyIndex, questIndex)

                        Dim hasTheLevel As Boolean = False

                        ' A quest is eligible when its required level is at most the player's
                        ' level. If RequiredClass(1) is set, one of RequiredClass(1 to
                        ' Max_Classes) must also match CompareClass; when RequiredClass(1) is 0,
                        ' any class qualifies.
                        If Quest(questIndex).RequiredLevel <= Player(MyIndex).GetLevel Then
                            If Quest(questIndex).RequiredClass(1) > 0 Then
                                For z = 1 To Max_Classes
                                    If CompareClass(MyIndex, Quest(questIndex).RequiredClass(z)) Then
                                        hasTheLevel = True
                                        Exit For
                                    End If
                                Next
                            Else
                                hasTheLevel = True
                            End If
                        End If

                        If hasTheLevel Then

                            ' The status comes from the player's own quest slot for this quest,
                            ' found through GetPlayerQuestNum.
                            Dim slotStatus As Integer = PlayerQuest(playerQuestSlot).Status

                            count += 1

                            ' Marking the slot eligible lets the fallback below pick it when no
                            ' slot is selected for a better reason.
                            updatedQuestList(c) = True

                            ' An available or unlocked quest selects this slot, but the loop
                            ' carries on, so a later available slot or a finished task can replace
                            ' it.
                            If slotStatus = QuestStatus.Available Or slotStatus = QuestStatus.Unlocked Then
                                y3 = c
                            End If

                            With PlayerQuest(playerQuestSlot)

                                'Is repeatable
                                If slotStatus = QuestStatus.Completed And Quest(.QuestNum).Repeat Then y3 = c

                                ' A task whose goal is met sets questCompleted and leaves the loop
                                ' at once, so it takes priority over every other slot. Level tasks
                                ' need the player's level to reach Amount. Item tasks need any
                                ' count. Story tasks never complete here. All other tasks need
                                ' CurrentCount to reach Amount, or any count when Amount is 0. For
                                ' example, Amount 5 with CurrentCount 5 completes.
                                Select Case Quest(.QuestNum).Task(.ActualTask).order
                                    Case QuestTaskType.LevelgreaterX 'Level
                                        If Player(MyIndex).GetLevel >= Quest(.QuestNum).Task(.ActualTask).Amount Then
                                            questCompleted = True
                                            y3 = c
                                            Exit For
                                        End If
                                    Case QuestTaskType.IsItem 'Legendary quests
                                        If .CurrentCount > 0 Then

                                            questCompleted = True
                                            y3 = c
                                            Exit For
                                        End If

                                    ' Story-reading tasks never mark the quest completed here;
                                    ' they only get an icon through the status branches below.
                                    Case QuestTaskType.ReadStory
                                    Case Else
                                        'Track the number
                                        If Quest(.QuestNum).Task(.ActualTask).Amount > 0 Then
                                            If .CurrentCount >= Quest(.QuestNum).Task(.ActualTask).Amount Then
                                                questCompleted = True
                                                y3 = c
                                                Exit For
                                            End If
                                        Else
                                            If .CurrentCount > 0 Then
                                                questCompleted = True
                                                y3 = c
                                                Exit For
                                            End If

                                        End If

                                End Select

                            End With


                        End If

                    Else
                        Exit For
                    End If
                Next

                'If npc is quest 1, and have AvailableQuest = 0
                If count > 0 And y3 < 0 Then

                    ' Eligible quests exist but none is available or finished, for example all are
                    ' started and in progress, so the first eligible slot is used.
                    For b As Integer = 0 To 5
                        If updatedQuestList(b) = True Then
                            y3 = b
                            Exit For
                        End If
                    Next

                End If

                ' The chosen icon number n is passed as 32*(n-1) into Tex_Misc(36); for example,
                ' icon 3 gives 64. Icon 0 means nothing is drawn.
                If y3 <> -1 Then

                    Dim playerQuestSlot = GetPlayerQuestNum(MyIndex, Npc(npcId).QuestList(y3))
                    Dim taskIndex As Integer = PlayerQuest(playerQuestSlot).ActualTask
                    Dim newStatus = PlayerQuest(playerQuestSlot).Status

                    Dim icon As UShort

                    ' Icons for a quest that is ready to turn in: Main 2, Repetitive 4, Unique 8,
                    ' Legendary 10. A non-main quest on a story task uses 1. Any repeatable
                    ' non-legendary quest uses 6, which overrides the story icon.
                    If questCompleted Then

                        With Quest(Npc(npcId).QuestList(y3))

                            Select Case .Type
                                Case QuestType.Main
                                    icon = 2
                                Case QuestType.Repetitive
                                    icon = 4
                                Case QuestType.Unique
                                    icon = 8
                                Case QuestType.Legendary
                                    icon = 10
                            End Select

                            If Not .Type = QuestType.Main Then
                                Select Case .Task(taskIndex).order
                                    Case QuestTaskType.ReadStory
                                        icon = 1
                                End Select
                            End If

                            If .Repeat Then

                                Select Case .Type
                                    Case QuestType.Legendary
                                    Case Else
                                        icon = 6
                                End Select

                            End If

                        End With

                    Else

                        Dim questNum As UShort

                        ' Icons for a quest that is not ready, chosen by status. Available or
                        ' unlocked quests get 3, 5, 9 or 11 by type, or 7 when repeatable and not
                        ' legendary. Started quests are handled only past task 0. Completed quests
                        ' show only when repeatable.
                        Select Case newStatus
                            Case QuestStatus.Available, QuestStatus.Unlocked

                                questNum = Npc(npcId).QuestList(y3)

                                Select Case Quest(questNum).Type
                                    Case QuestType.Main
                                        icon = 3
                                    Case QuestType.Repetitive
                                        icon = 5
                                    Case QuestType.Unique
                                        icon = 9
                                    Case QuestType.Legendary
                                        icon = 11
                                End Select

                                If Quest(questNum).Repeat Then
                                    If Not Quest(questNum).Type = QuestType.Legendary Then
                                        icon = 7
                                    End If

                                End If

                            Case QuestStatus.Started

                                With PlayerQuest(playerQuestSlot)

                                    If .ActualTask > 0 Then

                                        questNum = 0

                                        ' The turn-in icon shows only when the current task names
                                        ' this NPC. A legendary quest matches no case here, so it
                                        ' keeps icon 0 unless it is repeatable. A task for another
                                        ' NPC shows icon 1.
                                        If Quest(.QuestNum).Task(.ActualTask).npc = npcId Then

                                            Select Case Quest(Npc(npcId).QuestList(y3)).Type
                                                Case QuestType.Main
                                                    icon = 2
                                                Case QuestType.Repetitive
                                                    icon = 4
                                                Case QuestType.Unique
                                                    icon = 8
                                            End Select

                                            If Quest(Npc(npcId).QuestList(y3)).Repeat Then
                                                'Se hace mediante icono y no texto
                                                icon = 6
                                            End If

                                        Else
                                            icon = 1
                                        End If

                                    End If

                                End With

                            Case QuestStatus.Completed

                                If Quest(Npc(npcId).QuestList(y3)).Repeat Then
                                    ' A repeatable completed quest offers again: legendary gets 11
                                    ' and the others get 7.
                                    icon = IIf(Quest(Npc(npcId).QuestList(y3)).Type = QuestType.Legendary, 11, 7)
                                Else
                                    If icon > 0 Then icon = 0
                                End If

                        End Select

                    End If

                    ' questIcon is stored on the map NPC so that the totem tracking animation
                    ' below can be raised above the icon. The icon is drawn 35 pixels above the
                    ' name.
                    If icon > 0 Then
                        MapNpc(npcIndex).questIcon = icon
                        RenderTexture(Tex_Misc(36), x, align.y - 35, 32 * (icon - 1), 0, 32, 32, 32, 32)
                    End If

                End If

            End If

            'Show special texture map
            If Player(MyIndex).GetMap <> 147 Then

                ' Badges are skipped entirely on map 147. On map 12, map NPC slot 1 shows a badge
                ' whose offset is 64 or 32, depending on TravelActive.
                If Player(MyIndex).GetMap = 12 _
                    AndAlso npcIndex = 1 Then
                    'Show travel texture
                    RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, IIf(TravelActive, 64, 32), 0, 32, 32, 32, 32)
                Else

                    ' The first flag set wins, in the order 14, 15, 16, 17, 19, 22, 23. Their
                    ' offsets are 0, 96, 128, 160, 192, 224 and 256 into Tex_UI(150). NPCs with
                    ' none of these flags fall back to a category badge.
                    If Npc(npcId).bool(14) Then 'Event
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 0, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(15) Then 'Mentor
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 96, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(16) Then 'Developer
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 128, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(17) Then 'Travel
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 160, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(19) Then 'Guide
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 192, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(22) Then 'Boss
                        RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, 224, 0, 32, 32, 32, 32)
                    ElseIf Npc(npcId).bool(23) Then 'Defeated
                        ' The defeated badge is placed 4 pixels further left and 4 lower than the
                        ' other badges.
                        RenderTexture(Tex_UI(150).graphic.texture, x + 12, align.y + 14, 256, 0, 32, 32, 32, 32)

                    Else

                        'Category ...
                        If Npc(npcId).category > 0 Then
                            ' Category n uses offset (n-1)*32; for example, category 4 gives 96.
                            ' Category 0 draws no badge.
                            RenderTexture(Tex_UI(150).graphic.texture, x + 16, align.y + 10, (Npc(npcId).category - 1) * 32, 0, 32, 32, 32, 32)
                        End If

                    End If
                End If
            End If

            ' simple target hack
            If MyTarget = npcIndex And MyTargetType = 2 Then
                ' Target type 2 is the NPC target, as in the debug overlay. The marker is drawn
                ' only while the NPC is on screen, 20 pixels above its name. An NPC that is
                ' targeted never shows the tracking animation.
                With MapNpc(npcIndex)
                    If Not IsNothing(.Pos) Then
                        If isInScreen(New Vector2(.Pos.x, .Pos.y)) Then
                            DrawTarget(ConvertMapX(.Pos.x * PIC_X) + .XOffset - 3, align.y - 16 - 4)
                        End If
                    End If
                End With
            Else

                'Track with icons.
                If TrackNpc = npcId Then

                    ' Totems use animation 3 below player level 3 and 4 otherwise. The animation
                    ' is raised 48 pixels when a quest icon was stored and 16 otherwise. Other
                    ' tracked NPCs use 2 below level 3, except when TrackNpc is 32, and 4
                    ' otherwise.
                    If Npc(npcId).behaviour = NpcRec.NpcBehaviour.totem Then
                        DrawMapAnimation(IIf(Player(MyIndex).GetLevel < 3, 3, 4), 0, New Vector2(x - 16, align.y - 32 - IIf(MapNpc(npcIndex).questIcon > 0, 48, 16)), 15)
                    Else
                        DrawMapAnimation(IIf(Player(MyIndex).GetLevel < 3 And TrackNpc <> 32, 2, 4), 0, New Vector2(x - 16, (align.y - 32) - 16), 15)
                    End If
                End If


            End If

        Catch ex As NullReferenceException
        Catch ex As Exception
            ' The NullReferenceException handler above comes first, so only other exception types
            ' are reported here.
            GetExceptionInfo(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Draws the debug overlay. Nothing is drawn while the map is changing. In debug mode, outside
    ''' demo and with the UI visible, a server line and an FPS/ping line are drawn. Admins and
    ''' guides in debug mode also get a list of open UI windows and 19 diagnostic lines, stacked
    ''' below the class-specific window whose height is h.
    ''' </summary>
    Public Sub DrawGameInfo()

        Dim Top As Integer, Middle As Integer

        Dim Text As String
        Dim theColor As SFML.Graphics.Color

        ' A ping of -1 is shown as "SYNC".
        Dim pingText As String = IIf(Ping > -1, Ping, "SYNC")
        Dim h As Integer = GUIWindow(getClassHabUI(Player(MyIndex).GetClass)).Height

        Text = ""
        theColor = New SFML.Graphics.Color

        If MapChanging.Active Then Exit Sub

        If Options.Debug And Not ServerOption.Demo And ToggleUI Then
            DrawFonte("SERVER: North America", dfColor, 6, 0)
            Text = String.Format("FPS: {0} l PING: {1}", GameFPS, pingText)
            DrawFonte(Text, dfColor, 6, 0 + 10)

        End If
        Select Case GetPlayerAccess(MyIndex)
            Case AccessLevel.Admin, AccessLevel.Guide

                If Options.Debug Then

                    If UIList IsNot Nothing Then
                        ' One line per open window, 10 pixels apart, starting 25 pixels below h.
                        For a As Long = 0 To GUIWindowIndex - 1
                            DrawText(1, String.Format("{0} {1}", UIList(a), GUIWindow(UIList(a)).Name), New Vector2(3, h + 25 + (a * 10)), dfColor, GameWindow)
                        Next
                    End If

                    Try

                        For l = 1 To 19

                            Top = h + 90 + (l * 15)
                            theColor = dfColor

                            Select Case l
                                Case 1
                                    Text = String.Format("MAP: {0} {1}", Map.ID, Map.Name)
                                Case 2
                                    Text = String.Format("TILE: {0}/{1} SOUND: {2}", Map.tileA, Map.tileB, MapSoundCount)
                                Case 3
                                    Text = String.Format("POS: {0} {1} X{2}({3}) Y{4}({5})", CanMoveNow, Player(MyIndex).Moving, GetPlayerX(MyIndex), Player(MyIndex).graphics.offset.x, GetPlayerY(MyIndex), Player(MyIndex).graphics.offset.y)
                                    ' The position line alone is drawn in red; theColor is reset
                                    ' to dfColor at the start of every line.
                                    theColor = getColor.Red
                                Case 4
                                    Text = String.Format("CUR: X{0}({1}) Y{2}({3})", CurX, GlobalX, CurY, GlobalY)
                                Case 5
                                    Text = String.Format("UI: {0} {1} | {2}", CurGUI, GUIWindow(CurGUI).Name, GUIWindow(ClickOnGUI).Name)
                                Case 6
                                    If Map.MapCondition > 0 Then
                                        Text = String.Format("EVENT: {0}", Condition(Map.MapCondition).Name)
                                    Else
                                        Text = "EVENT: NO"
                                    End If
                                Case 7
                                    Text = String.Format("MOVEMENT:{0} ANIM:{1}({2})", elapsedTime / 1000, Player(MyIndex).SpellBuffer.SpellAnim, SpellBufferTimer / 1000)
                                Case 8
                                    Text = String.Format("PLAYER: {0}/{1}", MyIndex, MyIndex)
                                Case 9
                                    If MyTarget > 0 Then
                                        Try
                                            Select Case MyTargetType
                                                Case 2 'npcs
                                                    ' Only NPC targets are described; any other target
                                                    ' type shows "TARGET: NO".
                                                    If MapNpc(MyTarget).Num > 0 Then
                                                        Text = String.Format("TARGET: {0} {1} X{2} Y{3}", MyTarget, Npc(MapNpc(MyTarget).Num).name, MapNpc(MyTarget).Pos.x, MapNpc(MyTarget).Pos.y)
                                                    End If
                                                Case Else
                                                    Text = "TARGET: NO"
                                            End Select
                                        Catch ex As NullReferenceException
                                        End Try
                                    Else
                                        Text = "TARGET: NO"
                                    End If
                                Case 10
                                    Text = String.Format("PACKET: {0}", GameLastPacket)
                                Case 11
                                    Text = String.Format("{0}:{1} st.{2} st.{3} st.{4}", strKeys, strSpell, time1, time2, time3)
                                Case 12
                                    Text = String.Format("DRILL: {0} {1},{2},{3},{4}.", drillDepth, MapTopo(Map.Drill.A).Name, MapTopo(Map.Drill.B).Name, MapTopo(Map.Drill.C).Name, MapTopo(Map.Drill.D).Name)

                                Case 13
                                    Text = String.Format("FOCUS: {0} - {1}", focusGame, Spell(97).Int(2))
                                Case 14
                                    Text = String.Format("{0} {1}", frmMainGame.Width, frmMainGame.Height)
                                Case 15
                                    Text = String.Format("SPEED: {0} {1}", TilePerSpeed, elapsedTime)
                                Case 16
                                    Text = String.Format("NONE")
                                Case 17
                                    Text = String.Format("{0} - {1}, Death {2} - {3}", myDesktopSize.Width, myDesktopSize.Height, TimeToRespawn, TimeToRespawn2)
                                Case 18
                                    Text = DrawingGame.ToString()
                                Case 19
                                    If Not IsNothing(MusicPlayer) Then
                                        Text = String.Format("MUSIC: {0}:{1}s", Int(MusicPlayer.PlayPosition / 1000), Int(MusicPlayer.PlayLength / 1000))
                                    Else
                                        Text = "MUSIC: NO"
                                    End If
                            End Select

                            DrawText(1, Text, New Vector2(Middle + 3, Top), theColor, GameWindow)
                        Next
                    Catch ex As NullReferenceException
                    Catch ex As Exception
                        ' A null reference ends the remaining lines silently; any other error is
                        ' shown in a message box.
                        MsgBox(GetExceptionInfo(ex).ToString)
                    End Try

                End If
        End Select


    End Sub


#Region "Map Messages"

    ''' <summary>
    ''' Draws one floating action message in red with font 0, or clears it once expired. Type 0
    ''' stays still for 1.5 seconds. Type 1 drifts 0.6 pixels per call for 1.5 seconds: upward when
    ''' Y is positive, downward otherwise. Type 2 is a screen-centred line shown for 3 seconds.
    ''' Centring assumes about 8 pixels per character: for example, "Miss" gives X + 16 - 2*8 = X.
    ''' </summary>
    Public Sub DrawActionMsg(ByVal Index As Integer)

        Dim X, Y, i As Long

        Dim Time As Long

        Select Case ActionMsg(Index).Type
            Case 0
                Time = 1500
                If ActionMsg(Index).Y > 0 Then
                    X = ActionMsg(Index).X + 16 - (Len(Trim(ActionMsg(Index).Message)) \ 2) * 8
                    Y = ActionMsg(Index).Y - Int(16) - 2
                Else
                    X = ActionMsg(Index).X + 16 - (Len(Trim(ActionMsg(Index).Message)) \ 2) * 8
                    Y = ActionMsg(Index).Y - Int(16) + 18
                End If
            Case 1
                Time = 1500
                If ActionMsg(Index).Y > 0 Then
                    X = ActionMsg(Index).X + 16 - (Len(Trim(ActionMsg(Index).Message)) \ 2) * 8
                    ' Scroll grows by one on every draw, so the drift depends on how often the
                    ' message is drawn, not on elapsed time.
                    Y = ActionMsg(Index).Y - Int(16) - 2 - (ActionMsg(Index).Scroll * 0.6)
                    ActionMsg(Index).Scroll = ActionMsg(Index).Scroll + 1
                Else
                    X = ActionMsg(Index).X + 16 - (Len(Trim(ActionMsg(Index).Message)) \ 2) * 8
                    Y = ActionMsg(Index).Y - Int(16) + 18 + (ActionMsg(Index).Scroll * 0.6)
                    ActionMsg(Index).Scroll = ActionMsg(Index).Scroll + 1
                End If
            Case 2
                Time = 3000
                i = 255
                ' Scanning slots 255 down to 1, each other type-2 message found replaces Index,
                ' and the slot being left is passed to ClearActionMsg. Slot 0 is never scanned.
                Do While i > 0
                    If ActionMsg(CInt(i)).Type = 2 Then
                        If i <> Index Then
                            ClearActionMsg(Index)
                            Index = CInt(i)
                        End If
                    End If
                    i -= 1
                Loop
                ' The centre comes from picscreen's width, so the map conversion below is not
                ' applied to it.
                X = frmMainGame.picscreen.Width \ 2 - (Len(Trim(ActionMsg(Index).Message)) \ 2) * 8
                Y = 425
        End Select
        ' Types 0 and 1 are in map coordinates and are converted to the screen here; type 2
        ' already uses screen coordinates.
        If ActionMsg(Index).Type <> 2 Then
            X = ConvertMapX(CInt(X))
            Y = ConvertMapY(CInt(Y))
        End If
        ' An unknown type leaves Time at 0, so it is cleared as soon as the tick count reaches
        ' Created.
        If GetTickCount() < ActionMsg(Index).Created + Time Then
            DrawText(0, ActionMsg(Index).Message, New Vector2(X, Y), SFML.Graphics.Color.Red, GameWindow)
        Else
            ClearActionMsg(Index)
            Exit Sub
        End If
    End Sub

#End Region

#Region "TEXT EXTENTION"

    ''' <summary>
    ''' Returns the table width of a string: each character is mapped by GetAlphabeth, offset by
    ''' one, looked up in FontData(FontType).Font, and the font's Separation is added. For example,
    ''' three characters of widths 6, 7 and 5 with separation 1 give 21. An empty or null string
    ''' returns 0.
    ''' </summary>
    Public Function GetFontWidth(ByVal myText As String, Optional ByVal FontType As Integer = 1) As Integer

        Dim Character As Integer
        Dim Width As Integer

        If myText = "" Then Exit Function

        For Pos As Integer = 0 To myText.Length - 1
            Character = CInt(GetAlphabeth(myText.Substring(Pos, 1)) + 1)
            Width = (Width + (FontData(FontType).Font(Character) + FontData(FontType).Separation))
        Next

        Return Width

    End Function

    ''' <summary>
    ''' Returns the SFML local-bounds height of the text, rounded to a whole number. It returns 0
    ''' for empty text, a lone carriage return, missing fonts or any exception.
    ''' </summary>
    Public Function GetTextHeight(ByVal Text As String, Optional ByVal fontSize As Byte = 13, Optional ByVal fontType As Byte = 1) As Long

        Try

            If String.IsNullOrEmpty(Text) Or Text = vbCr Then Return 0

            'Stop if no font selected
            If IsNothing(GameFont) Then Return 0

            Dim tempSfml As SFML.Graphics.FloatRect

            Using text2 = New SFML.Graphics.Text(Text, GameFont(fontType), fontSize)
                tempSfml = text2.GetLocalBounds
                If Not IsNothing(tempSfml) Then
                    GetTextHeight = tempSfml.Height
                End If
                text2.Dispose()
            End Using
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the SFML local-bounds width of the text, or 0 for empty input. Any exception is
    ''' swallowed, and the result holds whatever was set before it.
    ''' </summary>
    Public Function GetTextWidth(ByVal Text As String, Optional ByVal fontSize As Byte = 13, Optional ByVal fontType As Byte = 1) As Long

        Dim tempSfml As SFML.Graphics.FloatRect
        Dim text2 As SFML.Graphics.Text

        Dim result As Long

        Try
            If String.IsNullOrEmpty(Text) Or Text = vbCr Then Return 0

            text2 = New SFML.Graphics.Text(Text, GameFont(fontType), fontSize)

            tempSfml = text2.GetLocalBounds()
            If Not IsNothing(tempSfml) Then
                result = tempSfml.Width
            End If
            ' A lone space gets 2 extra pixels, the same adjustment the wrap functions apply.
            If Text = " " Then result = result + 2
            text2.Dispose()
        Catch ex As Exception
        Finally
            If Not IsNothing(text2) Then
                text2.Dispose()
            End If
        End Try
        Return result

    End Function

    ''' <summary>
    ''' A rough width of 14 pixels per character; for example, "abc" gives 42.
    ''' </summary>
    Public Function getGraphicWidth(text As String) As Long
        getGraphicWidth = Len(text)
        getGraphicWidth = getGraphicWidth * 14
    End Function

    ''' <summary>
    ''' Measures with font 1 at the given size and has no exception handling, so a missing font
    ''' reaches the caller.
    ''' </summary>
    Public Function getHeight(ByVal Text As String, ByVal fontSize As Byte) As Long
        Dim text2 = New SFML.Graphics.Text(Text, GameFont(1))
        text2.CharacterSize = fontSize
        getHeight = text2.GetLocalBounds().Height
    End Function

#End Region

#Region "Tasks Specials Params Explains"
    ''' <summary>
    ''' Adds a message to the four-slot task queue, newest in slot 1. Nothing happens when
    ''' ServerOption.Clone is set. The count stops at 4.
    ''' </summary>
    Public Sub CreateTaskMsg(ByVal Message As String, ByVal fontColor As SFML.Graphics.Color)
        Dim i As Integer

        If ServerOption.Clone Then Exit Sub

        If TaskMsgIndex < 4 Then TaskMsgIndex += 1

        ' Copying from slot 3 down to 1 moves each entry before it is overwritten. Slot 4's old
        ' entry is dropped and slot 1 is then refilled.
        For i = 3 To 1 Step -1
            TaskMsg(i + 1) = TaskMsg(i)
        Next i

        With TaskMsg(1)
            .Msg = Message
            .FontColor = fontColor
            .Created = GetTickCount()
        End With
    End Sub

    ''' <summary>
    ''' The slot is reset in place without compacting the queue, so gaps can sit between live
    ''' entries; DrawTaskMsg skips a slot whose Created is 0.
    ''' </summary>
    Public Sub ClearTaskMsg(ByVal Index As Byte)

        TaskMsg(Index) = Nothing
        TaskMsgIndex -= 1

    End Sub

    ''' <summary>
    ''' Draws one task message in the zoomed game view: a background bar with the text centred on
    ''' it, shown for 10 seconds and then cleared. The panel is 300 pixels wide and centred, so X =
    ''' ScreenWidth/(2*zoom) - 150. For example, 1280 at zoom 2 gives 170.
    ''' </summary>
    Public Sub DrawTaskMsg(ByVal Index As Byte)
        Dim Y As Integer
        Dim X As Integer

        Try

            With TaskMsg(Index)
                ' Leaving here happens before the view is switched, so no SetGameView(False) is
                ' needed on this path.
                If .Created = 0 Then Exit Sub
            End With

            SetGameView(True, ScreenZoom)
            X = (ScreenWidth / (2 * ScreenZoom)) - 150
            ' Slots stack 28 pixels apart from y 10. When a server timer is running, the stack
            ' moves 25 pixels lower.
            Y = 10 + (Index * 28)

            If ServerTimer > 0 Then
                Y += 25
            End If

            Dim C As Integer
            Dim duration As Long = 10000

            ' Put an D3DColorRGBA on it
            RenderTexture(Tex_UI(52).graphic.texture, X, Y - 9, 0, 0, 300, 27, 545, 27, ColorRGBA(255, 218, 153, 255))

            With TaskMsg(Index)

                If GetTickCount() < .Created + duration Then

                    C = AlignCenter(.Msg, X + 150, 5)
                    DrawFonte(.Msg, .FontColor, C, Y - 5, , , , 5)

                Else

                    ClearTaskMsg(Index)
                End If

            End With
        Catch ex As Exception
        End Try

        ' Runs after the Try even when an exception was caught, so the zoomed view is always
        ' switched back.
        SetGameView(False, ScreenZoom)

    End Sub


    ''' <summary>
    ''' Adds a message to the eight-slot log queue, newest in slot 1, by the same shift as the task
    ''' queue. It starts fully opaque, and its dY is set from the screen height above the chat
    ''' window, or from the bottom edge in demo mode.
    ''' </summary>
    Public Sub CreateLogMsg(ByVal Message As String, ByVal nColor As SFML.Graphics.Color)
        Dim i As Integer

        If ServerOption.Clone Then Exit Sub

        If LogMsg_HighIndex < 8 Then LogMsg_HighIndex += 1

        For i = 7 To 1 Step -1
            LogMsg(i + 1) = LogMsg(i)
        Next i

        With LogMsg(1)
            .Msg = Message
            .nColor = nColor
            .Created = GetTickCount()
            If ServerOption.Demo Then
                .dY = ScreenHeight - 8
            Else
                .dY = ScreenHeight - (GUIWindow(UIEnum.CHAT).Height + 5)
            End If
            .Transparent = 255
        End With

    End Sub

    ''' <summary>
    ''' Draws one log line above the chat area, with its alpha taken from Transparent. Each higher
    ''' slot sits (chat font size + 1)*Index + 6 pixels further up; for example, font 12 at slot 3
    ''' is 45 pixels up.
    ''' </summary>
    Public Sub DrawLogMsg(ByVal Index As Integer)

        With LogMsg(Index)

            If .Created = 0 Then Exit Sub

            Dim Align As Vector2

            Align = New Vector2(3, getScreenPositionY(UIEnum.CHAT, 0, False) + (GUIWindow(1).Height - 34 - (Max_ChatLines * (ChatTextHeight + 6) + 4)))
            Align.y += -(Index * (GetChatFontSize() + 1) + 6)

            Dim duration As Long = 14000

            Dim gameTime As Long = GetTickCount()

            Dim color As SFML.Graphics.Color

            color = ColorRGBA(.nColor.R, .nColor.G, .nColor.B, .Transparent)

            ' The line stays while it is under 14 seconds old or still visible. After 14 seconds,
            ' alpha drops by 3 per call, so 255 reaches 0 after 85 calls, and then the slot is
            ' cleared.
            If gameTime < .Created + duration _
                Or .Transparent > 0 Then

                ' Hidden in demo mode or when the UI is toggled off, but the fade and clearing
                ' still run.
                If Not ServerOption.Demo And ToggleUI Then
                    DrawText(1, .Msg, Align, color, GameWindow, 3,, GetChatFontSize)
                End If

                If gameTime > .Created + duration Then
                    .Transparent -= 3
                End If

            Else
                ClearLogMsg(Index)
            End If

        End With

    End Sub

    ''' <summary>
    ''' The slot is reset to its default, its Msg is set to an empty string, and the log count is
    ''' decremented.
    ''' </summary>
    Public Sub ClearLogMsg(ByVal Index As Integer)
        LogMsg(Index) = Nothing
        LogMsg(Index).Msg = ""
        LogMsg_HighIndex -= 1
    End Sub

#End Region


#Region "Add Right Log - Executa mensaje alvez no tenga collderdown"


    ''' <summary>
    ''' Adds a notification to the five-slot right-side queue, newest in slot 1, by the same shift.
    ''' Type selects the icon source and Icon its index. Type 0 also plays a sound.
    ''' </summary>
    Public Sub CreateRightLog(ByVal Title As String, ByVal Msg As String, Type As Byte, Icon As Integer)

        Dim i As Integer

        If ServerOption.Clone Then Exit Sub

        If RightLog_HighIndex < 5 Then RightLog_HighIndex += 1

        For i = 4 To 1 Step -1
            RightLog(i + 1) = RightLog(i)
        Next i

        With RightLog(1)
            .Title = Title
            .Type = Type
            .Icon = Icon
            .Timer = GetTickCount()
            .dY = (ScreenHeight - (GUIWindow(2).Height)) - 10
            .Alpha = 255
            .Msg = Msg
        End With

        Select Case RightLog(1).Type
            Case 0
                PlaySound("ui_2.wav")
        End Select

    End Sub

    ''' <summary>
    ''' Draws one notification in the zoomed view: a background bar, a frame, an optional icon, the
    ''' message in yellow and the title in white below it. It shows for 13 seconds, then fades 2
    ''' alpha per call and is cleared once faded.
    ''' </summary>
    Public Sub DrawRightLog(ByVal Index As Integer)

        Try

            SetGameView(True, ScreenZoom)

            Dim sx As Long = getScreenPositionX(2)
            Dim sy As Long = getScreenPositionY(2)

            ' The anchor comes from window 2's screen position. When the hotbar is zoomed, it is
            ' divided by ScreenZoom to match the zoomed view.
            If GUIWindow(UIEnum.HOTBAR).Zoom Then
                sx /= ScreenZoom
                sy /= ScreenZoom
            End If

            Dim alignP As New Vector2

            With RightLog(Index)

                ' Exit Try, not Exit Sub, so SetGameView(False) after the Try still runs.
                If .Timer = 0 Then Exit Try

                If ScreenZoom > 1 Then
                    alignP = New Vector2(sx + 60 * ScreenZoom, sy + 2)
                Else
                    alignP = New Vector2(sx + (250 / 2) * ScreenZoom, sy + 2)
                End If

                ' Each slot is 44 pixels higher than the one before. The stack rises a further 128
                ' pixels while the party window is open, or 26 when in a party with the window
                ' closed.
                alignP.y += -Index * 44

                If GUIWindow(UIEnum.PARTY).Visible Then
                    alignP.y -= 128

                ElseIf Party.Leader > 0 Then
                    alignP.y -= 26
                End If
                Dim duration As Long = 13000

                Dim gameTime As Long = GetTickCount()
                Dim Msg As String = .Msg

                If gameTime < .Timer + duration _
                    Or .Alpha > 0 Then

                    ' Put an D3DColorRGBA on it
                    RenderTexture(Tex_UI(52).graphic.texture, alignP.x - 30, alignP.y + 2, 300, 0, 250, 30, 250, 30, ColorRGBA(255, 218, 153, .Alpha))
                    RenderTexture(Tex_UI(64).graphic.texture, alignP.x - 42, alignP.y - 4, 0, 0, 38, 42, 38, 42, ColorRGBA(255, 255, 255, .Alpha))

                    If .Icon > 0 Then

                        ' Icon sources by type: 0 award, 1 spell, 2/3/4 entries of Tex_Misc(36), 5
                        ' item icon, 6 an achievement strip 30 pixels per icon, 7 a fixed item
                        ' texture, 8 Tex_Misc(Icon+2). Other types draw no icon.
                        Select Case .Type
                            Case 0
                                'Is a quest
                                RenderTexture(Tex_Awards(.Icon), (alignP.x - 39), alignP.y + 1, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 1
                                'Is a spell icon
                                RenderTexture(Tex_SpellIcon(.Icon), (alignP.x - 39), alignP.y + 1, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 2 'Kill
                                RenderTexture(Tex_Misc(36), alignP.x - 40, alignP.y + 2, 1 * 32, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 3 'Legendary
                                RenderTexture(Tex_Misc(36), alignP.x - 40, alignP.y + 2, 2 * 32, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 4 'Repetitive
                                RenderTexture(Tex_Misc(36), alignP.x - 39, alignP.y + 2, 1 * 32, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 5
                                'Equip Item
                                DrawItemIcon(.Icon, New Vector2(alignP.x - 39, alignP.y), ColorRGBA(255, 255, 255, .Alpha))
                            Case 6
                                'Is achievement icon
                                RenderTexture(Tex_Misc(46), alignP.x - 38, alignP.y - 3, (30 * (.Icon - 1)), 0, 30, 41, 30, 41, ColorRGBA(255, 255, 255, .Alpha))

                            Case 7
                                'Batalla campal icon
                                RenderTexture(Tex_Item(264), alignP.x - 40, alignP.y, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 255, .Alpha))
                            Case 8 'Kills
                                RenderTexture(Tex_Misc(.Icon + 2), alignP.x - 38, alignP.y + 3, 0, 0, 15 * 2, 15 * 2, 15, 15, ColorRGBA(255, 255, 255, .Alpha))
                        End Select

                    End If

                    DrawFonte(Msg, ColorRGBA(255, 255, 0, .Alpha), alignP.x + 2, alignP.y + 2)
                    DrawFonte(.Title, ColorRGBA(255, 255, 255, .Alpha), alignP.x + 2, alignP.y + 14)

                    If gameTime > .Timer + duration Then
                        .Alpha -= 2
                    End If

                Else
                    ClearRightLog(Index)
                End If

            End With
        Catch ex As Exception
        End Try

        SetGameView(False, ScreenZoom)

    End Sub

    ''' <summary>
    ''' The slot is reset, its title is cleared, and the count of notifications is decremented.
    ''' </summary>
    Public Sub ClearRightLog(Index As Byte)
        RightLog(Index) = Nothing
        RightLog(Index).Title = ""
        RightLog_HighIndex -= 1
    End Sub


#End Region

#Region "Function to Wrap Text"

#Region "Optional Options"
    'Str = String line
    'Width = width of the container
    'FontType = font used

#End Region

    ''' <summary>
    ''' Word-wraps by table widths, using vbCr as the break and counting breaks in jumpCount. The
    ''' running width is scaled by 0.95. When the scaled width reaches Width: if it also exceeds
    ''' Width+28, the break goes before the word and the running width restarts at that word;
    ''' otherwise the word stays and the break follows it. For example, with Width 100, a total of
    ''' 118 (112.1 scaled) keeps the word, while 138 (131.1 scaled) breaks before it.
    ''' </summary>
    Public Function WrapText(ByVal Str As String, ByVal FontType As Integer, ByVal Width As Integer, Optional ByRef jumpCount As Byte = 0) As String

        Dim CharCount As Integer
        Dim width_Text_searched As Integer

        Dim aReturn As New System.Text.StringBuilder()
        Dim i As Integer
        Dim aSplit As Object
        Dim Spacer As Integer

        ' Existing CRLF breaks are removed so that only breaks added here remain.
        Str = Str.Replace(vbCrLf, "")

        aSplit = Split(Str, " ")

        If FontType > 1 Then
            Spacer = 28
        Else
            Spacer = 28

        End If

        For i = 0 To UBound(aSplit)

            ' Every word after the first is measured with its leading space, so the running width
            ' includes the gaps.
            CharCount = GetFontWidth(String.Format("{0}{1}", IIf(i <> 0, " ", ""), aSplit(i)), FontType)
            width_Text_searched += CharCount

            If width_Text_searched * 0.95 >= Width Then
                If width_Text_searched * 0.95 > Width + Spacer Then
                    aReturn.Append(String.Format("{0}{1} ", vbCr, aSplit(i)))
                    width_Text_searched = CharCount
                    jumpCount += 1
                Else

                    ' The last word never gets a trailing break, which avoids an empty final line.
                    If (i + 1) > UBound(aSplit) Then
                        aReturn.Append(String.Format("{0}", aSplit(i)))
                    Else
                        aReturn.Append(String.Format("{0}{1}", aSplit(i), vbCr))
                        width_Text_searched = 0
                        jumpCount += 1
                    End If

                End If
            Else
                aReturn.Append(String.Format("{0} ", aSplit(i)))
            End If

        Next i

        Return aReturn.ToString

    End Function

    ''' <summary>
    ''' Splits a chat line at its first pixel overflow. The function returns the part up to and
    ''' including the overflowing character, and puts the rest in SecLine. It scans one character at
    ''' a time, measuring with SFML font 1. For example, "hello world" overflowing at index 7
    ''' returns "hello wo" and sets SecLine to "rld".
    ''' </summary>
    Public Function WrapChat(ByVal Str As String, ByVal Width As Integer, ByRef SecLine As String, ByRef GetJumpLines As Byte, Optional fontSize As Byte = 13) As String
        Dim textPart As String
        Dim i As Integer
        Dim countLine(255) As Integer
        Dim line_Width As Integer
        Dim oText As SFML.Graphics.Text
        Dim MyRectangle As SFML.Graphics.FloatRect

        Try
            If IsNothing(Str) Then Return Nothing

            'Clear enter or blank spaces
            Do While InStr(Str, vbCr) > 0
                Str = Str.Replace(vbCr, "")
            Loop

            oText = New SFML.Graphics.Text(Str, GameFont(1), fontSize)

            For i = 0 To Str.Length - 1

                If GetJumpLines = 0 Then
                    textPart = Str.Remove(i + 1, Str.Length - (i + 1))
                Else 'Borra la primera parte que ya esta en el texto.
                    ' After a break, the measured text is the characters after the last recorded
                    ' position up to, but not including, i.
                    textPart = (Str.Remove(0, countLine(GetJumpLines) + 1))
                    textPart = textPart.Remove(i - (countLine(GetJumpLines) + 1), textPart.Length - (i - (countLine(GetJumpLines) + 1)))
                End If

                oText.DisplayedString = textPart
                MyRectangle = oText.GetLocalBounds
                line_Width = MyRectangle.Width

                'Unknow problem with spaces, everytime fix manually.
                If textPart = " " Then
                    line_Width += 2
                End If

                Select Case GetJumpLines
                    Case 0
                        If line_Width > Width Then
                            GetJumpLines += 1
                            countLine(GetJumpLines) = i
                        End If
                    Case Else
                        ' Lines after the first are allowed 3 extra pixels before they break.
                        If line_Width - 3 > Width Then
                            GetJumpLines += 1
                            countLine(GetJumpLines) = i
                        End If
                End Select

            Next

            oText.Dispose()

            If IsNothing(countLine) = False Then
                If GetJumpLines > 0 Then
                    SecLine = Str.Remove(0, (countLine(1) + 1))
                    Str = Str.Remove(countLine(1) + 1, Str.Length - (countLine(1) + 1))
                End If
            End If

            Return Str

        Catch ex As Exception
            GetExceptionInfo(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Inserts CRLF breaks wherever the growing text overflows Width. The measuring scan is the
    ''' same as in WrapChat, but every break position is kept, with countLine grown by ReDim
    ''' Preserve. Exceptions return Nothing.
    ''' </summary>
    Public Function WrapSFMLText(ByVal Str As String, ByVal Width As Integer, Optional ByRef GetJumpLines As Byte = 0, Optional fontSize As Byte = 13) As String
        Dim textPart As String
        Dim i, y As Integer
        Dim inserted As Integer
        Dim countLine(0) As Integer
        Dim line_Width As Integer

        Try
            If IsNothing(Str) Then Return Nothing

            'Clear enter or blank spaces
            Do While InStr(Str, vbCr) > 0
                Str = Str.Replace(vbCr, "")
            Loop

            ' The measuring always uses font 1, whatever font the caller later draws with.
            Dim oText = New SFML.Graphics.Text(Str, GameFont(1), fontSize)
            Dim temp As SFML.Graphics.FloatRect

            For i = 0 To Str.Length - 1

                If GetJumpLines = 0 Then
                    textPart = Str.Remove(i + 1, Str.Length - (i + 1))
                Else 'Borra la primera parte que ya esta en el texto.
                    textPart = (Str.Remove(0, countLine(GetJumpLines) + 1))
                    textPart = textPart.Remove(i - (countLine(GetJumpLines) + 1), textPart.Length - (i - (countLine(GetJumpLines) + 1)))
                End If

                oText.DisplayedString = textPart
                temp = oText.GetLocalBounds
                line_Width = temp.Width

                'Unknow problem with spaces, everytime fix manually.
                If textPart = " " Then
                    line_Width += 2
                End If

                Select Case GetJumpLines
                    Case 0
                        If line_Width > Width Then
                            GetJumpLines += 1 'Adds a new line
                            ReDim Preserve countLine(GetJumpLines) 'Preserve the values added in the array
                            countLine(GetJumpLines) = i 'Add a value, i is the place where the text was cropped
                        End If
                    Case Else 'Wrapping other lines ( > 1 )

                        If line_Width - 3 > Width Then
                            GetJumpLines += 1 'Adds another new line
                            ReDim Preserve countLine(GetJumpLines) 'Presever the values added in  the array
                            countLine(GetJumpLines) = i 'Add a value, i is the place where the text was cropped
                        End If

                End Select

            Next

            oText.Dispose()

            'Ahora cortamos el texto, copiamos todo el string menos lo que coincida
            'con el valor de las lineas (jumpcounts).
            If IsNothing(countLine) = False Then
                'To jumps lines
                For y = 1 To UBound(countLine)

                    ' A recorded position of 0 ends the insertion loop. For example, positions 9
                    ' and 20 insert breaks at 10 and then at 21+2 = 23.
                    If countLine(y) > 0 Then
                        ' The break goes after the character at the recorded position, so the
                        ' character that overflowed stays on the earlier line. Each later position
                        ' is shifted by inserted, which grows by two per break.
                        Str = Str.Insert(countLine(y) + 1 + inserted, vbCrLf)
                        inserted += 2
                    Else
                        Exit For
                    End If

                Next

            End If

            Return Str

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Truncates text to a table width. When the running width reaches width before the last
    ''' character, only the characters before that one are kept and "..." is added. For example,
    ''' with every character 5 wide and width 12, the third character brings the total to 15, so two
    ''' characters plus "..." are returned.
    ''' </summary>
    Public Function CropText(Text As String, fontType As Byte, width As Integer) As String
        'Add 2 or 3 dots if the text its very large.
        Dim Character As Integer
        Dim result As Integer
        Dim finalText As String = ""

        For Pos As Integer = 0 To Text.Length - 1
            Character = CInt(GetAlphabeth(Text.Substring(Pos, 1)) + 1)
            result += FontData(CInt(fontType)).Font(Character) + FontData(CInt(fontType)).Separation

            If result >= width Then
                ' When the limit is reached only at the last character, the text is returned
                ' whole, without dots.
                If Pos = Text.Length - 1 Then
                    Exit For
                End If
                finalText = String.Format("{0}...", Text.Remove(Pos, Text.Length - Pos))

                Exit For
            End If

        Next

        ' If no cut was made, including for empty text, the original text is returned.
        finalText = IIf(String.IsNullOrEmpty(finalText), Text, finalText)

        Return finalText
    End Function

    Public Function StringToUnicode(Text As String) As String

        ' Round-trips the string through UTF-16. A well-formed string comes back unchanged, while
        ' a lone surrogate is replaced by the .NET replacement character.
        Return System.Text.Encoding.Unicode.GetString(System.Text.Encoding.Unicode.GetBytes(Text))

    End Function

#End Region

    ''' <summary>
    ''' Parses "a/b/c" as day/month/year. If that is out of range, it retries as month/day/year.
    ''' Fewer than three parts return Nothing, which is the default Date. Non-numeric parts, or a
    ''' retry that is also out of range, throw to the caller.
    ''' </summary>
    Public Function ConvertStrToDate(Text As String) As Date

        Try
            If String.IsNullOrEmpty(Text) Then Return Nothing

            Dim aReturn() As String = Text.Split("/")
            Dim result As Date

            If Text = "" Then
                result = New Date
            Else

                Try
                    result = New DateTime(aReturn(2), aReturn(1), aReturn(0))
                Catch ex As ArgumentOutOfRangeException
                    'its like usa format
                    result = New DateTime(aReturn(2), aReturn(0), aReturn(1))
                End Try

            End If

            Return result

        Catch ex As IndexOutOfRangeException
        End Try

        Return Nothing

    End Function


    Public Sub ShowTip()

        'Show random text to help. 

        Dim tip As Lang

        ' Picks one of four tip texts with rand(1, 4) and posts it in yellow through AddText.
        Select Case rand(1, 4)
            Case 1
                tip = Lang.tip_botsnotallowed
            Case 2
                tip = Lang.tip_joindiscord
            Case 3
                tip = Lang.tip_visitwebsite
            Case 4
                tip = Lang.tip_steamreview
        End Select

        AddText(GetText(tip), getColor.Yellow)

    End Sub

    ''' <summary>
    ''' Formats a number of seconds as m:ss. For example, 125 gives Int(125/60) = 2 with 5 seconds
    ''' left, shown as "2:05". Int rounds down, so -5 gives "-1:55".
    ''' </summary>
    Public Function formatMinutes(Time As Integer) As String

        Dim Seconds As String

        'Secons
        If Time - Int(Time / 60) * 60 < 10 Then
            Seconds = String.Format("0{0}", Int(Time - Int(Time / 60) * 60))
        Else
            Seconds = Int(Time - Int(Time / 60) * 60).ToString
        End If

        formatMinutes = String.Format("{0}:{1}", Int(Time / 60), Seconds)

        Return formatMinutes

    End Function

#Region "Convert numbers"

    ''' <summary>
    ''' Parses "x;y" into a Vector2. A bare number becomes "n;0", and empty text becomes "0;0". For
    ''' example, "30;10" finds ";" at 3, so x = 30 and y = 10. Parse errors return (0,0), and text
    ''' with no ";" shows a message box and also returns (0,0).
    ''' </summary>
    Public Function StringToVectorXY(myString As String) As Vector2
        Dim returnValues As New Vector2(0, 0)

        If IsNumeric(myString) Then
            myString &= ";0"
        End If

        If myString = "" Then myString = "0;0"

        'Hay que comprobarlo y si es 0;0 (?):30;10 agregar un 0
        Dim charCount As Integer = myString.Length

        Dim separedPos As Integer = InStr(myString, ";")
        Dim doPart As Integer
        Dim userPart As Integer

        If separedPos > 0 Then

            Try

                ' A leading ";" gets a 0 in front, and the separator position and length move with
                ' it. So ";5" becomes "0;5" and parses as (0,5).
                If separedPos = 1 Then
                    myString = "0" & myString
                    separedPos += 1
                    charCount += 1
                End If

                doPart = Int(myString.Remove((separedPos) - 1, (myString.Length - separedPos) + 1))

                ' charCount also counts any leading 0 added above, so "30;" (three characters,
                ' with an x of two digits) is recognised as missing y.
                If Len(doPart.ToString) + 1 = charCount Then
                    myString &= "0"
                End If

                ' Everything after the separator is read as y; an appended "0" makes it 0 when the
                ' y part was missing.
                userPart = Int(myString.Remove(0, separedPos))

                returnValues = New Vector2(doPart, userPart)

            Catch ex As Exception
                'Returns (0,0), default.
                returnValues = New Vector2(0, 0)
            End Try

        Else
            MsgBox("Fatal error while converting str to vectorxy")
        End If

        Return returnValues

    End Function

    ''' <summary>
    ''' Writes the same "x;y" form that StringToVectorXY reads; Nothing is written as "0;0".
    ''' </summary>
    Public Function VectorXYToString(vector As Vector2) As String

        If IsNothing(vector) Then vector = New Vector2(0, 0)
        Return String.Format("{0};{1}", vector.x, vector.y)

    End Function

#End Region

End Module

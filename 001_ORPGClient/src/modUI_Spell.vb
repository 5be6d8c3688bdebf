' Draws the 42-slot spell grid, the hover tooltip for a spell and single spell icons, and turns
' mouse input on the grid into dragging and casting. DrawUI_Spells and IsPlayerSpell lay slots out
' the same way: six columns on a 36-pixel pitch, offset 39 and 40 from the window corner. Because
' of that, hit testing lines up with what is drawn. DragSpell is shared state: Input_Spell sets it
' on a left mouse-down and clears it on mouse-up. While it is non-zero, the dragged slot is left
' blank in the grid and neither tooltip routine draws anything. A double-click resolves the slot
' through IsPlayerSpell and hands its spell to UseSpell, which dispatches by spell type.
Imports SFML.Graphics
Imports SFML.Window

Module modUI_Spell

    ''' <summary>
    ''' Slot number (1 to 42) being dragged, or 0 when nothing is dragged; set only by a left
    ''' mouse-down in Input_Spell and reset to 0 on mouse-up.
    ''' </summary>
    Public DragSpell As UShort

    ''' <summary>
    ''' Draws the window background at the full Size, then the title, then every one of the 42
    ''' slots. A slot holding a spell id in 1..255 draws that spell's icon. Among the first 12
    ''' slots, an empty one may draw a class-specific dimmed placeholder with a text label. The
    ''' dragged slot draws nothing.
    ''' </summary>
    Public Sub DrawUI_Spells(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        RenderTexture(
        Tex_UI(GUIWindow(UIEnum.SPELLS).pic).graphic.texture,
        X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)

        'Content
        DrawUITitle(UIEnum.SPELLS, New Vector2(X, Y))

        ' Slots fill row by row, six per row. For i = 8, (8 - 1) \ 6 = 1 picks the second row and
        ' (8 - 1) Mod 6 = 1 the second column, so sX = X + 36 + 39 = X + 75 and sY = Y + 36 + 40 =
        ' Y + 76.
        For i = 1 To 42

            Dim spellNum As Integer = PlayerSpells(i).Spell
            Dim Atype As Integer
            Dim sY As Integer = Y + ((32 + (4)) * (((i - 1) \ 6))) + 40
            Dim sX As Integer = X + ((32 + (4)) * (((i - 1) Mod 6))) + 39

            Dim numText As String = ""

            ' The dragged slot jumps straight to SkipDrawing, so its grid cell stays empty for as
            ' long as DragSpell points at it.
            If DragSpell = i Then
                GoTo SkipDrawing
            ElseIf spellNum > 0 And spellNum <= 255 Then

                With Spell(spellNum)

                    ' Atype is the resolved icon index; it must lie within
                    ' 1..GraphicFiles(12).Max, the same upper bound DrawSpellIcon checks, or no
                    ' icon is drawn.
                    Atype = GetSpellIcon(.Icon)

                    If Atype > 0 And Atype <= GraphicFiles(12).Max Then
                        ' While the slot's cooldown timer runs, the icon comes from
                        ' SpellCD(i).Icon instead of the spell's own Icon and is tinted fully red.
                        ' The spell's Bool(1) flag decides whether DrawSpellIcon adds its overlay
                        ' badge.
                        If SpellCD(i).CDTimer > 0 Then
                            DrawSpellIcon(GetSpellIcon(SpellCD(i).Icon), New Vector2(sX, sY), ColorRGBA(255, 0, 0, 255), .Bool(1))
                        Else
                            DrawSpellIcon(Atype, New Vector2(sX, sY), dfColor, .Bool(1))
                        End If
                    End If

                End With

            Else

                ' Placeholders exist only for empty slots 1 to 12, and only slots 2 to 9 have one
                ' for the four listed classes. Any other class or slot leaves Atype at 0, so
                ' nothing is drawn.
                If i <= 12 Then
                    Atype = 0
                    Select Case Player(MyIndex).GetClass
                        Case ClassEnum.Mage
                            Select Case i
                                Case 2
                                    Atype = 46
                                    numText = "2"
                                Case 3
                                    Atype = 35
                                    numText = "5"
                                Case 4
                                    Atype = 93
                                    numText = "15"
                                Case 5
                                    Atype = 54
                                    numText = "20"
                                Case 6
                                    Atype = 39
                                    numText = "30"
                                Case 7
                                    Atype = 88
                                    numText = "40"
                                Case 8
                                    Atype = 133
                                    numText = "50"
                                Case 9
                                    Atype = 84
                                    numText = "??"
                            End Select
                        Case ClassEnum.Warrior
                            Select Case i
                                Case 2
                                    Atype = 13
                                    numText = "2"
                                Case 3
                                    Atype = 9
                                    numText = "5"
                                Case 4
                                    Atype = 28
                                    numText = "15"
                                Case 5
                                    Atype = 55
                                    numText = "20"
                                Case 6
                                    Atype = 77
                                    numText = "30"
                                Case 7
                                    Atype = 89
                                    numText = "40"
                                Case 8
                                    Atype = 134
                                    numText = "50"
                                Case 9
                                    Atype = 84
                                    numText = "??"
                            End Select
                        Case ClassEnum.Archer
                            Select Case i
                                Case 2
                                    Atype = 17
                                    numText = "2"
                                Case 3
                                    Atype = 18
                                    numText = "5"
                                Case 4
                                    Atype = 12
                                    numText = "15"
                                Case 5
                                    Atype = 53
                                    numText = "20"
                                Case 6
                                    Atype = 27
                                    numText = "30"
                                Case 7
                                    Atype = 87
                                    numText = "40"
                                Case 8
                                    Atype = 132
                                    numText = "50"
                                Case 9
                                    Atype = 84
                                    numText = "??"
                            End Select
                        Case ClassEnum.Thief
                            Select Case i
                                Case 2
                                    Atype = 25
                                    numText = "2"
                                Case 3
                                    Atype = 22
                                    numText = "5"
                                Case 4
                                    Atype = 92
                                    numText = "15"
                                Case 5
                                    Atype = 52
                                    numText = "20"
                                Case 6
                                    Atype = 76
                                    numText = "30"
                                Case 7
                                    Atype = 86
                                    numText = "40"
                                Case 8
                                    Atype = 135
                                    numText = "50"
                                Case 9
                                    Atype = 84
                                    numText = "??"
                            End Select
                    End Select
                    ' The label is centred on sX + 19 at sY + 7, then the icon is drawn over it
                    ' with a red tint at alpha 90 of 255, so the label shows through the faint
                    ' icon.
                    If Atype > 0 Then
                        DrawFonte(numText, dfColor, AlignCenter(numText, sX + 19, 1), sY + 7, 0, GameWindow, False, 5, 0, 0, 1)
                        RenderTexture(Tex_SpellIcon(GetSpellIcon(Atype)), sX, sY, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 90), GameWindow)
                    End If

                End If

            End If
' Jump target for the dragged slot; control simply moves on to the next slot.
SkipDrawing:

        Next


    End Sub

    ''' <summary>
    ''' Builds the tooltip for spellId at X, Y as stacked panels. First comes a fixed header with
    ''' name, level requirement, icon, type, target and cooldown. Then, when showSpellBonus is True,
    ''' an optional stats panel and an optional conditions panel follow. The translated description
    ''' goes last. Y is advanced after each panel so the next one starts directly below it.
    ''' </summary>
    Public Sub DrawSpellDesc(ByVal spellId As UShort, ByVal X As Long, ByVal Y As Long, Optional ByVal spellSlot As Long = 0, Optional showSpellBonus As Boolean = True)
        ' Desc2Text/Desc2Value hold the stats rows and ConditionArr the condition rows, all filled
        ' from index 1 upward with index 0 left empty.
        Dim Desc() As String, Desc2Text(8) As String, Desc2Value(8) As String, ConditionArr(8) As String
        ' No tooltip is drawn while a spell is being dragged, matching the blank cell in the grid.
        If DragSpell > 0 Then Exit Sub
        ' spellId is checked with NotValid against 255 before any Spell(spellId) lookup below.
        If NotValid(spellId, 255) Then Exit Sub

        ' Panel width follows the texture's own width. The header band is a fixed 97 pixels high,
        ' and each bonus panel uses 65 rows of a second texture.
        Dim singleTexWidth As Long = Tex_UI(146).graphic.texture.Size.X
        Dim singleTexHeight As Long = 97
        Const earlyHeaderHeight As Long = 65
        Dim sReq As Integer = Spell(spellId).LevelReq
        Dim dmg As Long = Spell(spellId).Vital
        Dim shr As String = ""
        Dim endTradeBase As Integer
        Dim conditionIndex As Integer
        Dim equipedWeapon As Integer = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
        ' Name and level text turn yellow when the spell's Bool(1) flag is set, the same flag that
        ' makes DrawSpellIcon add its badge.
        Dim lFontColor As Color = IIf(Spell(spellId).Bool(1), getColor.Yellow, dfColor)
        Dim rangeValue As Byte

        ' When NotAdmin() is False and debug is on, the numeric spell id is printed 15 pixels
        ' above the tooltip.
        If Not NotAdmin() And Options.Debug Then DrawText(1, spellId.ToString(), New Vector2(X, Y - 15), dfColor, GameWindow, FontRenderer.NormalText, 0, 13)

        ' The header is read from the texture band that starts singleTexHeight rows down, at full
        ' width and 97 rows high.
        RenderTexture(
             Tex_UI(146).graphic.texture,
             X, Y, 0, singleTexHeight, singleTexWidth, singleTexHeight, singleTexWidth, singleTexHeight, dfColor, GameWindow)

        Dim label As String = GetSpellName(spellId)
        DrawFonte(label, lFontColor, X + 8, Y + 3)

        ' Text 503 is formatted with LevelReq and right-aligned to X + 187; a spell with LevelReq
        ' 0 shows no level line.
        label = GetText(503, Spell(spellId).LevelReq)
        If Spell(spellId).LevelReq > 0 Then DrawText(1, label, New Vector2(FontRightAlign(label, X + 187, 11), Y + 4), lFontColor, GameWindow, FontRenderer.NormalText, 0, 11)

        If Spell(spellId).Icon > 0 Then
            ' The header icon is drawn with sizeMultiplier 2, which also scales the badge's offset
            ' and size.
            DrawSpellIcon(GetSpellIcon(Spell(spellId).Icon), New Vector2(X + 7, Y + 26), dfColor, Spell(spellId).Bool(1), 2)

        End If

        ' Desc is reused as a one-element buffer for each header line. A spell type not listed in
        ' this Select leaves Desc(0) unset.
        ReDim Preserve Desc(0)
        Select Case Spell(spellId).Type
            Case SpellType.DamageHP, SpellType.Attack, SpellType.Earthquake
                Desc(0) = GetText(318)
            Case SpellType.Shield
                Desc(0) = GetText(319)
            Case SpellType.DamageMP
                Desc(0) = GetText(320)
            Case SpellType.HealHP
                Desc(0) = GetText(321)
            Case SpellType.HealMP
                Desc(0) = GetText(322)
            Case SpellType.Projectil 'Tiro
                Desc(0) = GetText(323)
            Case SpellType.Topo
                Desc(0) = GetText(324)
            Case SpellType.Buff
                Desc(0) = GetText(325)
            Case SpellType.Passive
                Desc(0) = "Passive"
            Case SpellType.Warp
                Desc(0) = GetText(327)
            Case SpellType.Activation
                Desc(0) = "Activation"
            Case SpellType.Trap
                Desc(0) = GetText(670)
            Case SpellType.Mount
                Desc(0) = GetText(668)
            Case SpellType.Magnet
                Desc(0) = GetText(669)
            Case SpellType.Combo
                Desc(0) = "Combo"
            Case SpellType.Linear
                ' Only this label picks its language from Options.Lang directly: "ES" gives the
                ' Spanish word, and any other value gives the English one.
                Desc(0) = IIf(Options.Lang = "ES", "Lineal", "Linear")
        End Select

        DrawText(1, $"{GetText(338).ToUpper()}", New Vector2(X + 74, Y + 22), dfColor, GameWindow, FontRenderer.QuadBezier, 0, 9)
        DrawFonte(Desc(0), dfColor, X + 82, Y + 30)

        ' Second header line, the target kind. This block also sets rangeValue, which the bonus
        ' loop shows as a RANGE row only when it is non-zero.
        ReDim Desc(0)
        Select Case Spell(spellId).Type
            Case SpellType.Warp, SpellType.Passive, SpellType.Mount
                Desc(0) = GetText(674)
            Case SpellType.Topo 'IsExcavation
                Desc(0) = GetText(672)
            Case SpellType.Projectil 'Tiro
                Desc(0) = GetText(673)
                ' Projectile spells take their range from the projectile that Int(0) refers to,
                ' not from the spell itself.
                rangeValue = Projectil(Spell(spellId).Int(0)).Range
            Case SpellType.Buff
                'Party
                If Spell(spellId).AoE > 0 Then
                    Desc(0) = "Party"
                    rangeValue = Spell(spellId).AoE
                Else
                    Desc(0) = "Self"
                End If
            Case Else
                ' With an AoE and MaxMob above 1 the label reads like "AoE(3)" for MaxMob 3, and
                ' the AoE is the range. With an AoE but a single target, the label is text 673,
                ' and the AoE is shown as range only when Bool(2) is False. Without an AoE but
                ' with a Range, the label is "Req-Target" with that range. Otherwise the label is
                ' text 673 with no range.
                If Spell(spellId).AoE > 0 Then

                    If Spell(spellId).MaxMob > 1 Then
                        Desc(0) = $"AoE({Spell(spellId).MaxMob})"
                        rangeValue = Spell(spellId).AoE
                    Else
                        Desc(0) = GetText(673)
                        If Spell(spellId).Bool(2) = False Then
                            rangeValue = Spell(spellId).AoE
                        End If
                    End If
                Else
                    If Spell(spellId).Range > 0 Then
                        Desc(0) = "Req-Target"
                        rangeValue = Spell(spellId).Range
                    Else
                        Desc(0) = GetText(673)
                    End If
                End If
        End Select


        DrawText(1, $"{GetText(500).ToString().ToUpper()}:", New Vector2(X + 74, Y + 44), dfColor, GameWindow, FontRenderer.QuadBezier, 0, 9)
        DrawFonte(Desc(0), dfColor, X + 82, Y + 53)

        DrawText(1, $"{GetText(501).ToString().ToUpper()}:", New Vector2(X + 75, Y + 68), dfColor, GameWindow, FontRenderer.QuadBezier, 0, 9)

        ' A positive CDTime shows, for example, "3" followed by text 143, with "s" passed in when
        ' the time is above 1. For types 5 and 21 without a CDTime, the equipped weapon's Speed is
        ' scaled by 0.001, so Speed 1500 shows 1.5, and "s" is left out only when the result is
        ' exactly 1. Any other case prints an empty line.
        If Spell(spellId).CDTime > 0 Then
            Desc(0) = $"{Spell(spellId).CDTime} {GetText(143, CStr(IIf(Spell(spellId).CDTime > 1, "s", "")))}"
        ElseIf Spell(spellId).Type = 5 Or Spell(spellId).Type = 21 Then
            Desc(0) = $"{Item(equipedWeapon).Speed * 0.001} {GetText(143, CStr(IIf(Not (Item(equipedWeapon).Speed * 0.001 = 1), "s", "")))}"
        Else
            Desc(0) = ""
        End If
        DrawFonte(Desc(0), dfColor, X + 82, Y + 77)

        'Early Design code
        Y += singleTexHeight - 1
        ' Y already sits one pixel above the header's bottom edge (97 - 1), so the next panel
        ' overlaps the header by a pixel.
        If showSpellBonus Then
            ' Each pass fills at most one row. Pass 1 gives the main value by type, 2 the HP cost,
            ' 3 the MP cost, 4 the duration, 5 the cast time, 6 poison, 7 the Int(11)/Int(12)
            ' bonus and 9 the range. Since each pass adds at most one row, endTradeBase stays
            ' within the eight usable entries of Desc2Text.
            For i = 1 To 9
                With Spell(spellId)
                    Select Case i
                        Case 1
                            Select Case Spell(spellId).Type
                                Case SpellType.HealMP
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "MP HEAL: "
                                    ' MP heal is the GetPlayerMagic value plus half of (level +
                                    ' LevelReq) times Vital. With magic 40, level 10, LevelReq 5
                                    ' and Vital 4: 40 + 15 * 4 * 0.5 = 70.
                                    Desc2Value(endTradeBase) = Math.Round(GetPlayerMagic(MyIndex, 0) + ((Player(MyIndex).GetLevel + sReq) * dmg) * 0.5)

                                Case SpellType.Attack
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "DAMAGE: "

                                    ' For archers, damage starts from the projectile of the
                                    ' selected arrow item. It is doubled for every spell except id
                                    ' 9, then passed through GetPlayerDamage. A level bonus of
                                    ' level / 2.5 times 2 (spell 9) or 3 (any other spell) is
                                    ' added; level 10 on another spell adds 12.
                                    If CompareClass(MyIndex, ClassEnum.Archer) Then
                                        Dim archerDmg As Integer = Projectil(Item(PlayerClasses.Hunter.Arrow(Selected).Num).ProjecTil).Damage
                                        If Not spellId = 9 Then archerDmg *= 2
                                        archerDmg = CInt(GetPlayerDamage(MyIndex, 0, archerDmg))
                                        Dim plvl = CInt(Math.Abs(Player(MyIndex).GetLevel / 2.5 * IIf(spellId = 9, 2, 3)))
                                        Desc2Value(endTradeBase) = (archerDmg + plvl).ToString()
                                    ElseIf CompareClass(MyIndex, ClassEnum.Warrior) Then
                                        ' Warriors show GetPlayerBasicDamage as it is; other
                                        ' classes show GetPlayerDamage rounded.
                                        Desc2Value(endTradeBase) = GetPlayerBasicDamage(MyIndex)
                                    Else
                                        Desc2Value(endTradeBase) = Math.Round(CDec(GetPlayerDamage(MyIndex, 0))).ToString()
                                    End If

                                Case SpellType.Projectil 'Tiro
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "DAMAGE: "
                                    ' Projectile damage is the Int(0) projectile's damage through
                                    ' GetPlayerDamage, plus LevelReq times Vital; LevelReq 5 and
                                    ' Vital 3 add 15.
                                    Dim rangeDmg As Integer = CInt(GetPlayerDamage(MyIndex, 0, Projectil(Spell(spellId).Int(0)).Damage))
                                    Dim plvl As Integer = CInt(Spell(spellId).LevelReq * Spell(spellId).Vital)
                                    Desc2Value(endTradeBase) = (rangeDmg + plvl).ToString()

                                Case SpellType.Passive
                                    endTradeBase += 1
                                    ' Only passive spell 15 gets a row, and it reads spell 6's
                                    ' Vital and Stat rather than its own. With Vital 10 and a stat
                                    ' of 40 it shows 10 + Sqrt(100) = 20. Every other passive
                                    ' undoes its increment, so no empty row is left.
                                    Select Case spellId
                                        Case 15

                                            Desc2Text(endTradeBase) = "VITAL: "
                                            Desc2Value(endTradeBase) = Math.Round((Spell(6).Vital + Math.Sqrt(GetPlayerStat(MyIndex, Spell(6).Stat) * 2.5)))
                                        Case Else
                                            endTradeBase -= 1
                                    End Select
                                Case SpellType.Topo
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "DRILL: "
                                    ' Drill spells always show the fixed value 10.
                                    Desc2Value(endTradeBase) = "10"
                                Case SpellType.Buff
                                    endTradeBase += 1
                                    ' Buff rows print Vital as it is, with a percent sign for
                                    ' evasion and critical buffs. Other buff types give back the
                                    ' row they reserved.
                                    Select Case .BuffType
                                        Case BuffTypeEnum.Defense
                                            Desc2Text(endTradeBase) = "DEFENSE: "
                                            Desc2Value(endTradeBase) = (Spell(spellId).Vital).ToString()
                                        Case BuffTypeEnum.MANA
                                            Desc2Text(endTradeBase) = "MAGIC DEFENSE: "
                                            Desc2Value(endTradeBase) = (Spell(spellId).Vital).ToString()
                                        Case BuffTypeEnum.Evasion
                                            Desc2Text(endTradeBase) = "DODGE: "
                                            Desc2Value(endTradeBase) = $"{Spell(spellId).Vital}%"
                                        Case BuffTypeEnum.Critico
                                            Desc2Text(endTradeBase) = "CRITICAL: "
                                            Desc2Value(endTradeBase) = $"{Spell(spellId).Vital}%"
                                        Case Else
                                            endTradeBase -= 1
                                    End Select
                                ' These types add no main row.
                                Case SpellType.Warp, SpellType.Activation, SpellType.Magnet, SpellType.Trap
                                Case SpellType.Summon
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "SUMMON: "
                                    ' For summons, Vital (held in dmg) is used as an Npc index,
                                    ' and the row shows that NPC's name.
                                    Desc2Value(endTradeBase) = Npc(dmg).name
                                Case SpellType.Shield
                                    endTradeBase += 1
                                    Desc2Text(endTradeBase) = "BASE HP: "
                                    Desc2Value(endTradeBase) = dmg.ToString()
                                Case Else
                                    'Default damage
                                    If .Vital > 0 Then
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "DAMAGE: "

                                        Dim playerLevel As Integer = Player(MyIndex).GetLevel
                                        Dim requiredLevel As Integer = .LevelReq
                                        Dim baseDmg As Integer
                                        ' The level term is the lower of the player level and
                                        ' LevelReq + 10, except that ClassBasic spells always use
                                        ' the player level; baseDmg is that level / 2.5 * Vital.
                                        ' Level 30, LevelReq 5, Vital 4 give 15 / 2.5 * 4 = 24,
                                        ' then (24 + 1) * 1.25 = 31.25, which rounds to 31.
                                        If (requiredLevel + 10) > playerLevel Or .ClassBasic Then 'modifica para skill que ignora req de level
                                            baseDmg = CInt(playerLevel / 2.5 * .Vital)
                                        Else
                                            baseDmg = CInt((requiredLevel + 10) / 2.5 * .Vital)
                                        End If
                                        ' Strength spells add GetPlayerDamage to the scaled base,
                                        ' Intelligence spells add GetPlayerMagic, and all others
                                        ' show the scaled base alone.
                                        Select Case .Stat
                                            Case StatCap.Strength
                                                dmg = Math.Round(GetPlayerDamage(MyIndex, 0) + Math.Round((baseDmg + 1) * 1.25))
                                            Case StatCap.Intelligence
                                                dmg = Math.Round(GetPlayerMagic(MyIndex, 0) + Math.Round((baseDmg + 1) * 1.25))
                                            Case Else
                                                dmg = Math.Round((baseDmg + 1) * 1.25)
                                        End Select

                                        Desc2Value(endTradeBase) = dmg.ToString()
                                    End If
                            End Select
                        Case 2
                            If .HPCost > 0 Then
                                endTradeBase += 1
                                Desc2Text(endTradeBase) = "HP COST: "
                                ' HP cost grows with level: HPCost + level * 1.25, so HPCost 20 at
                                ' level 8 shows 30.
                                Desc2Value(endTradeBase) = Math.Round(Spell(spellId).HPCost + Player(MyIndex).GetLevel * 1.25)
                            End If
                        Case 3
                            If .MPCost > 0 Then
                                endTradeBase += 1
                                Desc2Text(endTradeBase) = "MP COST: "
                                Desc2Value(endTradeBase) = GetSpellMPCost(MyIndex, spellId)
                            End If
                        Case 4
                            ' Duration is hidden for DamageHP spells even when one is set.
                            If Spell(spellId).Type <> SpellType.DamageHP And .Duration > 0 Then
                                endTradeBase += 1
                                Desc2Text(endTradeBase) = "DURATION: "
                                Desc2Value(endTradeBase) = $"{Spell(spellId).Duration} sec"
                            End If
                        Case 5
                            If .CastTime > 0 Then
                                endTradeBase += 1
                                Desc2Text(endTradeBase) = "CAST TIME: "
                                Desc2Value(endTradeBase) = $"{Spell(spellId).CastTime} sec"
                            End If
                        Case 6
                            ' Select Case on the constant checks two places, and the row appears
                            ' if either matches the poison buff type. One is Int(1) of the
                            ' projectile that Int(0) refers to; the other is the spell's own
                            ' BuffType. The percentage shown is Int(5), the same field the stun
                            ' and blindness conditions print.
                            If .BuffType > 0 Or .Int(0) > 0 Then
                                Select Case BuffTypeEnum.Poison
                                    Case Projectil(Spell(spellId).Int(0)).Int(1), .BuffType
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "POISON EFFECT: "
                                        Desc2Value(endTradeBase) = $"{Spell(spellId).Int(5)}%"
                                End Select
                            End If
                        Case 7
                            ' Int(12) is the bonus amount and Int(11) picks its label from 1 to 6;
                            ' any other Int(11) adds no row.
                            If .Int(12) > 0 Then
                                Select Case .Int(11)
                                    Case 1
                                        'critico
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "CRITICAL CHANCE: "
                                        Desc2Value(endTradeBase) = $"{.Int(12)}%"
                                    Case 2
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "SHIELD BREAKER: "
                                        Desc2Value(endTradeBase) = $"+{.Int(12)}%"
                                    Case 3
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "MINIMUM DAMAGE: "
                                        Desc2Value(endTradeBase) = $"+{.Int(12)}%"
                                    Case 4
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "HP STEAL: "
                                        Desc2Value(endTradeBase) = $"{.Int(12)}%"
                                    Case 5
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "MP STEAL: "
                                        Desc2Value(endTradeBase) = $"{.Int(12)}%"
                                    Case 6
                                        endTradeBase += 1
                                        Desc2Text(endTradeBase) = "NIGHT: "
                                        Desc2Value(endTradeBase) = $"+{.Int(12)}%"
                                End Select
                            End If

                        Case 9
                            ' Uses the rangeValue chosen in the header's target section; 0 adds no
                            ' row.
                            If rangeValue > 0 Then
                                endTradeBase += 1
                                Desc2Text(endTradeBase) = "RANGE: "
                                Desc2Value(endTradeBase) = rangeValue.ToString()
                            End If
                    End Select
                End With
            Next

            ' The stats panel is drawn only if at least one row was added. Rows sit 11 pixels
            ' apart starting at Y + 1, and only entries with a label are printed.
            If endTradeBase > 0 Then
                'Header + Labels
                RenderTexture(
                    Tex_UI(148).graphic.texture,
                    X, Y, 0, 0, singleTexWidth, earlyHeaderHeight, singleTexWidth, earlyHeaderHeight, dfColor, GameWindow)
                For i = 1 To 8
                    If Not IsNothing(Desc2Text(i)) Then
                        DrawFonte(Desc2Text(i) & Desc2Value(i), dfColor, X + 8, Y - 10 + (i * 11), 0, GameWindow, False, 1)
                    End If
                Next
            End If

            'Conditions
            For i = 1 To 8
                With Spell(spellId)
                    Select Case i
                        Case 1
                            ' Stun prints its duration and the Int(5) chance, for example "STUN: 2
                            ' sec (30%)". Only passes 1 and 2 can add a condition, so
                            ' conditionIndex is at most 2.
                            If Spell(spellId).StunDuration > 0 Then
                                conditionIndex += 1
                                ConditionArr(conditionIndex) = $"STUN: {Spell(spellId).StunDuration} sec ({Spell(spellId).Int(5)}%)"
                            End If
                        Case 2
                            Select Case .BuffType
                                ' Blindness is listed only for the Blind buff type with a positive
                                ' Duration.
                                Case BuffTypeEnum.Blind  'Cegueira
                                    If .Duration > 0 Then
                                        conditionIndex += 1
                                        ConditionArr(conditionIndex) = $"BLINDNESS: {Spell(spellId).Duration} sec ({Spell(spellId).Int(5)}%)"
                                    End If
                            End Select

                    End Select
                End With
            Next


            If conditionIndex > 0 Then
                ' The conditions panel moves below the stats panel only if that panel was drawn;
                ' otherwise it takes the stats panel's place.
                If endTradeBase > 0 Then Y += earlyHeaderHeight - 1

                RenderTexture(
                Tex_UI(148).graphic.texture,
                X, Y, 0, 0, singleTexWidth, earlyHeaderHeight, singleTexWidth, earlyHeaderHeight, dfColor, GameWindow)
                For i = 1 To conditionIndex
                    DrawFonte(ConditionArr(i), dfColor, X + 8, Y - 10 + (i * 11), 0, GameWindow, False, 1)
                Next

            End If

        End If

        ' Moves Y below the last bonus panel. With showSpellBonus False both counters stay 0, and
        ' the description follows the header directly.
        If endTradeBase > 0 Or conditionIndex > 0 Then Y += earlyHeaderHeight - 1

        Dim spellDesc As String = GetTranslatedText(Spell(spellId).Desc)

        If Spell(spellId).Type = SpellType.Combo Then
            ' For Combo spells, two values are put into the description text: Percentage(max HP,
            ' 15) and Percentage(max MP, 15), each converted to Integer.
            spellDesc = ReplaceText(spellDesc, New String() {CInt(Percentage(CInt(GetPlayerMaxVital(MyIndex, Vitals.HP)), 15)), CInt(Percentage(CInt(GetPlayerMaxVital(MyIndex, Vitals.MP)), 15))})
        End If

        DrawDesc(spellDesc, New Vector2(X, Y))


    End Sub

    ''' <summary>
    ''' Draws the tooltip for the slot under the cursor. This happens only when the spell window is
    ''' visible, ClickOnGUI names it, nothing is being dragged and the hovered slot holds a spell.
    ''' The tooltip is placed to the left of the window and 12 pixels below its top.
    ''' </summary>
    Public Sub DrawPlayerSpellDesc() 'CTRL spells
        If Not GUIWindow(UIEnum.SPELLS).Visible Then Exit Sub
        If Not ClickOnGUI = UIEnum.SPELLS Then Exit Sub

        If DragSpell > 0 Then Exit Sub
        Dim spellSlot As Long = IsPlayerSpell(GlobalX, GlobalY)
        If spellSlot > 0 Then
            If PlayerSpells(spellSlot).Spell > 0 Then

                DrawInventoryItemDesc()

                Dim DestPos As Vector2

                With GUIWindow(UIEnum.SPELLS)
                    If .Zoom Then
                        ' With zoom on, the offset is worked out in screen pixels and then divided
                        ' by ScreenZoom, giving the unscaled coordinates that DrawSpellDesc draws
                        ' at.
                        DestPos = New Vector2((.X) - ((GUIWindow(UIEnum.GUI_DESCRIPTION).Width - 1) * ScreenZoom), (.Y + 12 * ScreenZoom))
                        DestPos = New Vector2(DestPos.x / ScreenZoom, DestPos.y / ScreenZoom)
                    Else
                        ' Without zoom, the tooltip's left edge is the window's X minus the
                        ' description window's width minus 1.
                        DestPos = New Vector2((.X) - GUIWindow(UIEnum.GUI_DESCRIPTION).Width - 1, (.Y + 12))
                    End If
                End With

                DrawSpellDesc(PlayerSpells(spellSlot).Spell, DestPos.x, DestPos.y, spellSlot)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing is drawn when spellIcon fails NotValid against the icon count. Size defaults to 32
    ''' in all four fields. sizeMultiplier scales only the first pair (A, B) and the badge, so a
    ''' multiplier of 2 passes 64, 64, 32, 32.
    ''' </summary>
    Public Sub DrawSpellIcon(ByVal spellIcon As Integer, ByVal Pos As Vector2, Optional ByVal Color As Color? = Nothing, Optional ByVal spellMaster As Boolean = False, Optional ByVal sizeMultiplier As Byte = 1, Optional Size As QuadVector = Nothing)
        If NotValid(spellIcon, GraphicFiles(12).Max) Then Exit Sub
        If Size Is Nothing Then Size = New QuadVector(32, 32, 32, 32)
        RenderTexture(Tex_SpellIcon(spellIcon), Pos.x, Pos.y, 0, 0, Size.A * sizeMultiplier, Size.B * sizeMultiplier, Size.C, Size.D, Color, GameWindow)

        If spellMaster Then
            ' The badge is the 17x17 region at x 34 of Tex_Misc(19), drawn 3 pixels left of and 18
            ' pixels below the icon's corner; the offsets and size are scaled by sizeMultiplier.
            RenderTexture(Tex_Misc(19), Pos.x - (3 * sizeMultiplier), Pos.y + (18 * sizeMultiplier), 34, 0, (17 * sizeMultiplier), (17 * sizeMultiplier), 17, 17, Color, GameWindow)
        End If
    End Sub

    ''' <summary>
    ''' Decides from the spell's Cases value whether the spell in oldspellslot may go to spellslot.
    ''' Cases 1 allows slots 1-12, 2 allows 13-30 and 3 allows 31-42; 4 and any other value give
    ''' False. For example, a Cases 2 spell dropped on slot 12 is refused.
    ''' </summary>
    Public Function CanPutSpell(ByVal oldspellslot As Byte, ByVal spellslot As Byte) As Boolean
        CanPutSpell = False

        Select Case Spell(PlayerSpells(oldspellslot).Spell).Cases
            Case 1
                If spellslot > 0 And spellslot <= 12 Then
                    CanPutSpell = True
                End If
            Case 2
                If spellslot > 12 And spellslot <= 30 Then
                    CanPutSpell = True
                End If
            Case 3
                If spellslot > 30 And spellslot <= 42 Then
                    CanPutSpell = True
                End If
            Case 4

        End Select

        Return CanPutSpell
    End Function

    ''' <summary>
    ''' Returns the slot 1-42 whose box contains the cursor (GlobalX, GlobalY), or 0 when none does;
    ''' Return Nothing on a Byte yields 0. Slot corners use the same 39/40 offsets and 36-pixel
    ''' pitch as DrawUI_Spells, scaled by ScreenZoom when the window is zoomed.
    ''' </summary>
    Public Function IsPlayerSpell(ByVal X As Integer, ByVal Y As Integer, Optional ByVal emptySlot As Boolean = False) As Byte
        Dim sX As Integer
        Dim sY As Integer
        IsPlayerSpell = 0 ' Spell slot not found

        For i = 1 To 42
            If emptySlot = False Then
                If PlayerSpells(i).Spell <= 0 And PlayerSpells(i).Spell > 42 Then GoTo SkipSlot
            End If
            With GUIWindow(UIEnum.SPELLS)
                If .Zoom Then
                    sX = (.X + (39 * ScreenZoom) + ((4 * ScreenZoom) + (32 * ScreenZoom)) * (((i - 1) Mod 6)))
                    sY = (.Y + (40 * ScreenZoom) + ((4 * ScreenZoom) + (32 * ScreenZoom)) * (((i - 1) \ 6)))
                Else
                    sX = (.X + 39 + (36) * (((i - 1) Mod 6)))
                    sY = (.Y + 40 + (36) * (((i - 1) \ 6)))
                End If
            End With

            ' Each box is 32 pixels times ScreenZoom on a side, and the first slot that matches
            ' wins.
            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(sX, sY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then
                Return i
            End If
SkipSlot:
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks the id, then dispatches by spell type. Passives do nothing, attacks go through
    ''' CheckAttack, shields through CheckDefensa, drill spells toggle getDrillOn, and mounts either
    ''' dismount or cast. Every other type calls CastSpell with the slot. Any exception is handed to
    ''' GetExceptionInfo instead of propagating.
    ''' </summary>
    Public Sub UseSpell(ByVal spellNum As Integer, ByVal slotNum As Byte)
        Try


            If NotValid(spellNum, 255) Then Exit Sub

            ' A ClassBasic spell used while fishing ends the profession with Send_ProfessionEnd
            ' once FishingFail exceeds 4; the cast still goes on below.
            If FishingActive And Spell(spellNum).ClassBasic Then
                If FishingFail > 4 Then Send_ProfessionEnd()
            End If

            ' Nothing is cast while WaitForMap is set.
            If WaitForMap Then Exit Sub

            Select Case Spell(spellNum).Type
                Case SpellType.Passive
                    Exit Sub
                Case SpellType.Attack
                    ' In demo mode, archers always attack with CheckAttack(2, 5), whatever spell
                    ' and slot were used.
                    If ServerOption.Demo And CompareClass(MyIndex, ClassEnum.Archer) Then
                        CheckAttack(2, 5)
                    Else
                        CheckAttack(spellNum, slotNum)
                    End If
                Case SpellType.Shield
                    CheckDefensa(slotNum)
                Case SpellType.Topo
                    ' Drilling needs the current map's moral to allow it; otherwise text 108 is
                    ' logged in red.
                    If Not Moral(Map.Moral).bool(_MapMoralBool.canDrill) Then
                        CheckLogMsg(GetText(108), getColor.Red)
                    Else
                        If Not Player(MyIndex).IsAlive Then Exit Sub
                        If Player(MyIndex).MagicShield.status = True Then Exit Sub
                        If FishingActive Then Exit Sub

                        If SpellCD(slotNum).CDTimer > 0 Then Exit Sub

                        ' Using the spell again while the drill is on turns it off. Turning it on
                        ' needs PlayerMole.hp other than 0 and drillDepth 0; an hp of 0 logs text
                        ' 547, with the name picked by IsInEsia. At any other depth the use has no
                        ' effect.
                        If getDrillOn = True Then
                            getDrillOn = False
                        Else
                            If PlayerMole.hp = 0 Then
                                CheckLogMsg(GetText(547, CStr(IIf(IsInEsia(), "Kruno", "Topium"))), getColor.Red)
                                Exit Sub
                            Else

                                If drillDepth = 0 Then
                                    getDrillOn = True
                                End If
                            End If
                        End If

                    End If
                Case SpellType.Mount
                    ' Used while mounted, the mount spell sends Send_Cancel(0) instead of casting.
                    ' Without a mount equipped, it logs text 640 and stops.
                    If Player(MyIndex).Temp.Mount > 0 Then
                        Send_Cancel(0)
                        Exit Sub
                    End If
                    If GetPlayerEquip(MyIndex, Equipment.Mount).Num <= 0 Then
                        CheckLogMsg(GetText(640), getColor.Red)
                        Exit Sub
                    End If
                    CastSpell(slotNum)
                Case Else
                    CastSpell(slotNum)
            End Select

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Casts the spell in the slot under the cursor; a slot of 0 means no slot was hit.
    ''' </summary>
    Public Sub Spells_DoubleClick()
        Dim spellSlot As Byte

        spellSlot = IsPlayerSpell(GlobalX, GlobalY)

        If spellSlot <> 0 Then UseSpell(PlayerSpells(spellSlot).Spell, spellSlot)

    End Sub

    ''' <summary>
    ''' Double-click casts. A left mouse-down over a non-passive spell starts a drag by storing its
    ''' slot in DragSpell. Mouse-up ends any drag by clearing DragSpell, unless the close button
    ''' takes the release first.
    ''' </summary>
    Public Sub Input_Spell(ByVal myButton As Byte, Handle As Byte)
        Dim sNum As Integer
        Select Case Handle
            Case InputTypes.DoubleClick
                Spells_DoubleClick()
            Case InputTypes.MouseDown

                sNum = IsPlayerSpell(GlobalX, GlobalY)
                If HandleMouseDownByWindow(UIEnum.SPELLS, 50) Then Exit Sub 'impede de arrastar, so fecha o chatText
                Select Case myButton
                    Case 1
                        If Not PlayerSpells(sNum).Spell = 0 Then
                            ' Passive spells can't be dragged, so DragSpell is never set to a
                            ' passive slot.
                            If Not Spell(PlayerSpells(sNum).Spell).Type = SpellType.Passive Then DragSpell = sNum
                        End If
                    Case 2
                End Select
            Case InputTypes.MouseUp

                ' When the close button handles the release, the routine exits before DragSpell is
                ' reset.
                If Input_CloseButton(UIEnum.SPELLS) Then Exit Sub

                DragSpell = 0
        End Select
    End Sub

End Module

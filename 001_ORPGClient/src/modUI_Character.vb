' Draws the character status window: the player's paperdolled figure, a grid of equipment slots,
' the five primary stats, derived combat values, and a hover tooltip for the stat under the
' cursor. Move_Character hit-tests the mouse and stores the hovered row in characterStatsTip.
' DrawUI_Character later reads that value and calls drawStatsTips. The slot grid geometry (122/95
' origin, 36 px pitch, 4 columns) is repeated in DrawEquipmentSlots and IsEqItem, so the two must
' change together. Double-clicks and mouse-ups are routed through Input_Character, which unequips
' the item under the cursor or opens the stat-point currency dialog.
Imports SFML.Graphics
Imports SFML.Window
Imports ORPGClient.modEnumerations
Imports ORPGClient.modTypes
Imports ORPGClient.modText
Imports ORPGClient.modGraphics

Module modUI_Character

    Enum CharacterBy
        Index
        PlayerInfo
    End Enum

    ''' <summary>
    ''' Selects which equipment arrays NewDrawPlayerCharacter reads. With none, the figure loop is
    ''' skipped entirely and nothing is drawn.
    ''' </summary>
    Enum EquipmentType
        none
        free
        premium
        freemium
    End Enum

    ''' <summary>
    ''' Layers the body, head, hair and each paperdoll sprite at position, in the slot order of the
    ''' loop. The body is inserted at the slot index held by PaperdollList(1).Body, so earlier slots
    ''' are drawn beneath it and later ones over it.
    ''' </summary>
    Sub NewDrawPlayerCharacter(position As Vector2, sprite As UShort, [class] As Byte, hair As UShort, hairColor As Color, _equipment() As clsItem.InventorySlot, _cashEquipment() As clsItem.InvItemRec, Optional _equipmentType As EquipmentType = EquipmentType.none, Optional playerIndex As UInt16 = 0)
        '------------------------------------
        'Get Equipments
        '------------------------------------
        Dim body As Integer
        Dim showHair As Boolean


        ' free consults only the normal helmet and premium only the cash helmet. CanDrawHair
        ' decides from the class plus whether that helmet's isHair flag is set.
        If _equipmentType = EquipmentType.free AndAlso CanDrawHair([class], Item(_equipment(Equipment.Helmet).id).isHair <> 0) Then
            showHair = True
        ElseIf _equipmentType = EquipmentType.premium AndAlso CanDrawHair([class], Item(_cashEquipment(CashEquipment.Helmet).num).isHair <> 0) Then
            showHair = True
        ElseIf _equipmentType = EquipmentType.freemium Then
            ' For freemium, only Berserk and Alchemist check helmets. The cash helmet is tested
            ' after the normal one, so it overrides it: a normal helmet with isHair<>0 gives
            ' False, but a cash helmet with isHair=0 turns it back to True.
            If [class] <> ClassType.Berserk And [class] <> ClassType.Alchemist Then
                showHair = True
            Else
                If _equipment(Equipment.Helmet).id > 0 Then
                    showHair = Item(_equipment(Equipment.Helmet).id).isHair = 0
                End If
                If _cashEquipment(CashEquipment.Helmet).num > 0 Then
                    showHair = Item(_cashEquipment(CashEquipment.Helmet).num).isHair = 0
                End If
                If _equipment(Equipment.Helmet).id = 0 And _cashEquipment(CashEquipment.Helmet).num = 0 Then
                    showHair = True
                End If
            End If
        End If

        Dim frk As Color

        If _equipmentType <> EquipmentType.none Then
            ' The upper bound is chosen per mode: the cash slot count for premium, the normal slot
            ' count otherwise. Slot 0 is never visited.
            For slot As Object = 1 To IIf(_equipmentType = EquipmentType.premium, CashEquipment.Equipment_Count, Equipment.count) - 1
                body = Item(NewGetCharacterBy(slot, _equipmentType, _equipment, _cashEquipment, playerIndex)).Paperdoll.sprite

                ' Once the loop reaches the body slot, the base body and head are rendered before
                ' that slot's own paperdoll.
                If PaperdollList(1).Body = slot Then
                    ' draw player
                    If [class] <> ClassType.Berserk And [class] <> ClassType.Alchemist Then
                        ' Most classes tint the body texture with the hair colour. Berserk and
                        ' Alchemist use TransparentColor instead.
                        frk = hairColor
                    Else
                        frk = New Color(TransparentColor)
                    End If
                    RenderTexture(Tex_Player(sprite).body, position.x, position.y, 0, 0, 64, 64, 64, 64, frk, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    RenderTexture(Tex_Player(sprite).head, position.x, position.y, 0, 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ' draw hair
                    If showHair Then
                        ' A throwaway CharacterSprite is used only to compute the on-screen
                        ' position and draw the hair frame. It is released immediately afterwards.
                        Dim n As New CharacterSprite(0)
                        n.DrawHair(hair, 0, n.GetCharacterPos(New Vector2(64, 64), New Vector2(position.x, position.y), New Vector2(0, 0), 0), hairColor, True, 0, True)
                        n = Nothing
                    End If
                End If
                ' Empty slots draw nothing. A sprite number above GraphicFiles(7).Max stops the
                ' whole loop, so later slots are not drawn either.
                If body <= 0 Then
                ElseIf body <= 0 Or body > GraphicFiles(7).Max Then
                    Exit For
                Else
                    If IsNothing(PaperDollGFX(body)) Then
                    Else
                        Dim yOffSet As Byte
                        ' The sheet width in 64 px frames picks the source row. Sheets 64 or 128
                        ' px wide take the frame at y=64 (width 128 gives 2, so row 2); wider
                        ' sheets use y=0.
                        Select Case PaperDollGFX(body).Size.X / 64

                            Case 2, 1
                                yOffSet = 64

                            Case Else
                                yOffSet = 0

                        End Select
                        RenderTexture(PaperDollGFX(body), position.x, position.y, 0, yOffSet, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                End If
            Next

        End If

        '------------------------------------
    End Sub
    ''' <summary>
    ''' Reorganiza os status do jogador em uma ordem que corresponde com a ordem exibida na interface
    ''' </summary>
    ''' <param name="myStats">Stats do Jogador a ser Reorganizado. Esse valor precisa ser entre 1 e 5</param>
    ''' <param name="soloStat">
    ''' Valor True retorna o valor absoluto do status sem considerar os reforços temporários.
    ''' Valor falso inclui os reforços temporários.
    ''' </param>
    Public Function ReOrderStats(myStats As Integer, soloStat As Boolean, Optional ByRef labelColor As Color = Nothing) As Integer
        ' Maps UI row 1..5 to endurance, strength, spirit, agility, intelligence. It turns
        ' labelColor yellow when the stat is a main stat of the player's class. Any other row
        ' number returns 0 and leaves the colour as it was. On an exception the error is logged
        ' and whatever was already assigned is returned.
        Try
            If IsNothing(labelColor) Then labelColor = dfColor
            Select Case myStats
                Case 1
                    ReOrderStats = GetPlayerStat(MyIndex, Stats.endurance, Nothing, soloStat)
                    If CompareClass(MyIndex, ClassType.Swordsman) Then labelColor = getColor.Yellow
                Case 2
                    ReOrderStats = GetPlayerStat(MyIndex, Stats.strength, Nothing, soloStat)
                    If CompareClass(MyIndex, ClassType.Swordsman) Or CompareClass(MyIndex, ClassType.Hunter) Or CompareClass(MyIndex, ClassType.HackAndSlash) Then labelColor = getColor.Yellow
                Case 3
                    ReOrderStats = GetPlayerStat(MyIndex, Stats.spirit, Nothing, soloStat)
                    If CompareClass(MyIndex, ClassType.Magician) Then labelColor = getColor.Yellow
                Case 4
                    ReOrderStats = GetPlayerStat(MyIndex, Stats.agility, Nothing, soloStat)
                    If CompareClass(MyIndex, ClassType.Hunter) Or CompareClass(MyIndex, ClassType.HackAndSlash) Then labelColor = getColor.Yellow
                Case 5
                    ReOrderStats = GetPlayerStat(MyIndex, Stats.intelligence, Nothing, soloStat)
                    If CompareClass(MyIndex, ClassType.Magician) Then labelColor = getColor.Yellow
            End Select
            Return ReOrderStats
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function
    ''' <summary>
    ''' Draws at unscaled coordinates X,Y. The stats section uses two running cursors, OffSetX and
    ''' Offset, which are advanced row by row, so reordering blocks shifts every row below them.
    ''' </summary>
    Public Sub DrawUI_Character(X As Integer, Y As Integer, Size As Vector2)
        'get player class
        Dim stat As Long
        Dim strTxt As String
        Dim upgStat As Long
        Dim c As Color
        Dim gLevel As Byte
        Dim txt As String
        Dim Weapon As Integer
        Try

            ' The weapon id is read once and used later to choose the ranged-damage multiplier.
            Weapon = Player(MyIndex).GetEquipmentId(Equipment.Weapon)

            'draw window background
            RenderTexture(Tex_UI(74).graphic.Texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            'draw player sprite
            RenderTexture(Tex_Misc(2 + Player(MyIndex).GetClass), X + 15, Y + 41, 0, 0, 15, 15, 15, 15, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            DrawUITitle(UIEnum.CHARACTER, New Vector2(X, Y), Lang.Custom, Nothing, 4)

            ' draw the player's name
            txt = String.Format("Lv.{0} - {1}", Player(MyIndex).GetLevel(), Player(MyIndex).GetName())
            ' AlignCenter centres the text on the given x coordinate for font size 5.
            DrawFonte(txt, dfColor, AlignCenter(txt, X + 141, 5), Y + 40, 0, GameWindow, False, 5, 0, 0, 1.0F)

            txt = GetClassName(Player(MyIndex).GetClass)
            DrawFonte(txt, dfColor, AlignCenter(txt, X + 196, 5), Y + 68, 0, GameWindow, False, 5, 0, 0, 1.0F)
            ' draw player
            NewDrawPlayerCharacter(New Vector2(X + 34, Y + 64), Player(MyIndex).GetSprite, Player(MyIndex).GetClass, Player(MyIndex).hair, Player(MyIndex).HairTint, Player(MyIndex).equipment.normal.Clone, Player(MyIndex).CashEquipment.Clone, EquipmentType.free, MyIndex)
            'draw player's equipment slots
            DrawEquipmentSlots(Player(MyIndex), New Vector2(0, 1), New Vector2(X, Y), MyIndex)

            'draw Player's Stats
            Dim Offset As Long
            Dim OffSetX As Long
            Dim txtStr As String
            ' The primary stats start 17 px left of the window and 131 px down. Row z is drawn at
            ' Offset + z*17 - 16, giving a 17 px row pitch.
            OffSetX = X - 17
            Offset = Y + 131
            For z As Long = 1 To 5
                c = dfColor
                ' c is reset to the default colour before each row, so a yellow highlight from one
                ' row does not carry over. Both ReOrderStats calls receive c, and either may set
                ' it.
                Dim padtotal As Integer = ReOrderStats(z, True, c)

                upgStat = ReOrderStats(z, False, c)

                ' The bonus is the absolute difference between the base and the buffed value. For
                ' example, base 10 and buffed 14 give 4, shown as "10+4"; with no difference only
                ' "10" is shown.
                If (padtotal - upgStat) < 0 Then
                    upgStat = (padtotal - upgStat) * -1
                Else
                    upgStat = (padtotal - upgStat)
                End If
                If upgStat > 0 Then

                    txtStr = padtotal & "+" & upgStat

                Else

                    txtStr = padtotal

                End If
                DrawFonte(txtStr, c, OffSetX + rightAlign(txtStr, 120, 5), Offset + (z * 17) - 16, 0, GameWindow, False, 5, 0, 0, 1.0F)
            Next z

            ' Shifts the cursor to the stat-points label, which is drawn 65 px further down.
            OffSetX = OffSetX + 18
            Offset = Offset + 21

            strTxt = GetText(441, {"s"})
            DrawFonte(strTxt, dfColor, AlignCenter(strTxt, OffSetX + 37, 6), Offset + 58 + 7, 0, GameWindow, False, 6, 0, 0, 1.0F)
            DrawFonte(Player(MyIndex).GetStatPoints.ToString, dfColor, rightAlign(Player(MyIndex).GetStatPoints.ToString, OffSetX + 116, 5), Offset + 60 + 7, 0, GameWindow, False, 1, 0, 0, 1.0F)

            Offset = Offset + 90

            ' Vital 1 and vital 2 are shown as "max-regen". The second one is shifted 126 px right
            ' into the other column.
            For z As Long = 1 To 2
                stat = GetPlayerMaxVital(MyIndex, z)
                upgStat = GetPlayerVitalRegen(MyIndex, z)
                DrawFonte(stat & "-" & upgStat, dfColor, ((z - 1) * 126) + rightAlign(stat & "-" & upgStat, OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)
            Next

            Offset = Offset + 22
            ' Melee damage is shown as "low-high". The low value is Percentage(stat, 50), forced
            ' to 1 if it comes out negative.
            stat = GetPlayerDamage(MyIndex, 0, 0)

            upgStat = Percentage(stat, 50)

            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat & "-" & stat, dfColor, rightAlign(upgStat & "-" & stat, OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            stat = GetPlayerMagic(MyIndex, 0)
            If CompareClass(MyIndex, ClassType.Magician) Then
                ' Magicians add a bonus from their first spell slot. With level 10, spell vital 20
                ' and stat 50: 10/2.5=4, 4*20+1=81, 81*1.25=101.25, and 50+101.25 is rounded by
                ' CLng to 151.
                stat = CLng(stat + ((Player(MyIndex).GetLevel / 2.5) * Spell(PlayerSpells(1).Spell).Vital + 1) * 1.25)
            End If

            upgStat = Percentage(stat, 50)

            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat.ToString & "-" & stat.ToString, dfColor, rightAlign(upgStat.ToString & "-" & stat.ToString, OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            Dim arrowAtk As Long
            If CompareClass(MyIndex, ClassType.HackAndSlash) Then
                ' HackAndSlash adds the damage of the projectile fired by the currently selected
                ' arrow item. Every other class passes 0.
                arrowAtk = Projectil(Item(PlayerClasses.Hunter.Arrow(Selected).Num).ProjecTil).Damage
            End If
            stat = GetPlayerDamage(MyIndex, 0, arrowAtk)
            ' Unless the weapon's Tool value is 2, ranged damage is scaled to 45% before the range
            ' is derived. For example, 200 becomes 90.
            If Not Item(Weapon).Tool = 2 Then
                stat = CLng(stat * 0.45)
            End If
            upgStat = Percentage(stat, 50)

            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat.ToString & "-" & stat.ToString, dfColor, rightAlign(upgStat.ToString & "-" & stat.ToString, OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22

            ' Weapons of type Armes or Gun show critical damage, and Magie shows 0. The critical
            ' chance percentage is appended in every case.
            If Player(MyIndex).GetEquipmentId(Equipment.Weapon) > 0 Then
                Select Case Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).MType
                    Case MagicType.Armes, MagicType.Gun
                        stat = GetPlayerCritical(MyIndex)
                    Case MagicType.Magie
                        upgStat = 0
                        stat = 0
                End Select
            Else
                upgStat = 0
                stat = 0
            End If
            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(stat.ToString & "-" & GetPlayerCriticalChance(MyIndex) & "%", dfColor, rightAlign(stat.ToString & "-" & GetPlayerCriticalChance(MyIndex) & "%", OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            ' Luminescence adds 0.01 per point to a 0.5 base. For example, 50 points display as
            ' "1%".
            DrawFonte(0.5 + (GetPlayerLuminiscence(MyIndex) * 0.01) & "%", dfColor, rightAlign(0.5 + (GetPlayerLuminiscence(MyIndex) * 0.01) & "%", OffSetX + 136, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)


            ' The first column wrote five rows at 22 px steps after the vitals row. Subtracting 88
            ' brings the cursor back to the damage row, so the second column's five rows line up
            ' with damage through luminescence.
            Offset = Offset - 88

            OffSetX = OffSetX + 119

            ' Defense ranges use 80% of the full value as their lower bound, not 50%.
            stat = GetPlayerDefense(MyIndex, Defense.Phisic)
            upgStat = Percentage(stat, 80)
            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat.ToString & "-" & stat.ToString, dfColor, rightAlign(upgStat.ToString & "-" & stat.ToString, OffSetX + 143, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            stat = GetPlayerDefense(MyIndex, Defense.Magic)
            upgStat = Percentage(stat, 80)
            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat.ToString & "-" & stat.ToString, dfColor, rightAlign(upgStat.ToString & "-" & stat.ToString, OffSetX + 143, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset += 22
            upgStat = 0
            stat = 0
            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte("-", dfColor, rightAlign("-", OffSetX + 143, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            ' Movement speed shows 200% when the mount-or-speed-buff expression converts to 1, and
            ' 100% otherwise.
            gLevel = 100 * (Convert.ToByte(Player(MyIndex).Temp.Mount > 0 Or Player(MyIndex).BuffsEffect.speedUp) + 1)

            DrawFonte(gLevel & "%", dfColor, rightAlign(gLevel & "%", OffSetX + 143, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            Offset = Offset + 22
            upgStat = GetPlayerDodge(MyIndex)
            stat = 0
            If upgStat < 0 Then
                upgStat = 1
            End If
            DrawFonte(upgStat & "%", dfColor, rightAlign(upgStat & "%", OffSetX + 143, 5), Offset, 0, GameWindow, False, 5, 0, 0, 1.0F)

            ' characterStatsTip is set by Move_Character from the mouse position. 0 means nothing
            ' is hovered.
            If characterStatsTip > 0 Then
                drawStatsTips()
            End If


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Draws any player's figure in 16 paperdoll layers. PaperdollList(1).Item(i) names the
    ''' equipment slot drawn at layer i. Body and hair go in at the layer given by
    ''' PaperdollList(1).Body.
    ''' </summary>
    Sub drawAnyCharacter(Index As Integer, Sprite As Integer, Pos As Vector2)
        Dim tmpItem As Integer
        For i = 1 To 16
            ' Hair is drawn only when the equipped helmet's isHair flag is 0, using the player's
            ' own hair colour.
            tmpItem = Player(Index).GetEquipmentId(PaperdollList(1).Item(i))
            ' Draw equipment if it exists
            If PaperdollList(1).Body = i Then
                ' draw player top
                RenderTexture(Tex_Player(Sprite).body, Pos.x, Pos.y, 0, 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                'draw hair
                If Item(Player(Index).GetEquipmentId(Equipment.Helmet)).isHair = 0 Then
                    RenderTexture(Tex_Hair(Player(Index).GetHair), Pos.x, Pos.y, 0, 0, 64, 64, 64, 64, Player(Index).GetHairColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            End If
            If Item(tmpItem).Paperdoll.sprite > 0 Then
                RenderTexture(PaperDollGFX(Item(tmpItem).Paperdoll.sprite), Pos.x, Pos.y, 0, 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shows the description of the equipped item under the cursor. This happens only when the
    ''' character window is visible and was the window last clicked.
    ''' </summary>
    Sub DrawCharacterItemDesc()
        Dim currentSlot As Byte
        Dim pos As Vector2

        With GUIWindow(UIEnum.CHARACTER)
            If Not .Visible Then Exit Sub
            If Not ClickOnGUI = UIEnum.CHARACTER Then Exit Sub
            currentSlot = IsEqItem(GlobalX, GlobalY)
            If .Zoom Then
                ' With zoom, the box position is computed in screen pixels to the left of the
                ' window, then divided by ScreenZoom back into unscaled drawing coordinates.
                ' Without zoom it sits 1 px left of the window edge.
                pos = New Vector2(CInt(.X - (GUIWindow(UIEnum.GUI_DESCRIPTION).Width * ScreenZoom)), CInt(.Y + (11 * ScreenZoom)))
                pos = New Vector2(CInt(pos.x / ScreenZoom), CInt(pos.y / ScreenZoom))
            Else
                pos = New Vector2(CInt(.X - GUIWindow(UIEnum.GUI_DESCRIPTION).Width - 1), CInt(.Y + 11))
            End If
            ' The enhancement count and upgrade level come from the same normal-equipment slot, so
            ' the description reflects refinements.
            If Player(MyIndex).GetEquipmentId(currentSlot) > 0 Then DrawItemDescription(Player(MyIndex).GetEquipmentId(currentSlot), pos.x, pos.y, Nothing,
                                                                                        Player(MyIndex).equipment.normal(currentSlot).enhancement.count,
                                                                                        Player(MyIndex).equipment.normal(currentSlot).enhancement.upgrade)
        End With
    End Sub

    ''' <summary>
    ''' CharType.x chooses the source: 0 reads Player(Index), 1 reads the late-bound Data object.
    ''' CharType.y chooses the layout: 1 is normal equipment in 4 columns, 2 is cash equipment in 3
    ''' columns shifted 36 px right.
    ''' </summary>
    Sub DrawEquipmentSlots(Data As Object, CharType As Vector2, Pos As Vector2, Optional Index As Integer = 0)
        'Type 1 = Normal Equipments On Character StatsWindow
        'Type 2 = Cash Equipments on Inventory
        Dim i As Integer, r As Integer, c As Integer, e As Integer
        For i = 1 To 16
            'get Slot Item

            Select Case CharType.x
                Case 0
                    If CharType.y = 1 Then
                        e = Player(Index).GetEquipmentId(i)
                    Else
                        ' The cash layout stops after 12 slots, ending the sub instead of drawing
                        ' further cells.
                        If i >= 13 Then Exit Sub
                        e = GetPlayerCashEquipment(Index, i)
                    End If

                Case 1
                    If CharType.y = 1 Then
                        e = Data.equipment(i).id
                    Else
                        If i >= 13 Then Exit Sub
                        e = Data.CashEquip(i).Num
                    End If
            End Select

            Select Case CharType.y
                Case 1 ' horizontal
                    ' Slot i maps to column (i-1) Mod 4 and row (i-1)\4 at a 36 px pitch. For
                    ' example, i=6 lands at X+158, Y+131. IsEqItem uses the same grid for
                    ' hit-testing.
                    r = CInt(Pos.x) + 122 + 36 * ((i - 1) Mod 4)
                    c = CInt(Pos.y) + 95 + 36 * ((i - 1) \ 4)
                Case 2 ' vertical
                    r = CInt(Pos.x) + 36 + 122 + 36 * ((i - 1) Mod 3)
                    c = CInt(Pos.y) + 95 + 36 * ((i - 1) \ 3)
            End Select

            If e > 0 Then
                DrawItemIcon(e, New Vector2(r, c), dfColor, 0, Nothing, 0, Flip.Normal, False)
            Else
                ' Empty cells show a placeholder cut from a strip of 32 px icons. The frame index
                ' comes from GetEquipmentSlotIcon, in cash numbering for the vertical layout.
                RenderTexture(Tex_UI(93).graphic.Texture, r, c, 32 * (GetEquipmentSlotIcon(i, IIf(CharType.y = 1, False, True)) - 1), 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If



        Next
    End Sub
    ''' <summary>
    ''' Positions and fills the tooltip for characterStatsTip. 1–5 are primary stats on a 17 px
    ''' pitch. 6–11 and 12–17 are the two derived-value columns on 22 px rows starting 242 px down.
    ''' </summary>
    Public Sub drawStatsTips()
        Dim X As Integer, Y As Integer, z As Integer
        X = GUIWindow(UIEnum.CHARACTER).X + (13 * ScreenZoom)
        Y = GUIWindow(UIEnum.CHARACTER).Y + ((115 + 1) * ScreenZoom) + (characterStatsTip * (17 * ScreenZoom))

        With GUIWindow(UIEnum.CHARACTER)
            ' Under zoom, the offsets are scaled to screen pixels and the result is divided by
            ' ScreenZoom again, matching the unscaled coordinates used when drawing.
            If .Zoom Then
                X = ((.X + (13 * ScreenZoom)) / ScreenZoom)

                Select Case characterStatsTip
                    Case 6 To 11
                        Y = .Y + (242 * ScreenZoom) + ((characterStatsTip - 6) * (22 * ScreenZoom))
                        Y = Y / ScreenZoom

                    Case 12 To 17
                        Y = .Y + (242 * ScreenZoom) + ((characterStatsTip - 12) * (22 * ScreenZoom))
                        Y = Y / ScreenZoom

                    Case Else
                        Y = (.Y + (116 * ScreenZoom) + (characterStatsTip * (17 * ScreenZoom))) / ScreenZoom
                End Select

            Else

                X = .X + 13
                ' Without zoom, tip 8 for example lands at .Y + 242 + 2*22 = .Y + 286.
                Select Case characterStatsTip
                    Case 6 To 11
                        Y = .Y + 242 + ((characterStatsTip - 6) * 22)
                    Case 12 To 17
                        Y = .Y + 242 + ((characterStatsTip - 12) * 22)
                    Case Else
                        Y = .Y + 116 + (characterStatsTip * 17)
                End Select

            End If
        End With

        Dim newClass As Boolean()
        ReDim newClass(Max_Classes)


        z = Player(MyIndex).GetClass

        Dim testeStr As String, desc As String, categoria As String, upgradeName As String, statName As String

        testeStr = ""
        categoria = GetText(38)
        upgradeName = GetText(39)

        ' Primary-stat tips also fill statName, and set testeStr to the category label when the
        ' stat is a main stat of the player's class. Derived-value tips only set desc and
        ' upgradeName.
        Select Case characterStatsTip
            Case 2
                desc = GetText(30)
                statName = GetStatName(Stats.strength)
                If CompareClass(MyIndex, ClassType.HackAndSlash) Then
                    upgradeName = GetText(3, {GetText(478).ToLower})
                Else
                    upgradeName = GetText(3, {GetText(476).ToLower})
                End If
                newClass(ClassType.Swordsman) = True
                newClass(ClassType.HackAndSlash) = True
                newClass(ClassType.Hunter) = True

                Select Case Player(MyIndex).GetClass
                    Case ClassType.Swordsman, ClassType.Hunter, ClassType.HackAndSlash
                        testeStr = categoria
                End Select
            Case 1
                desc = GetText(31)
                statName = GetStatName(Stats.endurance)
                upgradeName = GetText(2)
                newClass(ClassType.Swordsman) = True
                If Player(MyIndex).GetClass = ClassType.Swordsman Then
                    testeStr = categoria
                End If
            Case 3
                desc = GetText(32)
                statName = GetStatName(Stats.spirit)
                upgradeName = GetText(35)
                newClass(ClassType.Magician) = True
                If Player(MyIndex).GetClass = ClassType.Magician Then
                    testeStr = categoria
                End If

            Case 4
                desc = GetText(33)
                statName = GetStatName(Stats.agility)
                newClass(ClassType.HackAndSlash) = True
                newClass(ClassType.Hunter) = True
                If CompareClass(MyIndex, ClassType.Magician) Then
                    upgradeName = GetText(642)
                Else
                    upgradeName = GetText(36)

                End If
                Select Case Player(MyIndex).GetClass
                    Case ClassType.Hunter, ClassType.HackAndSlash
                        testeStr = categoria
                End Select

            Case 5
                desc = GetText(34)
                statName = GetStatName(Stats.intelligence)
                upgradeName = GetText(37)
                newClass(ClassType.Magician) = True
                If Player(MyIndex).GetClass = ClassType.Magician Then
                    testeStr = categoria
                End If

            Case 6
                desc = GetText(548)
                upgradeName = GetText(550)
            Case 7
                desc = GetText(476)
                upgradeName = GetText(467)
            Case 8
                desc = GetText(477)
                upgradeName = GetText(468)
            Case 9
                desc = GetText(478)
                upgradeName = GetText(469)
            Case 10
                desc = GetText(479)
                upgradeName = GetText(470)
            Case 11
                desc = GetText(552)
                upgradeName = GetText(553)
            Case 12
                desc = GetText(549)
                upgradeName = GetText(551)
            Case 13
                desc = GetText(480)
                upgradeName = GetText(471)
            Case 14
                desc = GetText(481)
                upgradeName = GetText(472)
            Case 15
                desc = GetText(482)
                upgradeName = GetText(473)
            Case 16
                desc = GetText(483)
                upgradeName = GetText(474)
            Case 17
                desc = GetText(554)
                upgradeName = GetText(555)
            Case Else
                upgradeName = ""
                desc = ""
                statName = ""
        End Select


        ' draw the border
        DrawBox(150, 90, X - 150 - 18, Y - 40, getColor.Original, 0)

        ' draw the header tab
        RenderTexture(Tex_UI(135).graphic.Texture, X - 19, Y - 38, 302, 30, 16, 127, 16, 127, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        ' The category line is drawn only for main stats.
        If Len(testeStr) > 0 Then
            DrawFonte(testeStr, IIf(chatShowLine = "", dfColor, getColor.Yellow), X - 160, Y - 39, 0, GameWindow, False, 5, 0, 0, 1.0F)
        End If

        ' When the category line is shown, the upgrade name moves 13 px down (26 instead of 39
        ' above Y) so the two do not overlap. The text wraps at 110 px.
        DrawFonte(upgradeName, dfColor, X - 160, Y - IIf((Len(testeStr) > 0), 26, 39), 0, GameWindow, False, 5, 12, 110, 1.0F)

        DrawFonte(desc, dfColor, X - 80 + rightAlign(desc, 60, 5), Y + 31, 0, GameWindow, False, 5, 10, 130, 1.0F)

        If Not String.IsNullOrEmpty(statName) Then
            DrawFonte(statName, dfColor, X - 160, Y + 32, 0, GameWindow, False, 5, 0, 0, 1.0F)
        End If


    End Sub
    ''' <summary>
    ''' Returns the equipment slot 1..16 whose 32×32 cell (scaled by ScreenZoom) contains
    ''' GlobalX/GlobalY, or 0 if none does. Only occupied slots with ids in 1..2000 can be hit, so
    ''' empty cells always return 0.
    ''' </summary>
    Function IsEqItem(ByVal X As Single, ByVal Y As Single) As Byte
        Dim slotX As Integer, slotY As Integer, Equip As Long
        IsEqItem = 0
        With GUIWindow(UIEnum.CHARACTER)
            For Equip = 1 To 16
                If Player(MyIndex).GetEquipmentId(Equip) > 0 And Player(MyIndex).GetEquipmentId(Equip) <= 2000 Then
                    If .Zoom Then
                        ' Under zoom, the 122/95 origin and the 36 px pitch (4 + 32) are scaled,
                        ' because the window position is in screen pixels.
                        slotX = .X + (122 * ScreenZoom) + ((4 * ScreenZoom) + (32 * ScreenZoom)) * (((Equip) - 1) Mod 4)
                        slotY = .Y + (95 * ScreenZoom) + ((4 * ScreenZoom) + 32 * ScreenZoom) * (((Equip) - 1) \ 4)
                    Else
                        slotX = .X + 122 + (36 * (((Equip) - 1) Mod 4))
                        slotY = .Y + 95 + (36 * (((Equip) - 1) \ 4))
                    End If

                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(slotX, slotY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then Return Equip

                End If
            Next
        End With


    End Function


    ''' <summary>
    ''' Maps an equipment slot to its 1-based frame in the placeholder icon strip. Cash layouts use
    ''' different frames for the first twelve slots. Stringuer, Belt, Shoes and Mount ignore Cash,
    ''' and any other value returns 0.
    ''' </summary>
    Function GetEquipmentSlotIcon(ByVal Equip As Equipment, Optional ByVal Cash As Boolean = False) As Integer

        Select Case Equip
            Case Equipment.Mask
                Return IIf(Cash, 3, 15)
            Case Equipment.Cape
                Return IIf(Cash, 4, 3)
            Case Equipment.Helmet
                Return IIf(Cash, 2, 4)
            Case Equipment.Shoulder
                Return IIf(Cash, 6, 5)
            Case Equipment.Necklace
                Return IIf(Cash, 7, 2)
            Case Equipment.Weapon
                Return IIf(Cash, 8, 6)
            Case Equipment.Armor
                Return IIf(Cash, 9, 7)
            Case Equipment.Shield
                Return IIf(Cash, 10, 8)
            Case Equipment.Earring
                Return IIf(Cash, 11, 14)
            Case Equipment.Ring
                Return IIf(Cash, 1, 9)
            Case Equipment.Legs
                Return IIf(Cash, 13, 10)
            Case Equipment.Glove
                Return IIf(Cash, 15, 11)
            Case Equipment.Stringuer
                Return 1
            Case Equipment.Belt
                Return 16
            Case Equipment.Shoes
                Return 13
            Case Equipment.Mount
                Return 12
        End Select

    End Function
    ''' <summary>
    ''' Recomputes characterStatsTip from the mouse position every time it is called. The three
    ''' blocks are tested in order and the first hit wins.
    ''' </summary>
    Sub Move_Character(ByVal movedUI As Integer)
        '       INICIA FUNCTION
        With GUIWindow(UIEnum.CHARACTER)
            Dim offSetX As Integer, offSetY As Integer

            offSetX = .X : offSetY = .Y
            characterStatsTip = 0

            ' Primary stat rows i=1..5 are 90×15 boxes at 18 px steps, beginning 128 px down at
            ' scale 1.
            For i = 1 To 5
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetX + (13 * ScreenZoom), offSetY + (110 * ScreenZoom) + (i * (18 * ScreenZoom))), New Vector2(90 * ScreenZoom, 15 * ScreenZoom), False) Then
                    characterStatsTip = i                                                        'Primeiro Bloco
                    Exit Sub
                End If
            Next

            ' Left derived column: six 122×18 rows at 22 px steps from 241 px down, mapped to tips
            ' 6..11.
            For i = 0 To 5
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetX + (14 * ScreenZoom), offSetY + (241 * ScreenZoom) + (i * (22 * ScreenZoom))), New Vector2(122 * ScreenZoom, 18 * ScreenZoom), False) Then
                    characterStatsTip = 6 + i                                                    'Segundo Bloco
                    Exit Sub
                End If
            Next

            ' Right derived column: same rows but 140 px from the left edge, mapped to tips
            ' 12..17.
            For i = 0 To 5
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetX + (140 * ScreenZoom), offSetY + (241 * ScreenZoom) + (i * (22 * ScreenZoom))), New Vector2(122 * ScreenZoom, 18 * ScreenZoom), False) Then
                    characterStatsTip = 12 + i                                                    'Terceiro Bloco
                    Exit Sub
                End If
            Next

            characterStatsTip = 0
        End With
        '       TERMINA FUNCTION

    End Sub
    ''' <summary>
    ''' A double-click unequips. A left mouse-up spends stat points through the currency dialog,
    ''' after the close button has had first chance to consume the click.
    ''' </summary>
    Sub Input_Character(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim x As Boolean = False
        Select Case Handle
            Case InputTypes.DoubleClick
                Character_DoubleClick()

            Case InputTypes.MouseDown
                If Not HandleMouseDownByWindow(7, 50, 0) Then
                    Select Case myButton
                        Case Mouse.Left

                        Case Mouse.Right

                    End Select
                End If

            Case InputTypes.MouseUp

                If Input_CloseButton(UIEnum.CHARACTER, True) = True Then Exit Sub


                If myButton = Mouse.Left Then
                    ' With no unspent points, stat buttons are ignored entirely.
                    If Player(MyIndex).GetStatPoints = 0 Then Exit Sub
                    For T = 1 To 50
                        Dim Index As Integer = HandleMouseUpByWindow(7, T, x)

                        If Index > 0 Then
                            ' Window 7 control ids are turned into stat indexes by subtracting 49,
                            ' so control 50 becomes 1. Anything outside 0..6 aborts the scan.
                            Index = Index - 49
                            If Index < 0 Or Index > 6 Then Exit Sub

                            If CurrencyMenu > 0 Then Exit Sub

                            ' Mode 9 tells the currency dialog to ask for a stat-point amount for
                            ' tmpCurrencyStat. An already open dialog blocks this.
                            CurrencyMenu = 9
                            tmpCurrencyStat = Index
                            textCurrency = ""

                            GUIAction(UIEnum.CURRENCY, False, False)
                        End If

                        ' The scan stops once x comes back True from HandleMouseUpByWindow.
                        If x = True Then
                            Exit For
                        End If
                    Next
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Unequips the slot under the cursor, but not while the currency dialog is open or when no
    ''' slot is hit.
    ''' </summary>
    Sub Character_DoubleClick()
        If CurrencyMenu > 0 Then Exit Sub

        Dim currentSlot As Byte = IsEqItem(GlobalX, GlobalY)

        If currentSlot = 0 Then Exit Sub
        ' The mount slot cannot be removed while riding, nor while a cash mount skin is equipped.
        ' In that second case a red chat message explains why.
        If currentSlot = Equipment.Mount Then
            If Player(MyIndex).Temp.Mount > 0 Then Exit Sub
            If GetPlayerCashEquipment(MyIndex, CashEquipment.Mount) > 0 Then
                AddText("You need to unequip your Mount Skin in order to unequip your Mount!", getColor.Red, Nothing, False, 0)
                Exit Sub
            End If
        End If

        ' The unequip is sent as a request; the client's equipment arrays are not changed here.
        SendUnequip(currentSlot, False)

    End Sub

End Module

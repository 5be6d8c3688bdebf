' Draws the in-game HUD for the local client and turns hotbar mouse input into hotbar change
' requests. The HUD pieces are the vital and cast bars over NPCs, party members, other players and
' the local player, the paged hotbar with cooldown overlays and two quick consumables, the buff
' row, and the selected-player plate. The drawing routines read shared client state such as
' Player, MyIndex, CPlayer.hotbar, ServerOption, PlayerInv and the spell cooldown tables, and they
' render through RenderTexture and DrawFonte. DrawHotbar and DrawBuffs wrap their work between
' SetGameView(True, ...) and SetGameView(False, ...) and catch exceptions, so the closing call is
' still reached. Input_Hotbar writes CPlayer.hotbar.selected, which DrawHotbar reads to choose the
' block of 16 slots to show, and DrawHotbar uses GetSpellIcon to remap spell icons.
Imports SFML.Graphics

Module modUI_Game

#Region "Enums"
#End Region

#Region "Classes"
#End Region

#Region "Variables"
    ''' <summary>
    ''' Value that CanShowMinimap returns when neither the missing texture nor forceCloseMinimap
    ''' blocks it.
    ''' </summary>
    Public showMiniMap As Boolean
    ''' <summary>
    ''' When True, CanShowMinimap returns False whatever showMiniMap holds.
    ''' </summary>
    Public forceCloseMinimap As Boolean
#End Region

#Region "Frames"
#End Region

#Region "Graphics"

    ''' <summary>
    ''' draw the mini window of player on the right
    ''' </summary>
    ''' <param name="X">Window position X</param>
    ''' <param name="Y">Window Position Y</param>
    Public Sub DrawRightPlayer(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        ' The plate takes its size from window 57, and the same width and height serve as both
        ' source and destination size, so the frame is drawn unscaled.
        Dim Width As Integer = GUIWindow(57).Width
        Dim Height As Integer = GUIWindow(57).Height

        ' The texture holds two frames side by side: source x 128 is used when the selected name
        ' is the local player's own name, and source x 0 otherwise.
        If Player(MyIndex).GetName() = RightPlayer_SelectedPlayer Then
            RenderTexture(Tex_UI(GUIWindow(57).pic).graphic.texture, X, Y, 128, 0, Width, Height, Width, Height)
        Else
            RenderTexture(Tex_UI(GUIWindow(57).pic).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height)
        End If

        ' The name is centred by AlignCenter over a 66-pixel span in font 4 and drawn 14 pixels
        ' below the plate's top.
        DrawFonte(RightPlayer_SelectedPlayer, dfColor, X + AlignCenter(RightPlayer_SelectedPlayer, 66, 4), Y + 14, , , False, 4)

    End Sub

    ''' <summary>
    ''' Draws the vital bars of npcs, party members and players
    ''' </summary>
    ''' <param name="mapPlayerList"></param>
    Public Sub DrawBars(ByVal mapPlayerList As List(Of Integer))
        ' Any NullReferenceException raised in here is swallowed with no logging. The remaining
        ' sections, including DrawFishingBar and DrawTrack, are then skipped for that frame only.
        Try
            Dim X As Integer, Y As Integer, i As Integer, yOffset As Integer, PartyPlayer As Integer      'Player index of the party member
            Dim barSize As Long, sY As Long, hpBar As Integer, cBarSize As Integer, castTime As Integer
            Dim tempRec As newRECT, vitalWidth As Integer
            Dim show_health As Boolean, vitalMissing As Boolean
            Dim RecSource(1) As Drawing.Rectangle
            Dim texID As Integer

            ' On a clone server the method returns before drawing any bar, the fishing bar or the
            ' track.
            If ServerOption.Clone Then Exit Sub 'Clone, no bars

            ' barSize is the full bar width in pixels, and the bar texture is treated as four rows
            ' of equal height sY. In the code below, row 0 holds the HP fill and row 2 holds the
            ' MP and cast fill, while backgrounds come from the row given by BarHP or BarSP.
            barSize = Tex_Bars(BarHP).Size.X
            sY = Tex_Bars(BarHP).Size.Y / 4

            ' Map NPCs are indexed from 1 up to MapNpc_HighIndex, and a slot with Num 0 is empty
            ' and skipped.
            For i = 1 To MapNpc_HighIndex
                With MapNpc(i)
                    texID = .Num

                    If .Num > 0 Then
                        ' An NPC bar is drawn only while its HP is above zero and below
                        ' Npc(.Num).Int(7), and only when HPSetTo is positive. The fill width
                        ' reduces to Vital(1) / HPSetTo * barSize, so 50 of 200 HP with a 32-pixel
                        ' bar gives a fill 8 pixels wide, rounded when stored as an Integer.
                        If .Vital(1) > 0 And .Vital(1) < Npc(.Num).Int(7) And MapNpc(i).HPSetTo > 0 Then
                            ' Adding 16 and subtracting barSize / 2 centres the bar on the
                            ' 32-pixel tile, and adding 35 places it just under the sprite. The
                            ' per-NPC Offset then shifts both values.
                            X = (.Pos.X * 32) + MapNpc(i).XOffset + 16 - barSize / 2 + Npc(.Num).Offset.X
                            Y = (.Pos.Y * 32) + MapNpc(i).YOffset + 35 + Npc(.Num).Offset.Y
                            ' Calculate the width to fill
                            vitalWidth = MapNpc(i).Vital(1) / barSize / (MapNpc(i).HPSetTo / barSize) * barSize
                            ' Draw npc hp
                            tempRec.top = sY * BarHP
                            tempRec.left = 0
                            tempRec.right = tempRec.left + barSize
                            tempRec.bottom = tempRec.top + sY
                            ' The background pass draws the full width from row BarHP, and the
                            ' fill pass that follows draws from row 0 over the same spot, so the
                            ' fill has to be rendered second.
                            RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)

                            tempRec.top = 0
                            tempRec.left = 0
                            tempRec.right = tempRec.left + vitalWidth
                            tempRec.bottom = tempRec.top + sY
                            RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)
                        End If
                    End If
                End With
            Next

            ' Party bars are drawn only while a party exists, for each of the four member slots
            ' other than the local player. Each member must be alive with HP above zero and below
            ' maximum.
            If Party.Leader > 0 Then
                For i = 1 To 4
                    PartyPlayer = Party.Member(i).index

                    If PartyPlayer > 0 And Not PartyPlayer = MyIndex Then ' if it's not you
                        If Player(PartyPlayer).IsAlive Then
                            If GetPlayerVital(PartyPlayer, Vitals.HP) > 0 And GetPlayerVital(PartyPlayer, Vitals.HP) < GetPlayerMaxVital(PartyPlayer, Vitals.HP) Then
                                ' Convert X,Y for map offset
                                X = ConvertMapX(GetPlayerX(PartyPlayer) * 32 + Player(PartyPlayer).graphics.offset.X + 16 - barSize / 2)
                                ' Unlike the NPC section, X and Y are converted to screen
                                ' coordinates here, so the RenderTexture calls below take them as
                                ' they are.
                                Y = ConvertMapY(GetPlayerY(PartyPlayer) * 32 + Player(PartyPlayer).graphics.offset.Y + 35)

                                ' hp bar
                                vitalWidth = GetPlayerVital(PartyPlayer, Vitals.HP) / barSize / (GetPlayerMaxVital(PartyPlayer, Vitals.HP) / barSize) * barSize
                                tempRec.top = 0
                                tempRec.left = 0
                                tempRec.right = tempRec.left + vitalWidth
                                tempRec.bottom = tempRec.top + sY
                                ' The HP background is taken from row 1 (source y sY), and the
                                ' fill from row 0 is drawn over it with a width of HP / MaxHP *
                                ' barSize.
                                RenderTexture(Tex_Bars(BarHP), X, Y, 0, sY, barSize, sY, barSize, sY)
                                RenderTexture(Tex_Bars(BarHP), X, Y, 0, 0, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)

                                ' sp bar
                                vitalWidth = GetPlayerVital(PartyPlayer, Vitals.MP) / barSize / (GetPlayerMaxVital(PartyPlayer, Vitals.MP) / barSize) * barSize
                                tempRec.top = 0
                                tempRec.left = 0
                                tempRec.right = tempRec.left + vitalWidth
                                tempRec.bottom = tempRec.top + sY

                                ' The MP bar sits 5 pixels below the HP bar and reuses the row-1
                                ' background. Its fill is read from source y 10, with a width of
                                ' MP / MaxMP * barSize.
                                RenderTexture(Tex_Bars(BarHP), X, Y + 5, 0, sY, barSize, sY, barSize, sY)
                                RenderTexture(Tex_Bars(BarHP), X, Y + 5, 0, 10, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)
                            End If
                        End If
                    End If
                Next
            End If

            ' Draw self
            If Player(MyIndex).IsAlive Then
                ' show_health records whether the HP bar has already been drawn this frame, so
                ' that the MP bar can be pushed 6 pixels lower.
                show_health = False
                yOffset = 0
                For i = 1 To 2
                    ' Vital indices 1 and 2 are checked, and vitalMissing becomes True as soon as
                    ' either one is below its maximum. Once it is True it stays True.
                    If Not vitalMissing Then vitalMissing = GetPlayerVital(MyIndex, i) < GetPlayerMaxVital(MyIndex, i)
                Next

                ' The local player's bars are shown when a vital is missing, and also at all times
                ' on maps whose Moral flag 21 is off.
                If vitalMissing Or Not Moral(Map.Moral).Bool(21) Then
                    For i = 1 To 2
                        ' Only show HP and SP if it is not the active character in demo
                        If ServerOption.Demo = True And i = 2 Then Exit For

                        ' This is the same tile-centred placement as the other bars, kept in map
                        ' coordinates and converted when rendering.
                        X = GetPlayerX(MyIndex) * 32 + Player(MyIndex).graphics.offset.X + 16 - barSize / 2
                        Y = GetPlayerY(MyIndex) * 32 + Player(MyIndex).graphics.offset.Y + 35

                        If barSize > 0 Then
                            Select Case i
                                Case 1
                                    ' For the HP pass, hpBar selects the background row.
                                    ' BarWidth_PlayerHP_Max receives HP / MaxHP * barSize, and the
                                    ' guard against a zero maximum avoids dividing by zero.
                                    hpBar = BarHP
                                    ' hp bar
                                    If GetPlayerMaxVital(MyIndex, Vitals.HP) > 0 Then
                                        BarWidth_PlayerHP_Max(MyIndex) = GetPlayerVital(MyIndex, Vitals.HP) / barSize / (GetPlayerMaxVital(MyIndex, Vitals.HP) / barSize) * barSize
                                    End If

                                Case 2
                                    ' For the MP pass, hpBar becomes BarSP, and the bar moves 6
                                    ' pixels down only if the HP bar was drawn before it.
                                    hpBar = BarSP
                                    ' sp bar
                                    If GetPlayerMaxVital(MyIndex, Vitals.MP) > 0 Then
                                        BarWidth_PlayerMP_Max(MyIndex) = GetPlayerVital(MyIndex, Vitals.MP) / barSize / (GetPlayerMaxVital(MyIndex, Vitals.MP) / barSize) * barSize
                                    End If

                                    If show_health Then yOffset = 6
                            End Select
                        End If

                        ' Draw Bar Background
                        tempRec.top = sY * hpBar
                        tempRec.left = 0
                        tempRec.right = tempRec.left + barSize
                        tempRec.bottom = tempRec.top + sY
                        ' Every bar is read from Tex_Bars(BarHP), whichever vital is being drawn.
                        ' hpBar only changes the source row.
                        RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y) + yOffset, tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)

                        ' Draw the bar proper
                        If i = 1 Then
                            tempRec.top = 0
                        Else
                            tempRec.top = sY * 2
                        End If

                        tempRec.left = 0
                        If i = 1 Then
                            ' The fill width drawn here is read from BarWidth_PlayerHP and
                            ' BarWidth_PlayerMP, not from the _Max values computed above.
                            tempRec.right = tempRec.left + BarWidth_PlayerHP(MyIndex)
                        Else
                            tempRec.right = tempRec.left + BarWidth_PlayerMP(MyIndex)
                        End If
                        tempRec.bottom = tempRec.top + sY
                        RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y) + yOffset, tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)
                        show_health = True
                        ' cBarSize sums the bottom edge of each bar drawn, and the total is passed
                        ' to DrawTrack. With both bars drawn this is sY + 3 * sY, which equals 4 *
                        ' sY.
                        cBarSize += tempRec.bottom
                    Next
                End If
            End If

            ' cast bar
            If SpellBuffer > 0 And SpellCasting Then
                ' The cast bar sits one row (sY) below the HP bar and 1 pixel lower than the usual
                ' 35-pixel offset.
                X = GetPlayerX(MyIndex) * 32 + Player(MyIndex).graphics.offset.X + 16 - barSize / 2
                Y = GetPlayerY(MyIndex) * 32 + Player(MyIndex).graphics.offset.Y + 36 + sY
                ' calc progress bar width
                yOffset = GetTickCount() - SpellBufferTimer
                ' yOffset is reused here to hold the milliseconds elapsed since casting began, and
                ' CastTime is multiplied by 1000 to get milliseconds. For a 2-second spell at 500
                ' ms elapsed with a 32-pixel bar, the fill is 500 / 2000 * 32, which is 8 pixels.
                castTime = Spell(PlayerSpells(SpellBuffer).Spell).CastTime * 1000
                If SpellBufferTimer + castTime > GetTickCount() Then
                    vitalWidth = yOffset / barSize / (castTime / barSize) * barSize
                Else
                    ' When the cast time has passed, the bar is capped at full width and does not
                    ' grow any further.
                    vitalWidth = barSize
                End If
                ' draw bar background
                tempRec.top = sY * BarSP
                tempRec.left = 0
                tempRec.right = barSize
                tempRec.bottom = tempRec.top + sY
                RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)
                ' draw the bar proper
                tempRec.top = sY * 2
                tempRec.left = 0
                tempRec.right = vitalWidth
                tempRec.bottom = tempRec.top + sY

                ' The cast fill comes from row 2 and is tinted green.
                RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, ColorRGBA(0, 255, 0))
            End If

            ' Draw other players
            If Not CPlayer.buffs.blindness And Moral(Map.Moral).Bool(1) Then
                If mapPlayerList.Count > 0 Then
                    For PlayerIndex As Integer = 1 To mapPlayerList.Count
                        ' mapPlayerList is zero-based, so the one-based loop counter is shifted
                        ' down by one.
                        i = mapPlayerList(PlayerIndex - 1)

                        If (i <> MyIndex) And (CanDrawPlayer(i)) Then
                            If Not IsPlayerHidden(i) Then
                                ' Skip this player if not alive
                                If Not Player(i).IsAlive Then Continue For

                                ' Only show hp if it is not full
                                If GetPlayerVital(i, Vitals.HP) > 0 And GetPlayerVital(i, Vitals.HP) < GetPlayerMaxVital(i, Vitals.HP) Then
                                    X = GetPlayerX(i) * 32 + Player(i).graphics.offset.X + 16 - barSize / 2
                                    Y = GetPlayerY(i) * 32 + Player(i).graphics.offset.Y + 35

                                    ' hp bar
                                    vitalWidth = GetPlayerVital(i, Vitals.HP) / barSize / (GetPlayerMaxVital(i, Vitals.HP) / barSize) * barSize
                                    tempRec.top = sY * BarHP
                                    tempRec.left = 0
                                    tempRec.right = tempRec.left + barSize
                                    tempRec.bottom = tempRec.top + sY
                                    RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)

                                    ' draw the bar proper
                                    tempRec.top = 0
                                    tempRec.left = 0
                                    tempRec.right = tempRec.left + vitalWidth
                                    tempRec.bottom = tempRec.top + sY
                                    RenderTexture(Tex_Bars(BarHP), ConvertMapX(X), ConvertMapY(Y), tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' draw drillers vitals
            If Player(MyIndex).DrillMod.Active Then
                ' hp texture
                X = ConvertMapX(GetPlayerX(MyIndex) * 32 + Player(MyIndex).graphics.offset.X + 16 - barSize / 2)
                ' The drill display is anchored one bar row below the HP bar, and both X and Y are
                ' already in screen coordinates.
                Y = ConvertMapY(GetPlayerY(MyIndex) * 32 + Player(MyIndex).graphics.offset.Y + 35 + sY + 1)

                ' get length
                barSize = Tex_Bars(2).Size.X
                If barSize > 0 Then
                    vitalWidth = drillDepth / barSize / (30 / barSize) * barSize
                End If

                ' BarWidth_GuiDrill_Max receives the target width, while the bar drawn below uses
                ' BarWidth_GuiDrill.
                BarWidth_GuiDrill_Max = vitalWidth

                tempRec.top = 9
                tempRec.left = 0
                tempRec.right = barSize
                tempRec.bottom = tempRec.top + sY

                tempRec.top = Tex_Bars(2).Size.Y
                tempRec.left = 0
                tempRec.right = vitalWidth
                tempRec.bottom = tempRec.top + sY

                ' Draw the drillHP
                Dim drillint As String = If(drillDepth < 10, "0" & drillDepth, CStr(drillDepth))
                initUI(UIEnum.UI_MENU_LOGIN)

                RenderTexture(Tex_UI(172).graphic.texture, X - 60, Y - 95, 0, 0, Tex_UI(172).graphic.texture.Size.X, Tex_UI(172).graphic.texture.Size.Y, Tex_UI(172).graphic.texture.Size.X, Tex_UI(172).graphic.texture.Size.Y)

                Dim St As Color = dfColor
                ' The bar is tinted red when the drill's DirStar equals its current Dir, and it
                ' keeps the default colour otherwise.
                If Player(MyIndex).DrillMod.DirStar = Player(MyIndex).DrillMod.Dir Then
                    St = ColorRGBA(255, 10, 10)
                End If
                ' The fill height is taken from tempRec.top, which was just set to the full
                ' texture height.
                RenderTexture(Tex_Bars(2), X - 27, Y - 85, 0, 0, BarWidth_GuiDrill, tempRec.top, BarWidth_GuiDrill, tempRec.top, St)
                DrawFonte(drillint, dfColor, rightAlign(drillint, X + 81, 1), Y - 87, , , False, 1)

                ' An extra panel with text 420 is drawn only for players below level 4.
                If Player(MyIndex).GetLevel() < 4 Then
                    RenderTexture(Tex_UI(67).graphic.texture, X - 62, Y - 140, 0, 33, 151, 49, 151, 49)
                    DrawFonte(GetText(420), dfColor, AlignCenter(GetText(420), X + 17, 7), Y - 131, , , False, 7)
                End If

                DrawFonte(PlayerMole.hp.ToString, dfColor, AlignCenter(PlayerMole.hp.ToString, X - 40, 1), Y - 73, , , False, 1)
            End If

            DrawFishingBar()

            DrawTrack(cBarSize)
        Catch ex As System.NullReferenceException

        End Try
    End Sub
#End Region

#Region "Frames"
    Public Function GetSpellIcon(ByVal Icon As Integer) As Integer
        ' An icon outside the valid range of graphic file set 12 returns 0.
        If NotValid(Icon, GraphicFiles(12).Max) Then Return 0
        Select Case Icon
            ' For these icons, the equipped weapon's Tool value can replace the icon, and a match
            ' returns at once. If the Tool matches none of these values, the icon falls through to
            ' the class check below unchanged, and the empty cases below also just fall through.
            Case 14, 16, 18, 20, 33, 34, 36, 38
                If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 4 Then Return 75
                If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 6 Then Return 82
                If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 5 Then Return 81
                If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 8 Then Return 96
            Case 15
            Case 17
            Case 19
            Case 35
            Case 37
        End Select

        ' Only characters of class 3 get these remaps, which depend on Selected being 2, 3 or 4.
        ' For example, icon 34 with Selected 4 returns 36, provided the weapon check above did not
        ' already return. Any other Selected value keeps the original icon.
        If CompareClass(MyIndex, 3) Then
            Select Case Icon
                Case 34
                    If Selected = 2 Then
                        Return 33
                    ElseIf Selected = 4 Then
                        Return 36
                    ElseIf Selected = 3 Then
                        Return 38
                    End If
                Case 35
                    If Selected = 2 Then
                        Return 8
                    ElseIf Selected = 4 Then
                        Return 37
                    ElseIf Selected = 3 Then
                        Return 124
                    End If
                Case 39
                    If Selected = 2 Then
                        Return 40
                    ElseIf Selected = 4 Then
                        Return 41
                    ElseIf Selected = 3 Then
                        Return 42
                    End If
                Case 93
                    If Selected = 2 Then
                        Return 94
                    ElseIf Selected = 4 Then
                        Return 126
                    ElseIf Selected = 3 Then
                        Return 125
                    End If
            End Select
        End If

        Return Icon
    End Function

    ''' <summary>
    ''' Draw the consumable items of the right of the hotbar
    ''' </summary>
    ''' <param name="consumable">Item</param>
    ''' <param name="position">Position where to draw</param>
    ''' <param name="color">Color and Alpha</param>
    Public Sub DrawHotbarConsumable(ByVal consumable As clsItem.InventorySlot, ByVal position As Vector2, ByVal color As Color)
        ' An id of 0 means there is no consumable, and nothing is drawn.
        If consumable.id > 0 Then
            DrawItemIcon(Item(consumable.id).Pic, Item(consumable.id).Int(16), position, color, New Vector2(24, 24), 0, Flip.Normal, True)
            ' The key label shows the HP quick key when the item's VitalMode(0) is positive, and
            ' the MP key otherwise. The label copies the alpha of the given colour, so it fades
            ' with the hotbar.
            DrawFonte(GetKeycodeName(IIf(Item(consumable.id).VitalMode(0) > 0, HotbarKeys.ControlHP, HotbarKeys.ControlMP)), ColorRGBA(255, 255, 255, color.A), position.x + 1, position.y - 4, , , , 1)
            ' The stack count is centred 14 pixels right of the icon and 10 pixels below its top.
            DrawFonte(consumable.value, color, AlignCenter(consumable.value, position.x + 14, 8), position.y + 10, , , , 8)
        End If
    End Sub


    ''' <summary>
    ''' Draw the normal hotbar
    ''' </summary>
    Public Sub DrawHotbar()
        Dim num As Integer, xO As Integer, yO As Integer, sy As Integer, sx As Integer, cColor As Color
        Dim i As Long
        Dim lastI As Long, spellicon As Integer, lTick As Long, sTick As Long
        Dim ScreenX As Integer, ScreenY As Integer
        Dim BScreenX As Integer, BScreenY As Integer
        Dim HoverUI As Boolean
        Dim alpha As Integer, cdAlpha As Integer
        Dim RestOfSpellTime As Integer
        ' This table holds one stack count per hotbar slot index and is filled by the inventory
        ' scan below. It is read when each inventory slot is drawn.
        Dim lastInventory(63) As UShort

        Dim selectedPotionHP As clsItem.InventorySlot = New clsItem.InventorySlot
        Dim selectedPotionMP As clsItem.InventorySlot = New clsItem.InventorySlot
        Dim pathToHotkeys As String = $"{GetAppPath()}\data files\KeyCode.ini"

        ' In demo mode the hotbar is drawn only when debug is enabled.
        If ServerOption.Demo AndAlso
           Not Options.Debug Then Exit Sub

        If Not Player(MyIndex).IsAlive Then Exit Sub

        Try
            ' This view switch is undone by the SetGameView(False, ...) call after the Try block.
            ' Both catch blocks let the code reach that call.
            SetGameView(True, GetScreenView(UIEnum.HOTBAR))

            ScreenX = GetPlayerX(MyIndex)
            ' This is the player's position on screen in zoomed pixels, and it is tested below
            ' against the hotbar's screen rectangle.
            ScreenX = ScreenX * (32 * GameZoom) - TileView.left * (32 * GameZoom) - Camera.Left
            ScreenY = GetPlayerY(MyIndex) * (32 * GameZoom) - TileView.top * (32 * GameZoom) - Camera.Top
            With GUIWindow(2)
                ' When window 2 is marked Zoom, the stored position is divided by ScreenZoom so
                ' that it matches the game view set above.
                If .Zoom Then
                    BScreenX = ((GetUIPos(UIEnum.HOTBAR).X) / ScreenZoom)
                    BScreenY = ((GetUIPos(UIEnum.HOTBAR).Y) / ScreenZoom)
                Else
                    BScreenX = GetUIPos(UIEnum.HOTBAR).X
                    BScreenY = GetUIPos(UIEnum.HOTBAR).Y
                End If

                ' When the player stands under the hotbar area, the whole bar fades to alpha 50 so
                ' the character stays visible.
                If IsTriggerBox(New Vector2(ScreenX, ScreenY),
                                GetUIPos(UIEnum.HOTBAR),
                                New Vector2(CInt(.Width * ScreenZoom), CInt(.Height * ScreenZoom)), False) Then
                    HoverUI = True
                    cColor = ColorRGBA(255, 255, 255, 50)
                    alpha = 50
                Else
                    cColor = dfColor
                    alpha = 255
                End If
            End With

            DrawGUIBars(BScreenX,
                        BScreenY,
                        HoverUI)

            'background
            RenderTexture(Tex_UI(21).graphic.texture, BScreenX, BScreenY, , , 351, 105, 351, 105, cColor)

            ' draw hotbar
            sx = 32 : sy = 32
            Dim addSlots As Integer
            Dim hotbarIndex As Integer
            ' Each page holds 16 slots, so page p starts at slot p * 16. For example, selected 2
            ' covers slots 32 to 47.
            If (CPlayer.hotbar.selected + 1) > 1 Then
                addSlots = ((CPlayer.hotbar.selected + 1) - 1) * 16 'Moved to 16 spaces in the full hotbar
            Else
                addSlots = 0
            End If

            For i2 As Integer = 1 To 49
                ' Only stackable items are considered, both for the quick consumables and for the
                ' slot counts.
                If Not Item(PlayerInv(i2).id).Stackable Then Continue For

                ' The first type-17 item found with VitalMode(0) positive becomes the HP
                ' consumable, and the first with VitalMode(1) positive becomes the MP one. A
                ' single item can fill both.
                If Item(PlayerInv(i2).id).Type = 17 Then
                    If Item(PlayerInv(i2).id).VitalMode(0) > 0 Then
                        If selectedPotionHP.id = 0 Then
                            selectedPotionHP.Set(PlayerInv(i2).id, PlayerInv(i2).value)
                        End If
                    End If

                    If Item(PlayerInv(i2).id).VitalMode(1) > 0 Then
                        If selectedPotionMP.id = 0 Then
                            selectedPotionMP.Set(PlayerInv(i2).id, PlayerInv(i2).value)
                        End If
                    End If
                End If

                For h = addSlots To ((16 * (CPlayer.hotbar.selected + 1)) - 1) 'New 16 slots
                    If CPlayer.hotbar.allHotbar(h).type <> PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.inventory Then Continue For
                    ' Inventory hotbar slots store the item id in .slot. When the same item sits
                    ' in several inventory slots, each match overwrites the count, so the stack in
                    ' the highest-numbered inventory slot is the one shown.
                    If PlayerInv(i2).id = CPlayer.hotbar.allHotbar(h).slot Then
                        lastInventory(h) = PlayerInv(i2).value
                    End If
                Next
            Next

            If selectedPotionHP.id > 0 Then
                ' The two consumables sit between the left and right slot groups, at x offsets 139
                ' and 189.
                DrawHotbarConsumable(selectedPotionHP.Copy, New Vector2(BScreenX + 139, BScreenY), cColor)
            End If

            If selectedPotionMP.id > 0 Then
                DrawHotbarConsumable(selectedPotionMP.Copy, New Vector2(BScreenX + 189, BScreenY), cColor)
            End If

            yO = 0
            For hotbarIndex = addSlots To ((16 * (CPlayer.hotbar.selected + 1)) - 1) 'New 16 slots
                ' yO is the slot's position on the page, from 1 to 16, and sx is reused as the
                ' row's y offset.
                yO += 1

                Select Case yO
                    Case 1 To 4
                        ' Positions 1 to 4 and 5 to 8 both give x values of 4, 38, 72 and 106, on
                        ' rows 19 and 54. Positions 9 to 16 give 213, 247, 281 and 315 on the same
                        ' two rows, so each side forms a 4 by 2 block.
                        xO = (yO - 1) * 34 + 4
                        sx = 19
                    Case 5 To 8
                        xO = (yO - 1) * 34 - 132
                        sx = 54
                    Case 9 To 12
                        xO = (yO - 1) * 34 - 59
                        sx = 19
                    Case 13 To 16
                        xO = (yO - 1) * 34 - 195
                        sx = 54
                End Select

                With CPlayer.hotbar.allHotbar(hotbarIndex)
                    Select Case .type
                        Case PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.inventory
                            If Not String.IsNullOrEmpty(Item(.slot).Name) Then
                                If Item(.slot).Pic > 0 Then
                                    'Check and change the image if it is a scroll
                                    If Item(.slot).Type = 34 Then
                                        RestOfSpellTime = Spell(Item(.slot).Data1).Icon
                                        ' While the artifact cooldown is running, spellicon = (now
                                        ' - end) / CDTime * 32 in seconds, which is negative. For
                                        ' a CDTime of 10 with 5 seconds left it is -16, and it is
                                        ' clamped at -32.
                                        If Item(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Type = 34 AndAlso MyPlayer.cooldown.inventory.artifactTime > GetTickCount() Then
                                            lTick = Spell(MyPlayer.cooldown.inventory.artifactSpellId).CDTime
                                            sTick = MyPlayer.cooldown.inventory.artifactTime

                                            If lTick > 0 Then
                                                spellicon = (((GetTickCount() / 1000) - (sTick / 1000)) / 32 / (lTick / 32)) * 32
                                                If spellicon < -32 Then spellicon = -32
                                            End If

                                            cdAlpha = 0
                                            ' A red copy of the icon goes underneath, and the
                                            ' QuadVector of 32 + spellicon for the icon drawn over
                                            ' it shrinks as the remaining time grows.
                                            RenderTexture(Tex_SpellIcon(RestOfSpellTime), BScreenX + xO, BScreenY + sx, , , 32, 32, 32, 32, ColorRGBA(255, 0, 0, alpha))
                                        Else
                                            cdAlpha = 255
                                            spellicon = 0
                                        End If

                                        DrawSpellIcon(RestOfSpellTime, New Vector2(BScreenX + xO, BScreenY + sx), ColorRGBA(255, 255, 255, alpha), , , New QuadVector(32, 32 + spellicon, 32, 32 + spellicon))
                                    Else
                                        DrawItemIcon(CPlayer.hotbar.allHotbar(hotbarIndex).slot, New Vector2(BScreenX + xO, BScreenY + sx - 2), cColor)
                                    End If

                                    If Item(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Stackable Then
                                        ' Stackable items display the stack count gathered by the
                                        ' inventory scan for this slot index.
                                        num = lastInventory(hotbarIndex)
                                        DrawFonte(num.ToString, ColorRGBA(255, 255, 255, cColor.A), AlignCenter(num.ToString, BScreenX + xO + 19, 8), BScreenY + sx + 16, , , , 8)
                                    End If
                                End If
                            End If
                        Case PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.spell
                            If Len(Spell(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Name) > 0 Then
                                If Spell(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Icon > 0 Then
                                    ' The spell's index in PlayerSpells is found by scanning
                                    ' entries 1 to 42, and that index selects its SpellCD entry.
                                    For i = 1 To 42
                                        If PlayerSpells(i).Spell > 0 Then
                                            If PlayerSpells(i).Spell = CPlayer.hotbar.allHotbar(hotbarIndex).slot Then
                                                cdAlpha = 0
                                                sTick = 0
                                                lTick = 0
                                                If SpellCD(i).CDTimer > 0 Then
                                                    If Spell(PlayerSpells(i).Spell).Type = 5 Then
                                                        ' Type-5 spells measure their cooldown from the
                                                        ' attack timer, using the weapon's Speed plus Ping
                                                        ' divided by 1000. Every other spell uses its CDTime
                                                        ' and its own CDTimer.
                                                        lTick = ((Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Speed + Ping) / 1000)
                                                        sTick = Player(MyIndex).timer.attacking
                                                    Else
                                                        lTick = Spell(PlayerSpells(i).Spell).CDTime
                                                        sTick = SpellCD(i).CDTimer
                                                    End If


                                                    If lTick > 0 Then
                                                        ' spellicon is the elapsed fraction of the cooldown
                                                        ' scaled to 32 pixels. For a CDTime of 8 with 2
                                                        ' seconds elapsed it is 8, type-5 spells add 9 more,
                                                        ' and values above 32 are clamped before drawing.
                                                        spellicon = (((GetTickCount() / 1000) - (sTick / 1000)) / 32 / (lTick / 32)) * 32
                                                        If Spell(PlayerSpells(i).Spell).Type = 5 Then spellicon = spellicon + 9
                                                    End If
                                                Else
                                                    cdAlpha = 255
                                                End If

                                                'check and change the skill icon
                                                lastI = GetSpellIcon(IIf(lTick > 0, SpellCD(i).Icon, Spell(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Icon))

                                                If lTick > 0 Then
                                                    'Draw the spell and if you put his CD frame
                                                    RenderTexture(Tex_SpellIcon(lastI), BScreenX + xO, BScreenY + sx, , , 32, 32, 32, 32, ColorRGBA(255, cdAlpha, cdAlpha, alpha))
                                                    If spellicon > 32 Then spellicon = 32 'check CD if all the way through
                                                    DrawSpellIcon(lastI, New Vector2(BScreenX + xO, BScreenY + sx), ColorRGBA(255, 255, 255, alpha), Spell(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Bool(1), , New QuadVector(32, 0 + spellicon, 32, 0 + spellicon))
                                                Else
                                                    'Draw the spell without his cd frame
                                                    DrawSpellIcon(lastI, New Vector2(BScreenX + xO, BScreenY + sx), ColorRGBA(255, cdAlpha, cdAlpha, alpha), Spell(CPlayer.hotbar.allHotbar(hotbarIndex).slot).Bool(1), , Nothing)
                                                End If

                                                'draw the additional information drilling and shield timer
                                                If Spell(PlayerSpells(i).Spell).Type = 11 Then
                                                    DrawFonte(PlayerMole.hp.ToString, ColorRGBA(255, 255, 255, cColor.A), AlignCenter(PlayerMole.hp.ToString, BScreenX + xO + 19, 8), BScreenY + sx + 16, , , , 8)
                                                ElseIf Spell(PlayerSpells(i).Spell).Type = 6 Then
                                                    DrawFonte(Player(MyIndex).MagicShield.HP.ToString, ColorRGBA(255, 255, 255, cColor.A), AlignCenter(Player(MyIndex).MagicShield.HP.ToString, BScreenX + xO + 19, 8), BScreenY + sx + 16, , , , 8)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                    End Select
                    ' Key labels follow the slot's page position and map to HotbarKeys 8 through
                    ' 23, so every page shows the same keys.
                    DrawFonte(GetKeycodeName(CType(7 + yO, HotbarKeys)), ColorRGBA(255, 255, 255, alpha), BScreenX + xO + 1, BScreenY + sx - 4, , , , 1)

                End With

            Next

            'Jump to next page Button
            RenderTexture(Tex_UI(39).graphic.texture,
                          BScreenX + (349 - Tex_UI(39).graphic.texture.Size.X),
                          BScreenY + 3, , ,
                          Tex_UI(39).graphic.texture.Size.X,
                          Tex_UI(39).graphic.texture.Size.Y,
                          Tex_UI(39).graphic.texture.Size.X,
                          Tex_UI(39).graphic.texture.Size.Y, cColor)

            'Draw Page Array Hotbar 1-4 / 5-8 / 9-12 / 13-16
            RenderTexture(Tex_UI(39).graphic.texture,
                          BScreenX + ((349) + 2 - (Tex_UI(39).graphic.texture.Size.X)) + (15 * CPlayer.hotbar.selected),
                          BScreenY + 3,
                          (2 + (15 * CPlayer.hotbar.selected)), 0,
                          13,
                          13, 13,
                          13,
                          New Color(getColor.Yellow.R, getColor.Yellow.G, getColor.Yellow.B, cColor.A))

            ' Buttons of window 2 up to index 50 are drawn at alpha 255, so they do not fade with
            ' the hover alpha.
            DrawButtonByWindow(2, 50, 255)

        Catch ex As NullReferenceException
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

        ' This call restores the view switched at the top, and it runs after either catch block.
        SetGameView(False, GetScreenView(UIEnum.HOTBAR))

    End Sub
#End Region

#Region "High Frames"
    ''' <summary>
    ''' Draw the complet buff and debuff frame
    ''' </summary>
    Public Sub DrawBuffs()
        Dim sTmp As Integer
        Dim sBuffCount As Integer, ColorTmp As Color
        Dim t As Integer
        ' Index 0 of these arrays is never used, and server-wide buffs are stored from index 1.
        Dim TextureArray(22) As Long
        Dim TimeArray(22) As Long
        Dim TextArray(22) As String
        Dim grayScale(22) As Boolean
        Dim active As Boolean = True


        Try
            ' In demo mode the method returns before SetGameView is called, so no view has to be
            ' restored.
            If ServerOption.Demo = True Then Exit Sub

            'place nameing of ui's
            SetGameView(True, ScreenZoom)

            ' The cases are visited from 22 down to 1, so the highest-numbered active case takes
            ' the first, rightmost slot. A mode counts as active when its Value is above 1.
            For i As Integer = UBound(TextureArray) To 1 Step -1
                Select Case i
                    Case 1
                        If ServerOption.Mode(0).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 48
                            ' An active world blessing of the matching type gives no timer, so no
                            ' countdown is drawn for that icon.
                            If WorldBless.Active And WorldBless.Type = 0 Then
                                grayScale(sBuffCount) = False
                            Else
                                TimeArray(sBuffCount) = ServerOption.Mode(0).Timer
                                grayScale(sBuffCount) = True
                            End If
                        End If
                    Case 2
                        If ServerOption.Mode(1).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 50
                            TimeArray(sBuffCount) = ServerOption.Mode(1).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 3
                        If ServerOption.Mode(2).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 49

                            ' On Tuesdays this entry has a timer of 0, so its icon is drawn
                            ' without a countdown.
                            If Not Now.DayOfWeek = DayOfWeek.Tuesday Then
                                TimeArray(sBuffCount) = ServerOption.Mode(2).Timer
                                grayScale(sBuffCount) = True
                            Else
                                TimeArray(sBuffCount) = 0
                            End If
                        End If
                    Case 4
                        If ServerOption.Mode(3).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 47
                            TimeArray(sBuffCount) = ServerOption.Mode(3).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 5
                        If Party.Leader > 0 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 78
                            ' The party entry shows a bonus text in place of a timer.
                            TextArray(sBuffCount) = GetPartyBonus()
                        End If
                    Case 6
                        If ServerOption.Mode(4).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 79
                            TimeArray(sBuffCount) = ServerOption.Mode(4).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 7
                        If ServerOption.Mode(5).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 80

                            If Not Now.DayOfWeek = DayOfWeek.Tuesday Then
                                TimeArray(sBuffCount) = ServerOption.Mode(5).Timer
                                grayScale(sBuffCount) = True
                            Else
                                TimeArray(sBuffCount) = 0
                            End If
                        End If
                    Case 8
                        If ServerOption.Mode(6).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 84
                            TimeArray(sBuffCount) = ServerOption.Mode(6).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 9
                        If Player(MyIndex).timer.hide > 0 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 86
                            TimeArray(sBuffCount) = Player(MyIndex).timer.hide
                        End If
                    Case 10
                        If Player(MyIndex).Trap.Spell > 0 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 87
                            TimeArray(sBuffCount) = Player(MyIndex).Trap.Duration
                        End If
                    Case 11
                        If ServerOption.Mode(7).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 91
                            TimeArray(sBuffCount) = ServerOption.Mode(7).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 12
                        If ServerOption.Mode(9).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 97
                            TimeArray(sBuffCount) = ServerOption.Mode(9).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 13
                        If ServerOption.Mode(8).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 98
                            TimeArray(sBuffCount) = ServerOption.Mode(8).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 14
                        If StunDuration > 0 Then
                        End If
                    Case 15
                        If ServerOption.Mode(11).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 49
                            If WorldBless.Active And WorldBless.Type = 11 Then
                                grayScale(sBuffCount) = False
                            Else
                                TimeArray(sBuffCount) = ServerOption.Mode(11).Timer
                                grayScale(sBuffCount) = True
                            End If
                        End If
                    Case 16
                        If ServerOption.Mode(13).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 161

                            If WorldBless.Active And WorldBless.Type = 13 Then
                                grayScale(sBuffCount) = False
                            Else
                                TimeArray(sBuffCount) = ServerOption.Mode(13).Timer
                                grayScale(sBuffCount) = True
                            End If
                        End If
                    Case 17
                        If ServerOption.Mode(14).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 162

                            If WorldBless.Active And WorldBless.Type = 14 Then
                                grayScale(sBuffCount) = False
                            Else
                                grayScale(sBuffCount) = True
                                TimeArray(sBuffCount) = ServerOption.Mode(14).Timer
                            End If
                        End If
                    Case 18
                        If ServerOption.Mode(12).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 160

                            If WorldBless.Active And WorldBless.Type = 12 Then
                                grayScale(sBuffCount) = False
                            Else
                                grayScale(sBuffCount) = True
                                TimeArray(sBuffCount) = ServerOption.Mode(12).Timer
                            End If
                        End If
                    Case 19
                        If ServerOption.Mode(19).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 144
                            TimeArray(sBuffCount) = ServerOption.Mode(19).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case 20
                        If ServerOption.Mode(15).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 158

                            If WorldBless.Active And WorldBless.Type = 15 Then
                                grayScale(sBuffCount) = False
                            Else
                                grayScale(sBuffCount) = True
                                TimeArray(sBuffCount) = ServerOption.Mode(15).Timer
                            End If
                        End If
                    Case 21
                        If ServerOption.Mode(16).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 159

                            If WorldBless.Active And WorldBless.Type = 16 Then
                                grayScale(sBuffCount) = False
                            Else
                                grayScale(sBuffCount) = True
                                TimeArray(sBuffCount) = ServerOption.Mode(16).Timer
                            End If
                        End If
                    Case 22
                        If ServerOption.Mode(10).Value > 1 Then
                            sBuffCount += 1
                            TextureArray(sBuffCount) = 163
                            TimeArray(sBuffCount) = ServerOption.Mode(10).Timer
                            grayScale(sBuffCount) = True
                        End If
                    Case Else
                        Continue For
                End Select
            Next

            ' Only 15 positions are drawn, so collected server buffs beyond 15 are not shown.
            For i As Integer = 1 To 15

                'Check if there are buffs to render to the left
                If sBuffCount > 0 AndAlso i <= sBuffCount Then

                    ' Server buffs run leftward from window 44's x position, which is divided by
                    ' the zoom rounded to a whole number. Each one steps 36 pixels, and a 32-pixel
                    ' icon leaves a 4-pixel gap.
                    sTmp = (getScreenPositionX(44) / Convert.ToByte(ScreenZoom)) - (i * 36)

                    If TimeArray(i) > 0 Then
                        ' Timer entries are tick deadlines. With 5 seconds or less remaining, the
                        ' icon turns semitransparent whenever menuShowLine is "l".
                        If (TimeArray(i) - GetTickCount) > 5000 Then
                            ColorTmp = dfColor
                        Else
                            ColorTmp = IIf(menuShowLine = "l", ColorRGBA(255, 255, 255, 200), dfColor)
                        End If
                    Else
                        ColorTmp = dfColor
                    End If

                    RenderTexture(Tex_SpellIcon(TextureArray(i)), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)

                    If Not String.IsNullOrEmpty(TextArray(i)) Then
                        DrawFonte($"+{TextArray(i)}", dfColor, sTmp, 22, , , , 8)
                    End If

                    'draw time
                    If TimeArray(i) > 0 Then
                        ' Remaining whole seconds are computed by flooring, so 125,400 ms left
                        ' gives 125.
                        t = Int((TimeArray(i) - GetTickCount) / 1000)
                        If Not t < 0 Then
                            ' Matching against active (True) means grayScale picks the format:
                            ' formatMinutes centred under the icon when True, and raw seconds when
                            ' False.
                            Select Case grayScale(i)
                                Case active

                                    DrawFonte(formatMinutes(t), dfColor, AlignCenter(formatMinutes(t), (sTmp + 18), 8), 24, , , False, 8)

                                Case Else
                                    DrawFonte(t.ToString, dfColor, sTmp + 1, 24, , , False, 1)

                            End Select
                        End If
                    End If
                End If

                'player bufs
                sTmp = ScreenWidth - GUIWindow(44).Width - ((i + sBuffCount) * 36)

                'draw border if timer > 0
                If PlayerBuffs(i).Timer > 0 Then
                    ' A player buff blinks once its Timer is 5 or less, which is compared without
                    ' conversion to ticks.
                    If PlayerBuffs(i).Timer > 5 Then
                        ColorTmp = dfColor
                    Else
                        ColorTmp = IIf(menuShowLine = "l", ColorRGBA(255, 255, 255, 200), dfColor)
                    End If

                    ' Buff types 9, 10, 13 and 7 use fixed spell icons, and every other type uses
                    ' the icon of its spellId.
                    Select Case PlayerBuffs(i).Type
                        Case 9 'doublecash
                            RenderTexture(Tex_SpellIcon(2), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)

                        Case 10 'doubleexp
                            RenderTexture(Tex_SpellIcon(3), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)

                        Case 13 'Treasure Hunter
                            RenderTexture(Tex_SpellIcon(1), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)

                        Case 7 'tnl
                            RenderTexture(Tex_SpellIcon(5), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)

                        Case Else
                            RenderTexture(Tex_SpellIcon(Spell(PlayerBuffs(i).spellId).Icon), sTmp, 5, , , 32, 32, 32, 32, ColorTmp)
                    End Select

                    DrawFonte(PlayerBuffs(i).Timer, dfColor, sTmp + 1, 24, , , False, 1)

                End If

            Next
        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try

        SetGameView(False, ScreenZoom)

    End Sub
#End Region

#Region "Functions"
    Public Function CanShowMinimap() As Boolean

        ' A missing minimap texture or a forced close both hide the minimap, whatever showMiniMap
        ' says.
        If IsNothing(Tex_UI(25).graphic.texture) Then Return False
        If forceCloseMinimap Then Return False

        Return showMiniMap
    End Function
#End Region

#Region "Input"
    Public Sub Input_Hotbar(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim handled As Boolean

        ' A Handle of 1 means mouse down and 2 means mouse up, and myButton is 1 for the left
        ' button and 2 for the right.
        Select Case Handle
            Case 1 'Mouse down
                ' The slot is cleared only when none of window 2's buttons took the press. The
                ' right click must also be made without Shift over a slot, since IsHotbarSlot
                ' returns -1 off the slots.
                If Not HandleMouseDownByWindow(2, 50, 0) Then
                    Select Case myButton
                        Case 2 'Right button
                            If Not ShiftDown Then 'clear item
                                Dim I As SByte

                                I = IsHotbarSlot(GlobalX, GlobalY)
                                If I <> -1 Then
                                    'Send the packet to the server
                                    SendHotbarChange(I)
                                End If
                            End If
                    End Select
                End If
            Case 2 'Mouse up
                If myButton = 1 Then 'Left button

                    ' Each button of window 2 is offered the release. A return value from
                    ' button(1) to button(3), or equal to button(4), sets the page to x - 1, and
                    ' the loop stops at the first button that handles it.
                    For x = 1 To 50
                        Select Case HandleMouseUpByWindow(2, x, handled)
                            Case GUIWindow(2).button(1) To GUIWindow(2).button(3), GUIWindow(2).button(4)
                                CPlayer.hotbar.selected = x - 1
                        End Select

                        If handled Then Exit For
                    Next

                    Dim I As SByte

                    ' The drop slot is taken from the release position, and an inventory drag
                    ' takes precedence over a spell drag.
                    I = IsHotbarSlot(GlobalX, GlobalY)

                    If DragInvSlotNum > 0 Then 'From Inventory
                        ' Dropping a type-17 item while tutorial step 26 is active completes that
                        ' step.
                        If tutorialIndex = 26 And Item(PlayerInv(DragInvSlotNum).id).Type = 17 Then ClearTutorial()
                        SendHotbarChange(I, PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.inventory, DragInvSlotNum)
                        ' The drag state is cleared after sending, so the next release does not
                        ' send the change again.
                        DragInvSlotNum = 0

                    ElseIf DragSpell > 0 Then 'From spells
                        ' Dropping a spell during tutorial step 7 or 27 completes that step before
                        ' the change is sent.
                        If tutorialIndex = 7 Or tutorialIndex = 27 Then ClearTutorial()
                        SendHotbarChange(I, PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.spell, DragSpell)
                        DragSpell = 0

                    End If
                End If
        End Select
    End Sub
#End Region

End Module

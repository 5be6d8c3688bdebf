' Draws and handles input for a paged card-collection window (bestiary): a grid of owned cards for
' the current page, and a detail panel for the selected card with its art, name, a scrollable list
' of non-currency drop items, an animated NPC preview and a short stat list. The module-level
' CardPage, CardSelectedIndex and CardScroll are written by Input_Card and read by the drawing and
' hit-test routines. Because of this, DrawUI_Bestiary and IsInvCard place the grid the same way,
' and DrawUI_BestiaryDesc and IsBestiaryCard place the drop icons the same way. The hit tests work
' in screen units scaled by ScreenZoom, while drawing uses unscaled offsets.
Imports System.Threading

Module modUI_Card
    ''' <summary>
    ''' CardSelectedIndex indexes Card() for the detail panel and is set from a clicked grid slot.
    ''' CardScroll is how many leading drop entries are skipped in the drop list. CardItemDesc holds
    ''' the drop item under the mouse, or 0.
    ''' </summary>
    Public CardSelectedIndex As Integer, CardScroll As Byte, CardItemDesc As Integer
    ''' <summary>
    ''' Pages are 1-based; page p covers slots (p-1)*42+1 through p*42, so page 2 covers 43 to 84.
    ''' </summary>
    Public CardPage As Byte = 1
    Public Const MaxCardPage As Integer = 2
    Public Const CardPerPage As Byte = 42

    Public Const CardDropOffsetY As Byte = 6
    Public Const CardDropOffsetX As Byte = 4
    ''' <summary>
    ''' Eight drop icons per row in DrawUI_BestiaryDesc; IsBestiaryCard repeats the same 8 columns
    ''' and spacing as literals.
    ''' </summary>
    Public Const CardDropColumns As Byte = 8
    ''' <summary>
    ''' Grid geometry: a cell is 32 wide plus CardOffsetX, giving a 37 px horizontal stride, and 48
    ''' high plus CardOffsetY, giving a 49 px vertical stride. With 7 columns, a 42-card page fills
    ''' 6 rows.
    ''' </summary>
    Public Const CardTop As Byte = 39
    Public Const CardLeft As Byte = 10
    Public Const CardOffsetY As Byte = 1
    Public Const CardOffsetX As Byte = 5
    Public Const CardColumns As Byte = 7

    ''' <summary>
    ''' Number of drop entries visible at once; entry i is shown when CardScroll &lt; i &lt;=
    ''' CardScroll + 7.
    ''' </summary>
    Public Const MaxCardDescList As Byte = 7

    ''' <summary>
    ''' Draws the background, page number and title even outside the game, then the owned cards of
    ''' the current page, then the detail panel.
    ''' </summary>
    Sub DrawUI_Bestiary(ByVal x As Integer, y As Integer, Size As Vector2)
        ' The background is drawn at its texture's full width but at the caller's Size.y height,
        ' and only when graphic group 16 has entries.
        If GraphicFiles(16).Max > 0 Then
            RenderTexture(Tex_UI(58).graphic.texture, x, y, 0, 0, Tex_UI(58).graphic.texture.Size.X, Size.y, Tex_UI(58).graphic.texture.Size.X, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End If

        DrawFonte(CardPage.ToString, dfColor, AlignCenter(CardPage.ToString, x + 142, 1), y + 337, 0, GameWindow, False, 1, 0, 0, 1)

        DrawUITitle(UIEnum.BESTIARY, New Vector2(CInt(x - Tex_UI(58).graphic.texture.Size.X / 2 - 20), y), Lang.Custom, Nothing, 4)

        ' The grid and detail panel read in-game tables (PlayerCards, Card, Npc), so drawing stops
        ' here outside the game.
        If Not InGame Then Exit Sub

        Dim CardSlot As Integer, startSlot As Integer = 1

        ' For page 3, startSlot = 2*42+1 = 85 and the loop runs to 126.
        If CardPage > 1 Then startSlot = ((CardPage - 1) * CardPerPage) + 1

        For CardSlot = startSlot To CardPerPage * CardPage
            ' Only owned cards (level above 0) with an icon are drawn. Position comes from the
            ' slot number, not from a count of drawn cards, so unowned slots leave gaps.
            If (PlayerCards(CardSlot).Level > 0) Then
                If (Card(CardSlot).Icon > 0) Then
                    'Make it so npcs which don't have images doesn't show either. If no image does not exist for the npc, the game breaks.
                    If Npc(Card(CardSlot).Num).int(NpcTowerConst.Sprite) > GraphicFiles(4).Max Then
                        Continue For
                    End If

                    ' CardColumn holds the y coordinate and CardRow the x coordinate. The
                    ' zero-based offset in the page is CardSlot - startSlot. For slot 52 on page
                    ' 2, the offset is 9, which gives row 1 and column 2, so the card is at y + 39
                    ' + 49 and x + 10 + 74.
                    Dim CardColumn As Integer = y + CardTop + ((CardSlot - (startSlot - 1) - 1) \ CardColumns) * (CardOffsetY + 48)
                    Dim CardRow As Integer = x + CardLeft + ((CardSlot - (startSlot - 1) - 1) Mod CardColumns) * (CardOffsetX + 32)

                    ' The frame comes from a horizontal strip of 36x48 cells, using cell Icon-1;
                    ' Icon 3 starts at source x 72.
                    RenderTexture(Tex_Misc(22), CardRow, CardColumn, 36 * (Card(CardSlot).Icon - 1), 0, 36, 48, 36, 48, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ' The portrait is inset 3 px into the frame and shows a 30x42 region of the
                    ' NPC texture, starting at the card's Offset.
                    DrawNpcPortrait(Npc(Card(CardSlot).Num).int(NpcTowerConst.Sprite), New Vector2(CardRow + 3, CardColumn + 3), Card(CardSlot).Offset.Copy, New Vector2(30, 42))

                End If
            End If
        Next

        DrawUI_BestiaryDesc(x, y)
    End Sub

    ''' <summary>
    ''' Copies a rectangle of the NPC texture, starting at spriteOffset, to spritePosition; sprite
    ''' numbers rejected by NotValid against GraphicFiles(4).Max draw nothing.
    ''' </summary>
    Sub DrawNpcPortrait(sprite As UShort, spritePosition As Vector2, spriteOffset As Vector2, spriteSize As Vector2)
        If NotValid(sprite, GraphicFiles(4).Max) Then Exit Sub

        RenderTexture(Tex_Npc(sprite), spritePosition.x, spritePosition.y, spriteOffset.x, spriteOffset.y, spriteSize.x, spriteSize.y, spriteSize.x, spriteSize.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    ''' <summary>
    ''' Animates an NPC sprite from the shared NpcWalk timer. The sheet is treated as 4 rows, with a
    ''' column count derived from the frame height.
    ''' </summary>
    Sub DrawNpcWalk(sprite As UShort, pos As Vector2, Optional npcZoom As Integer = 0, Optional npcIdle As Boolean = False, Optional npcStatic As Boolean = False)
        Dim ReverseValue As Boolean = True

        If Not NotValid(sprite, GraphicFiles(4).Max) AndAlso Not IsNothing(pos) Then
            Dim frameCount As Byte, npcMove As Vector2, rect As Rectangle

            Dim spriteLeft As Long = Timer(tmr.NpcWalk)

            ' Columns = width / (height/4); a 192x256 sheet has 64 px rows and 3 columns.
            npcMove = New Vector2(Tex_Npc(sprite).Size.X / (Tex_Npc(sprite).Size.Y / 4), 4)

            ' The timer value picks frames 1,2,3,2 over 0–249, 250–499, 500–749 and 750–999; any
            ' other value falls back to frame 1.
            frameCount = 1
            If spriteLeft < 500 And spriteLeft >= 250 Then
                frameCount = 2
            End If
            If spriteLeft < 750 And spriteLeft >= 500 Then
                frameCount = 3
            End If
            If spriteLeft < 1000 And spriteLeft >= 750 Then
                frameCount = 2
            End If

            ' The frame's x is frameCount times the frame width, and its y is the top row.
            rect = GetNpcRec(Tex_Npc(sprite), frameCount, npcMove)

            ' Sheets whose frames are 96 px tall are shifted 16 px up and left.
            If (Tex_Npc(sprite).Size.Y / 4) = 96 Then
                pos.x -= 16
                pos.y -= 16
            End If

            ' Outside the game, the frame is taken from the third row (source y = height/4*2) and
            ' given a doubled size.
            If Not InGame Then
                RenderTexture(Tex_Npc(sprite), pos.x, pos.y, rect.X, (Tex_Npc(sprite).Size.Y / 4) * 2, rect.Width * 2, rect.Height * 2, rect.Width, rect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            Else
                ' npcZoom is a percentage added to the frame size; 50 scales it by 1.5.
                If npcZoom > 0 Then
                    RenderTexture(Tex_Npc(sprite), pos.x, pos.y, rect.X, rect.Y, rect.Width * (1 + (npcZoom * 0.01)), rect.Height * (1 + (npcZoom * 0.01)), rect.Width, rect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                Else
                    ' These two sprite numbers get fixed position shifts. 258 is doubled, and 377
                    ' is drawn from the sheet origin with 58 px removed from its height.
                    If sprite = 258 Then
                        RenderTexture(Tex_Npc(sprite), pos.x - 50, pos.y - 72, rect.X, rect.Y, rect.Width * 2, rect.Height * 2, rect.Width, rect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ElseIf sprite = 377 Then
                        RenderTexture(Tex_Npc(sprite), pos.x - 47, pos.y - 24, 0, 0, rect.Width, rect.Height - 58, rect.Width, rect.Height - 58, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    Else
                        ' npcIdle True matches ReverseValue. It then draws fixed 64x64 cells from
                        ' the top row at x = (frameCount-1)*64, regardless of the computed frame
                        ' size. Otherwise a static NPC shows its first cell, and others show the
                        ' walk frame.
                        Select Case npcIdle
                            Case Is = ReverseValue
                                RenderTexture(Tex_Npc(sprite), pos.x, pos.y, (frameCount - 1) * 64, 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Case Else
                                If npcStatic Then
                                    RenderTexture(Tex_Npc(sprite), pos.x, pos.y, 0, 0, rect.Width, rect.Height, rect.Width, rect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                Else
                                    RenderTexture(Tex_Npc(sprite), pos.x, pos.y, rect.X, rect.Y, rect.Width, rect.Height, rect.Width, rect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits the texture into Row.x columns and Row.y rows, and returns column Anim of the top
    ''' row; a 192x256 texture with Row (3,4) and Anim 2 gives (128,0,64,64). A zero count makes the
    ''' Integer conversion fail, which is logged and leaves the default rectangle.
    ''' </summary>
    Function GetNpcRec(ByVal Texture As SFML.Graphics.Texture, ByVal Anim As Byte, ByVal Row As Vector2) As Rectangle
        Try
            Dim SpriteWidth, SpriteHeight As Integer

            SpriteWidth = Texture.Size.X / Row.x
            SpriteHeight = Texture.Size.Y / Row.y

            GetNpcRec = New Rectangle(Anim * SpriteWidth, 0 * SpriteHeight, SpriteWidth, SpriteHeight)

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Only while the bestiary is the clicked window, this draws a tooltip for the drop icon under
    ''' the mouse, 16 px below-right of the pointer and divided by ScreenZoom into UI units.
    ''' </summary>
    Sub DrawInventoryCardDesc()
        If ClickOnGUI = UIEnum.BESTIARY Then
            CardItemDesc = IsBestiaryCard(GlobalX, GlobalY)

            If CardItemDesc > 0 Then
                DrawItemDescription(CardItemDesc, (GlobalX + 16) / ScreenZoom, (GlobalY + 16) / ScreenZoom, 0, 0, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the detail panel for Card(CardSelectedIndex) to the right of the bestiary window;
    ''' positions here must stay in step with IsBestiaryCard.
    ''' </summary>
    Sub DrawUI_BestiaryDesc(X As Integer, Y As Integer)
        If Not GUIWindow(UIEnum.BESTIARY).Visible Then Exit Sub

        ' The drop icons sit at a further 16 + 27 px, so their x offset from the window totals
        ' 125. IsBestiaryCard uses the same 125, scaled.
        Dim CardDescXOffset As Integer = X + GUIWindow(10).Width + 82
        Dim CardDescYOffset As Integer = Y

        ' Before any card is clicked, CardSelectedIndex is 0, so Card(0) is shown.
        Dim CardIndex As UShort = CardSelectedIndex
        Dim i As Integer, dropInd As Integer
        ' Indices 1 to 16 match the NPC's drop slots; index 0 is unused.
        Dim DropItemNum(16) As Integer
        Dim descX As Integer, descY As Integer, DropItemXOffset As Integer, DropItemYOffset As Integer, txt As String

        Dim bkWidth As Integer = 335
        Dim bkHeight As Integer = 355
        Dim Color As SFML.Graphics.Color
        Dim tmpInt As Integer
        ' These hold stat labels and values, filled from index 1 by tmpInt so that skipped stats
        ' leave no gap.
        Dim CardArray(8) As String
        Dim CardArray2(8) As String

        'Should be equals to card index, not npc index.
        Dim myNum As Integer = Card(CardIndex).Num
        Dim myCardIndex As UShort = Card(CardIndex).Card

        descX = CardDescXOffset
        descY = CardDescYOffset

        RenderTexture(Tex_UI(57).graphic.texture, descX, descY, 0, 0, bkWidth, bkHeight, bkWidth, bkHeight, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        ' Every y position below is relative to this 8 px inset.
        descY += 8

        DrawFonte(GetNpcName(myNum), dfColor, descX + bkWidth \ 2 - GetFontWidth(GetNpcName(myNum), 4) / 2, descY + 5, 0, GameWindow, False, 4, 0, 0, 1)

        ' Card art loads lazily. The loaded flag is set before the load thread starts, so later
        ' frames take the render branch instead of starting another load. Art numbers rejected by
        ' NotValid show the Tex_UI(55) placeholder at the same 160x230 size.
        If Not NotValid(myCardIndex, GraphicFiles(22).Max) = True Then
            If Not Tex_Cards(myCardIndex).loaded Then
                Tex_Cards(Card(CardIndex).Card).loaded = True
                StartThread(New Thread(AddressOf LoadTexture), New Tuple(Of MyTexture, UShort, String)(MyTexture.Card, myCardIndex, "cards\"))
            Else
                RenderTexture(Tex_Cards(Card(CardIndex).Card).texture, descX + 17, descY + 31, 0, 0, 160, 230, 160, 230, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        Else
            RenderTexture(Tex_UI(55).graphic.texture, descX + 17, descY + 31, 0, 0, 160, 230, 160, 230, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End If

        DrawFonte(GetNpcName(myNum), dfColor, AlignCenter(GetNpcName(myNum), descX + 115, 5), descY + 43, 0, GameWindow, False, 5, 0, 0, 1)

        'Draw Element icon.
        RenderTexture(Tex_Misc(53), descX + 141, descY + 224, 25 * (Card(CardIndex).Icon - 1), 0, 25, 25, 25, 25, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        ' The list ends at the first empty drop slot. Currency drops are skipped but still occupy
        ' their slot index for scrolling; with CardScroll 2, slots 3 to 9 are eligible, and a
        ' currency drop in slot 5 leaves six icons.
        For i = 1 To 16
            If Npc(myNum).DropItem(i) = 0 Then
                Exit For
            End If

            If Item(Npc(myNum).DropItem(i)).Type = ItemType.Currency Then
                Continue For
            End If

            If (i <= CardScroll) OrElse (i >= CardScroll + MaxCardDescList + 1) Then Continue For

            dropInd += 1

            DropItemNum(i) = Npc(myNum).DropItem(i)

            If DropItemNum(i) > 0 Then
                ' dropInd counts drawn icons, placed at 36 px column and 38 px row steps. At most
                ' 7 pass the scroll test, so they always fit on one row of 8.
                DropItemYOffset = descY + 289 + 20 + (38 * ((dropInd - 1) \ CardDropColumns))
                DropItemXOffset = descX + 16 + 27 + (36 * ((dropInd - 1) Mod CardDropColumns))

                RenderTexture(Tex_UI(18).graphic.texture, DropItemXOffset, DropItemYOffset, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawItemIcon(DropItemNum(i), New Vector2(DropItemXOffset, DropItemYOffset), dfColor, 0, Nothing, 0, Flip.Normal, False)

                ' Debug overlay for admins shows the drop value, the item number and
                ' 100/DropChance as a percent; a DropChance of 4 shows 25.00%.
                If Not NotAdmin() And Options.Debug Then
                    DrawFonte(Npc(myNum).DropItemValue(i).ToString, dfColor, DropItemXOffset + 4, DropItemYOffset - 10, 0, GameWindow, False, 8, 0, 0, 1)
                    DrawFonte(Npc(myNum).DropItem(i).ToString, dfColor, DropItemXOffset, DropItemYOffset + 22, 0, GameWindow, False, 1, 0, 0, 1)
                    DrawFonte(String.Format("{0}%", Format(100 / Npc(myNum).DropChance(i), "##,##0.00")), dfColor, DropItemXOffset, DropItemYOffset + 28, 0, GameWindow, False, 8, 0, 0, 1)
                End If
            End If
        Next

        ' Drop-list heading text, centred on the panel at descY + 283.
        txt = GetText(526, Nothing)

        DrawFonte(txt, dfColor, descX + bkWidth \ 2 - GetFontWidth(txt, 4) / 2, descY + 283, 0, GameWindow, False, 4, 0, 0, 1)

        'Draw the npc in the screen.
        DrawNpcWalk(Npc(myNum).int(NpcTowerConst.Sprite), New Vector2(descX + 218, descY + 48), , Npc(myNum).AttackSay = "Animated", Npc(myNum).bool(NpcTowerConst.Static))

        ' With no sprite, the level, debug label and stats are not drawn; the preview call above
        ' has already run.
        Dim npcSprite As Integer = Npc(Card(CardIndex).Num).int(NpcTowerConst.Sprite)
        If npcSprite = 0 Then Exit Sub

        If Options.Debug And Player(MyIndex).IsDeveloper Then
            DrawFonte(String.Format("{0}, Sprite:{1}", myNum, npcSprite), dfColor, descX + 10, descY - 10, 0, GameWindow, False, 1, 0, 0, 1)
        End If

        Dim npcLevel As Integer = Npc(Card(CardIndex).Num).int(NpcTowerConst.Level)

        'Draw npc level
        DrawFonte(String.Format("Lv.{0}", npcLevel), dfColor, descX + 165 + 24, descY + 111, 0, GameWindow, False, 1, 0, 0, 1)

        For i = 1 To 6
            Select Case i
                Case 1
                    If Npc(myNum).int(NpcConst.Max_HP) > 0 Then
                        tmpInt += 1
                        CardArray(tmpInt) = "HP: "
                        CardArray2(tmpInt) = Npc(myNum).int(NpcConst.Max_HP).ToString
                    End If
                Case 2
                    If Npc(myNum).int(NpcTowerConst.Exp) > 0 Then
                        tmpInt += 1
                        CardArray(tmpInt) = "EXP: "
                        CardArray2(tmpInt) = Npc(myNum).int(NpcTowerConst.Exp)
                    End If
                Case 3
                    If Npc(myNum).int(NpcTowerConst.Damage) > 0 Then
                        tmpInt += 1
                        CardArray(tmpInt) = "DMG: "
                        ' Percent-damage NPCs show the raw value with "%", and others show
                        ' GetNpcDamage. IIf evaluates both arguments, so GetNpcDamage runs either
                        ' way.
                        CardArray2(tmpInt) = $"{IIf(Npc(myNum).bool(NpcTowerConst.IsPercentDamage), $"{Npc(myNum).int(NpcTowerConst.Damage)}%", GetNpcDamage(myNum, True).ToString())}"
                    End If
                Case 4
                    If Npc(myNum).int(NpcTowerConst.MagicDamage) > 0 Then
                        tmpInt += 1
                        CardArray(tmpInt) = "MDMG: "
                        CardArray2(tmpInt) = GetNpcMagicDamage(myNum)
                    End If
                Case 5
                    If Npc(myNum).int(NpcTowerConst.Def) > 0 Then
                        tmpInt += 1
                        CardArray(tmpInt) = "DEF: "
                        CardArray2(tmpInt) = GetNpcDef(myNum)
                    End If
            End Select
        Next

        If tmpInt > 0 Then
            For i = 1 To tmpInt
                If Not IsNothing(CardArray(i)) Then
                    Color = dfColor

                    Select Case i
                        Case 1 To 5
                            ' Line i is drawn at descY + 118 + 11*i; the label's trailing space
                            ' plus this one separate label and value by two spaces.
                            DrawFonte(CardArray(i) & " " & CardArray2(i), Color, descX + 165 + 24, descY + 118 + (i * 11), 0, GameWindow, False, 1, 0, 0, 1)
                        Case Else
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the drop item number under (X,Y), or 0, for the selected card. It repeats
    ''' DrawUI_BestiaryDesc's filtering (stop at an empty slot, scroll window, skip currency) in
    ''' zoomed screen units. The 317 equals 8 + 289 + 20 and the 125 equals 82 + 16 + 27, with 38 px
    ''' row and 36 px column steps.
    ''' </summary>
    Function IsBestiaryCard(X As Integer, Y As Integer) As Integer
        Dim CardIndex As Byte, CardXOffset As Integer, CardYOffset As Integer, CardSlot As Integer

        For CardIndex = 1 To 16
            If Npc(Card(CardSelectedIndex).Num).DropItem(CardIndex) = 0 Then Exit For

            If (CardIndex > CardScroll) And (CardIndex < CardScroll + MaxCardDescList + 1) Then
                If Item(Npc(Card(CardSelectedIndex).Num).DropItem(CardIndex)).Type <> ItemType.Currency Then
                    CardSlot += 1
                    CardYOffset = GetUIPos(UIEnum.BESTIARY, False).y + 317 * ScreenZoom + ((6 * ScreenZoom) + (32 * ScreenZoom)) * ((CardSlot - 1) \ 8)
                    CardXOffset = GetUIPos(UIEnum.BESTIARY, False).x + GUIWindow(10).Width * ScreenZoom + 125 * ScreenZoom + ((4 * ScreenZoom) + (32 * ScreenZoom)) * ((CardSlot - 1) Mod 8)

                    If IsTriggerBox(New Vector2(X, Y), New Vector2(CardXOffset, CardYOffset), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                        IsBestiaryCard = Npc(Card(CardSelectedIndex).Num).DropItem(CardIndex)
                        Exit For
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns a grid cell's top-left corner. IsPage receives a page's first slot, not a page
    ''' number, and the offset is Slot - (IsPage-1) - 1. Slot 52 with IsPage 43 gives offset 9,
    ''' column 2 and row 1. When IsPage is omitted it is 0, and no shift applies.
    ''' </summary>
    Function GetIconPosition(uiSize As Vector2, Slot As Integer, uiOffset As Vector2, uiIconSize As Vector2, iconOffset As Vector2, Columns As Byte, Optional IsPage As Byte = Nothing) As Vector2
        GetIconPosition = New Vector2(
            uiSize.x + uiOffset.x + ((iconOffset.x + uiIconSize.x) * ((Slot - IIf(IsPage > 0, IsPage - 1, 0) - 1) Mod Columns)),
             uiSize.y + uiOffset.y + ((iconOffset.y + uiIconSize.y) * ((Slot - IIf(IsPage > 0, IsPage - 1, 0) - 1) \ Columns))
             )
    End Function

    ''' <summary>
    ''' Returns the current-page card slot under GlobalX/GlobalY, or 0. With emptySlot True every
    ''' slot is tested; otherwise only slots whose player card level is 1 to 255 are tested.
    ''' </summary>
    Function IsInvCard(X As Single, Y As Single, Optional emptySlot As Boolean = False) As Long
        Dim bagtop As Vector2, CardSlot As Long, Mouseover As Boolean = False

        Dim cardLevel As Integer
        Dim skipSlot As Boolean = False
        Dim startCardSlot As Integer

        If CardPage > 1 Then
            startCardSlot = ((CardPage - 1) * CardPerPage) + 1
        Else
            startCardSlot = 1
        End If

        For CardSlot = startCardSlot To CardPerPage * CardPage
            cardLevel = PlayerCards(CardSlot).Level

            If Not emptySlot Then

                If (GetPlayerCardLevel(CardSlot) <= 0) Or (GetPlayerCardLevel(CardSlot) > Byte.MaxValue) Then
                    skipSlot = True
                End If

            End If

            If Not skipSlot Then
                ' Uses the same left/top margins, 32x48 cell and 5/1 px gaps as DrawUI_Bestiary,
                ' scaled by ScreenZoom.
                bagtop = GetIconPosition(GetUIPos(UIEnum.BESTIARY, False), CardSlot, New Vector2(CardLeft * ScreenZoom, CardTop * ScreenZoom), New Vector2(32 * ScreenZoom, 48 * ScreenZoom), New Vector2((CardOffsetX * ScreenZoom), (CardOffsetY * ScreenZoom)), CardColumns, startCardSlot)

                If IsTriggerBox(New Vector2(GlobalX, GlobalY), bagtop, New Vector2(32 * ScreenZoom, 48 * ScreenZoom), False) Then
                    IsInvCard = CardSlot
                    Exit For
                End If
            End If

            ' Reset for the next slot, since the flag is only ever set to True inside the loop.
            skipSlot = False
        Next

    End Function

    ''' <summary>
    ''' Handle 1 is a mouse press and 2 a release; myButton 1 is the left button.
    ''' </summary>
    Sub Input_Card(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim Button As UShort, cardSlot As Integer, buttonFound As Boolean
        Select Case Handle
            Case 1
                ' A left press selects a grid card only when HandleMouseDownByWindow returns
                ' False.
                If Not HandleMouseDownByWindow(UIEnum.BESTIARY, 50, 0) Then

                    Select Case myButton
                        Case 1 'Left
                            cardSlot = IsInvCard(GlobalX, GlobalY)

                            If cardSlot > 0 Then
                                ' A new selection restarts its drop list at the top, and clears
                                ' tutorial step 6 if it is active.
                                CardScroll = 0
                                CardSelectedIndex = cardSlot

                                If tutorialIndex = 6 Then ClearTutorial()
                            End If
                        Case 2 'Right
                    End Select
                End If
            Case 2

                ' A release on the close button is consumed here and goes no further.
                If Input_CloseButton(UIEnum.BESTIARY, True) Then Exit Sub

                If myButton = 1 Then

                    ' Checks buttons 1 to 50 until HandleMouseUpByWindow reports one as found.
                    For i = 1 To 50
                        Button = HandleMouseUpByWindow(UIEnum.BESTIARY, i, buttonFound)

                        Select Case Button
                            Case GUIWindow(UIEnum.BESTIARY).button(1)
                                If CardPage > 1 Then CardPage -= 1
                            Case GUIWindow(UIEnum.BESTIARY).button(2)
                                ' The next page opens only if its first slot index fits in a Byte
                                ' and Card at that index has a Num; on page 1 that is Card(43).
                                If Not CardPerPage * CardPage + 1 > Byte.MaxValue Then
                                    If Card(CardPerPage * CardPage + 1).Num > 0 Then CardPage += 1
                                End If
                            Case GUIWindow(UIEnum.BESTIARY).button(3)
                                ' Scrolling up stops at 0.
                                If CardScroll > 0 Then CardScroll -= 1
                            Case GUIWindow(UIEnum.BESTIARY).button(4)
                                ' Scrolling down needs a valid selection and a non-empty drop just
                                ' past the visible window (slot CardScroll + 8), which must be no
                                ' higher than 16. From CardScroll 0, drop 8 is checked and the
                                ' view becomes slots 2 to 8. CardScroll therefore never exceeds 9,
                                ' at which point slots 10 to 16 are shown.
                                If NotValid(CardSelectedIndex, Byte.MaxValue) Then Exit Sub
                                If Not MaxCardDescList + (CardScroll + 1) > 16 Then
                                    If Not Npc(Card(CardSelectedIndex).Num).DropItem(MaxCardDescList + (CardScroll + 1)) <= 0 Then
                                        If CardScroll + MaxCardDescList < 16 Then CardScroll += 1
                                    End If
                                End If
                        End Select

                        ' Stops after the first button that handled the release.
                        If buttonFound Then Exit For
                    Next

                ElseIf myButton = 2 Then
                End If
        End Select
    End Sub

End Module

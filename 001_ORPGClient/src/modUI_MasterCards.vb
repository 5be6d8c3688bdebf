''' <summary>
''' Draws the master card panel as a five-column grid of 30 slots, hit-tests the cursor against that
''' grid, and handles dragging a card onto another slot. A mouse-down in Input_Master stores the
''' picked slot in DragMaster. While it is set, DrawUI_MasterCards leaves that slot empty and
''' DrawDragIcon draws the card at the cursor, and the mouse-up turns the drop into a swap request.
''' Drawing works in unzoomed panel pixels and IsPlayerMaster works in zoomed screen pixels, so both
''' rely on the same grid constants.
''' </summary>
Module modUI_MasterCards
    'Mastercards
    Public DragMaster As Byte
    ''' <summary>
    ''' Unzoomed grid layout; with 36x48 cards these offsets give the 41-pixel column pitch and the
    ''' 52-pixel row pitch used when drawing.
    ''' </summary>
    Public Const MasTop As Byte = 56
    Public Const MasLeft As Byte = 25
    Public Const MasOffsetY As Byte = 4
    Public Const MasOffsetX As Byte = 5
    Public Const MasColumns As Byte = 5
    Public Sub DrawUI_MasterCards(x As Integer, y As Integer, size As Vector2)
        Dim MasterSprite As Integer
        Dim Pos As Vector2
        Pos = New Vector2(x, y)
        
        RenderTexture(Tex_UI(GUIWindow(UIEnum.MASTER).pic).graphic.Texture, Pos.X, Pos.Y, 0, 0, size.X, size.Y, size.X, size.Y, dfColor, GameWindow)
        
        DrawUITitle(UIEnum.MASTER, Pos)
        
        DrawFonte(GetText(609), dfColor, AlignCenter(GetText(609), Pos.X + 86, 8), Pos.Y + 32, 0, GameWindow, False, 8)
        DrawFonte(GetText(610), getColor.Yellow, AlignCenter(GetText(610), Pos.X + 189, 8), Pos.Y + 32, 0, GameWindow, False, 8)
        DrawFonte(GetText(607, GetKeyName(HotbarKeys.Tab).ToString), ColorRGBA(90, 20, 77, 255), Pos.X + 30, Pos.Y + 108, 0, GameWindow, False, 3, 11, 170)

        ' Slots run row by row: row is (i-1)\5, column is (i-1) Mod 5, and every row after the
        ' first gets an extra 51 pixels. Slot 7 is row 1, column 1, so it is drawn at (X+66,
        ' Y+159).
        For i As Integer = 1 To 30
            Dim myitemx, myitemy As Integer
            If DragMaster = i Then Continue For
            If PlayerMaster(i) > 0 Then
                myitemy = Pos.Y + MasTop + IIf(i > MasColumns, 51, 0) + (52 * ((i - 1) \ MasColumns))
                myitemx = Pos.X + MasLeft + (41 * ((i - 1) Mod MasColumns))
                ' The card item's Data2 picks an NPC, and that NPC's Int(1) is the sprite shown on
                ' the card.
                MasterSprite = Npc(Item(PlayerMaster(i)).Int(cItem.Data2)).Int(1)
                DrawMasterCardIcon(MasterSprite, New Vector2(myitemx, myitemy), Item(PlayerMaster(i)).Rarity)
            End If
        Next i
        
        ' MasterSprite now holds the hovered slot; its description only shows while this panel is
        ' the focused GUI.
        MasterSprite = IsPlayerMaster(GlobalX, GlobalY)
        If MasterSprite > 0 AndAlso PlayerMaster(MasterSprite) > 0 Then If ClickOnGui = UIEnum.MASTER Then DrawItemDescription(PlayerMaster(MasterSprite), Pos.X - (size.X - 58), Pos.Y + 11)
    End Sub
    Public Sub DrawMasterCardIcon(Sprite As Integer, Pos As Vector2, Rarity As Byte)
        Dim Frame As Byte
        ' Rarity picks a 36-pixel frame from the border sheet: rarity 1 uses frame 2 (source x
        ' 72), rarity 4 uses frame 0, and anything else uses frame 5.
        If Rarity = 1 Then Frame = 2 Else If Rarity = 4 Then Frame = 0 Else Frame = 5
        
        RenderTexture(Tex_Misc(22), Pos.X, Pos.Y, 36 * Frame, 0, 36, 48, 36, 48, dfColor, GameWindow)
        ' The NPC sprite is cropped to 30x42 and inset 3 pixels so it sits inside the 36x48
        ' border.
        RenderTexture(Tex_Npc(Sprite), Pos.X + 3, Pos.Y + 3, 16, 12, 30, 42, 30, 42, dfColor, GameWindow)
    End Sub
    Public Sub DrawDragIcon()
        Dim itemnum As UShort, Sprite As UShort
        Dim MasterSprite As Integer
        Dim GUIPos As Vector2

        ' Above 1x zoom the view is shrunk so that drawing in unzoomed units comes out scaled. The
        ' cursor is divided by the zoom and shifted 16 pixels so a 32-pixel icon centres on it.
        If ScreenZoom > 1.0F Then
            GameWindow.SetView(New SFML.Graphics.View(New SFML.Graphics.FloatRect(0, 0, ScreenWidth / ScreenZoom, ScreenHeight / ScreenZoom)))
        End If

        GUIPos = New Vector2((GlobalX - 16) / ScreenZoom, (GlobalY - 16) / ScreenZoom)
        
        If DragComboSlot > 0 Then 'render combo hotkey
            itemnum = PlayerCombo(DragComboSlot).Num
            Sprite = Spell(itemnum).Icon
            If Sprite > 0 AndAlso Sprite <= GraphicFiles(MyTexture.spell).Max Then DrawSpellIcon(Sprite, GUIPos)
        End If
        
        If DragInvSlotNum > 0 Then 'render Inventory hotkey
            itemnum = GetInvItemNum(DragInvSlotNum)
            Sprite = Item(itemnum).Pic
            If Sprite > 0 AndAlso Sprite <= GraphicFiles(MyTexture.item).Max Then
                DrawItemIcon(GetInvItemNum(DragInvSlotNum), GUIPos, Item(itemnum).Temp.Color)
            End If
        End If

        If DragCashInv > 0 Then ' render cashinventory icon
            itemnum = PlayerCashInv(DragCashInv).Num
            Sprite = Item(itemnum).Pic
            If Sprite > 0 AndAlso Sprite <= GraphicFiles(MyTexture.item).Max Then
                DrawItemIcon(itemnum, GUIPos, Item(itemnum).Temp.Color)
            End If
        End If
        
        If DragSpell > 0 Then
            itemnum = PlayerSpells(DragSpell).Spell
            Sprite = Spell(itemnum).Icon
            If Sprite > 0 AndAlso Sprite <= GraphicFiles(MyTexture.spell).Max Then DrawSpellIcon(Sprite, GUIPos, IIf(SpellCD(DragSpell).CDTimer > 0, getColor.Red, dfColor))
            ' render cooldown
        End If
        If DragMaster > 0 Then
            MasterSprite = Item(PlayerMaster(DragMaster)).Int(cItem.Data2)
            Sprite = Npc(MasterSprite).Int(1)
            If Sprite > 0 AndAlso Sprite <= GraphicFiles(MyTexture.npc).Max Then DrawMasterCardIcon(Sprite, GUIPos, Item(PlayerMaster(DragMaster)).Rarity)
        End If

        ' Puts the view back to the full screen size so later drawing is not scaled.
        If ScreenZoom > 1.0F Then
            GameWindow.SetView(New SFML.Graphics.View(New SFML.Graphics.FloatRect(0, 0, ScreenWidth, ScreenHeight)))
        End If
    End Sub
    ''' <summary>
    ''' Returns the first slot whose zoomed 36x48 box contains (X, Y), or 0 if none does.
    ''' GetIconPosition gets the same left edge, top, 51-pixel gap and five columns as the drawing
    ''' code, all multiplied by ScreenZoom.
    ''' </summary>
    Function IsPlayerMaster(X As Integer, Y As Integer) As Byte
        Dim i As Byte, r As newRECT
        Dim Pos As Vector2

        For i = 1 To 30
            r.Top = GUIWindow(UIEnum.MASTER).Y + MasTop + IIf(i > MasColumns, 51, 0) + (52 * ((i - 1) \ MasColumns))
            r.Left = GUIWindow(UIEnum.MASTER).X + MasLeft + (41 * ((i - 1) Mod MasColumns))
            r.Bottom = r.Top + 32
            r.Right = r.Left + 32
            
            
            Pos = GetIconPosition(GetUIPos(UIEnum.MASTER), i, New Vector2(MasLeft * ScreenZoom, (MasTop + IIf(i > MasColumns, 51, 0)) * ScreenZoom), New Vector2(36 * ScreenZoom, 48 * ScreenZoom), New Vector2(MasOffsetX * ScreenZoom, MasOffsetY * ScreenZoom), MasColumns)
            
            If IsTriggerBox(New Vector2(X, Y), Pos, New Vector2(36 * ScreenZoom, 48 * ScreenZoom)) Then Return i
        Next i
        
        Return 0
    End Function
    ''' <summary>
    ''' handle 1 is mouse-down and handle 2 is mouse-up; a left press on an occupied slot starts a
    ''' drag.
    ''' </summary>
    Public Sub Input_Master(myButton As Byte, handle As Byte)
        Dim i As Byte

        Select Case handle
            Case 1
                i = IsPlayerMaster(GlobalX, GlobalY)
                If HandleMouseDownByWindow(UIEnum.MASTER) Then Exit Sub
                Select Case myButton
                    Case 1
                        If PlayerMaster(i) > 0 Then DragMaster = i Else Exit Select
                End Select
            Case 2
                If Input_CloseButton(UIEnum.MASTER) Then Exit Sub
                If DragMaster > 0 Then
                    i = IsPlayerMaster(GlobalX, GlobalY)
                    ' Dropping on the origin slot or outside the grid sends nothing.
                    If i = DragMaster Or i = 0 Then Exit Sub
                    mouseClicked = False
                    SendSwapSlots(UIEnum.MASTER, DragMaster, i)
                    
                End If
                DragMaster = 0
        End Select
    End Sub
    ''' <summary>
    ''' For master cards, slots 1-3 refuse rarity-1 cards and slots 4-5 take only rarity-1 cards. A
    ''' swap with a higher slot is refused if it would push the other card into the wrong group. For
    ''' the cash inventory, both slots must pass NotValid against 400; any other UI allows every
    ''' swap.
    ''' </summary>
    Public Function CanSwapSlots(uiNum As UIEnum, ByVal oSlot As UShort, ByVal nSlot As UShort) As Boolean
        Select Case uiNum
            Case UIEnum.MASTER
                If nSlot = DragMaster Then Return False
                Select Case nSlot
                    Case 1 To 3
                        If Item(PlayerMaster(oSlot)).Rarity = 1 Then Return False
                    Case 4 To 5
                        If Not Item(PlayerMaster(oSlot)).Rarity = 1 Then Return False
                    Case Else
                        ' For example, a rarity-1 card dragged from slot 4 onto slot 8 holding a
                        ' rarity-2 card is refused, because the rarity-2 card would land in slot
                        ' 4.
                        If Item(PlayerMaster(oSlot)).Rarity = 1 Then
                            If Not PlayerMaster(nSlot) <= 0 Then
                                If Not Item(PlayerMaster(nSlot)).Rarity = 1 Then
                                    If oSlot = 4 Or oSlot = 5 Then Return False
                                End If
                            End If
                        Else
                            If PlayerMaster(nSlot) > 0 Then
                                If Item(PlayerMaster(nSlot)).Rarity = 1 Then
                                    If Not oSlot > 3 Then Return False
                                End If
                            End If
                        End If
                End Select
            Case UIEnum.CASHINVENTORY
                If nSlot = DragCashInv Then Return False

                If NotValid(oSlot, 400) Or NotValid(nSlot, 400) Then Return False
            
        End Select
        Return True
    End Function
End Module

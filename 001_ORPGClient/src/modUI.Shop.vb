' Draws the shop window and handles its mouse input: the grid of trade slots, a lower panel that
' depends on the shop kind, hover tooltips with prices, and the buy, sell and learn actions that
' end in network sends. The module-level InShop picks the Shop record. SelectedShopSlot is set by
' Input_Shop clicks and then read by the preview panel, the buy buttons and the learn button.
' BarberDirection is flipped by button 189 and chooses how the hair preview is drawn. The grid is
' six columns of 32-pixel cells on a 37-pixel pitch, starting 5 pixels right and 29 pixels down
' from the window. IsShopItem repeats that layout in zoomed screen pixels, so hits line up with
' what is drawn. Buying runs from Input_Shop to Input_BuyItem, then either to the currency dialog
' or to BuyItem, and finally to Send_BuyItem.
Imports SFML.Graphics

Module modUI_Shop

    ' Constants
    Private Const ShopTop As Byte = 29
    Private Const ShopLeft As Byte = 5
    Private Const ShopOffsetY As Byte = 5
    Private Const ShopOffsetX As Byte = 5
    ''' <summary>
    ''' Slots per grid row. DrawUI_Shop and IsShopItem both turn the 1-based slot into a row with
    ''' (slot - 1) \ ShopColumns and into a column with (slot - 1) Mod ShopColumns. Slot 8 therefore
    ''' sits in row 1, column 1, which is the second row and second column.
    ''' </summary>
    Private Const ShopColumns As Byte = 6
    ' Barber
    Dim BarberDirection As Boolean

    ''' <summary>
    ''' X and Y are the window origin and place the slot grid and the kind 1/4 preview. sX and sY,
    ''' which may be shifted below, place the background, the title and the kind 3 panel. Size is
    ''' not read. Any exception aborts the rest of this call's drawing.
    ''' </summary>
    Public Sub DrawUI_Shop(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Try
            ' Dim shop column
            Dim col As Integer
            ' Dim item id pic
            Dim itemNum As Integer, itemPic As Integer
            ' Dim y counter
            Dim Yc As Integer
            Dim text As String
            Dim i As Long
            ' Dim item color
            Dim itemColor As SFML.Graphics.Color
            ' Read once. It picks the background texture and title here, and the lower panel after
            ' the slot loop.
            Dim shopKind As Byte = Shop(InShop).Type
            ' Elements
            Dim sX As Integer = X
            Dim sY As Integer = Y
            Dim ShopTex As Integer
            ' Set text
            Select Case shopKind
                ' Kinds 1 and 4 share texture 213. Kind 3 gets no title and moves sX/sY by (-3,
                ' +4), which shifts only the elements drawn from sX/sY. The item grid still uses
                ' the unshifted X/Y.
                Case 1
                    ShopTex = 213 'BarberGightDark
                    text = GetText(274, Nothing)
                Case 4
                    ShopTex = 213
                    text = GetEnumName(shopKind, GetType(ShopType))
                Case 2
                    ShopTex = GUIWindow(12).pic
                    text = GetText(312, Nothing)
                Case 3
                    ShopTex = 73
                    text = Nothing
                    sX -= 3
                    sY += 4
                Case Else
                    ShopTex = GUIWindow(12).pic
                    text = GetText(273, Nothing)
            End Select

            ' Accounts with access above 0 see the shop number and name 30 pixels above the panel,
            ' but only while Options.Debug is on.
            If GetPlayerAccess(MyIndex) > 0 And Options.Debug Then
                DrawFonte("#" & InShop & " " & Shop(InShop).Name, dfColor, sX + 5, sY - 30, 0, GameWindow, False, 1, 0, 0, 1)
            End If

            ' Elements
            RenderTexture(Tex_UI(ShopTex).graphic.Texture, sX, sY, 0, 0, Tex_UI(ShopTex).graphic.Texture.Size.X, Tex_UI(ShopTex).graphic.Texture.Size.Y, Tex_UI(ShopTex).graphic.Texture.Size.X, Tex_UI(ShopTex).graphic.Texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' When text is Nothing, as for kind 3, the title is skipped. Otherwise it is centred
            ' around sX + 56.
            If Not String.IsNullOrEmpty(text) Then DrawFonte(text, ColorRGBA(38, 11, 7, 255), AlignCenter(text, sX + 56, 3), sY + 5, 0, GameWindow, False, 3, 0, 0, 1)

            ' Dibujado de los objetos en la tienda o....
            For slot As Integer = 1 To 36
                ' All 36 trade slots are visited. A slot whose Item is outside 1..2000, or whose
                ' picture is outside 1..GraphicFiles(8).Max, draws nothing at all, including no
                ' selection frame and no amount.
                itemNum = Shop(InShop).TradeItem(slot).Item

                ' Make sure that the item is not 0 or above the max items
                If itemNum > 0 And itemNum <= 2000 Then

                    ' Get the picture number
                    itemPic = Item(itemNum).Pic

                    ' Make sure that the PIC is above or = to zero, but below max graphics
                    If itemPic > 0 And itemPic <= GraphicFiles(8).Max Then
                        ' Set the Yc axis
                        Yc = Y + 29 + ((32 + 5) * ((slot - 1) \ ShopColumns))
                        ' Set the column
                        col = CInt(X + 5 + ((32 + 5) * ((slot - 1) Mod ShopColumns)))
                        ' The translucent red tint marks an item whose ClassReq entry for the
                        ' player's class is above 0. Every other item uses the default colour.
                        itemColor = IIf(Item(itemNum).ClassReq(Player(MyIndex).GetClass) > 0, ColorRGBA(255, 100, 100, 150), dfColor)

                        ' The same tint marks a slot whose RequiredVar is above ServerGlobalVar.
                        ' Input_BuyItem refuses to buy such slots in the kinds it checks.
                        If Shop(InShop).TradeItem(slot).RequiredVar > ServerGlobalVar Then
                            ' Draw overlay 
                            itemColor = ColorRGBA(255, 100, 100, 150)
                        End If

                        ' Draw the item picture
                        If Not Shop(InShop).Type = ShopType.Clinic And Not Shop(InShop).Type = ShopType.Barber Then DrawItemIcon(itemNum, New Vector2(col, Yc), itemColor, 0, Nothing, 0, Flip.Normal, False)

                        ' Some item types add a second image in the same cell. A crafting item
                        ' shows the reward of its Crafting(ItemValue) recipe, offset by (+1, -2).
                        ' A forge item shows the reward of Forge(ItemValue). A haircut item may
                        ' show a head preview. Other types in a spell shop show the spell icon.
                        Select Case Item(itemNum).Type
                            Case ItemType.Crafting
                                DrawItemIcon(Crafting(Shop(InShop).TradeItem(slot).ItemValue).Reward, New Vector2(col + 1, Yc - 2), dfColor, 0, Nothing, 0, Flip.Normal, False)
                            Case ItemType.Haircut
                                ' Only haircut items whose type variable is 7 or 14 get the head
                                ' preview.
                                If Item(itemNum).Int(HaircutVariables.type) = 7 Or Item(itemNum).Int(HaircutVariables.type) = 14 Then
                                    ' Dim item color
                                    Dim hairSprite As Integer
                                    Dim hairColor As SFML.Graphics.Color
                                    ' Get the hair style
                                    If shopKind = ShopType.Barber Then
                                        ' A Barber slot previews the player's current hair style
                                        ' in the slot's colour. A Clinic slot previews the slot's
                                        ' hair style in the player's current colour. In both cases
                                        ' the preview shows what buying that slot would change.
                                        hairSprite = Player(MyIndex).GetHair
                                        hairColor = Shop(InShop).TradeItem(slot).Haircut.Color
                                    ElseIf shopKind = ShopType.Clinic Then
                                        hairSprite = Shop(InShop).TradeItem(slot).Haircut.Sprite
                                        hairColor = Player(MyIndex).GetHairColor
                                        If slot = 17 Then
                                            hairSprite = hairSprite
                                        End If
                                    End If
                                    ' The preview is drawn only for a real sprite and, in a
                                    ' Barber, a non-Original colour. This skips the same entries
                                    ' that Input_Shop refuses to select and that DrawShopItemDesc
                                    ' shows no tooltip for.
                                    If hairSprite > 0 And (shopKind <> ShopType.Barber Or hairColor <> getColor.Original) Then
                                        ' The head, body and hair are layered into a 64x38 area
                                        ' shifted (-16, -8) from the cell. The body takes
                                        ' hairColor unless the player's race is 1. The hair comes
                                        ' from row 64 of the hair sheet.
                                        RenderTexture(Tex_Player(Player(MyIndex).GetSprite).head, col - 16, Yc - 8, 0, 0, (32 * 2), 19 * 2, (32 * 2), 19 * 2, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                        RenderTexture(Tex_Player(Player(MyIndex).GetSprite).body, col - 16, Yc - 8, 0, 0, (32 * 2), 19 * 2, (32 * 2), 19 * 2, IIf(GetPlayerRace(MyIndex, "") <> 1, hairColor, dfColor), GameWindow, 0, False, False, 0, False, Flip.Normal)
                                        ' Draw hair
                                        RenderTexture(Tex_Hair(hairSprite), col - 16, Yc - 8, 0, 64, 64, 19 * 2, 64, 19 * 2, hairColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    End If
                                End If
                            Case ItemType.Forge
                                DrawItemIcon(Forge(Shop(InShop).TradeItem(slot).ItemValue).reward.num, New Vector2(col, Yc), dfColor, 0, Nothing, 0, Flip.Normal, False)
                            Case Else
                                ' A spell slot uses Spell(ItemValue). If the spell's LevelReq is
                                ' above the player's level, the icon is drawn again in red and the
                                ' required level is centred over the cell. A slot for spell level
                                ' 30 with a level 25 player shows "30" on a red icon.
                                If Shop(InShop).Type = ShopType.Spell Then
                                    DrawSpellIcon(Spell(Shop(InShop).TradeItem(slot).ItemValue).Icon, New Vector2(col, Yc), dfColor, False, 1, Nothing)
                                    If Spell(Shop(InShop).TradeItem(slot).ItemValue).LevelReq > Player(MyIndex).GetLevel Then
                                        DrawSpellIcon(Spell(Shop(InShop).TradeItem(slot).ItemValue).Icon, New Vector2(col, Yc), ColorRGBA(255, 0, 0, 185), False, 1, Nothing)
                                        DrawFonte(Spell(Shop(InShop).TradeItem(slot).ItemValue).LevelReq.ToString, ColorRGBA(255, 255, 255, 165), AlignCenter(Spell(Shop(InShop).TradeItem(slot).ItemValue).LevelReq.ToString, col + 19, 1), Yc + 7, 0, GameWindow, False, 5, 0, 0, 1)
                                    End If
                                Else
                                    ' Item 1030 draws the icon of Pins(ItemValue).Item scaled to
                                    ' 24x24 and inset by (6, 4), tinted like the main icon.
                                    Select Case itemNum
                                        Case 1030
                                            DrawItemIcon(Pins(Shop(InShop).TradeItem(slot).ItemValue).Item, New Vector2(col + 6, Yc + 4), itemColor, 0, New Vector2(24, 24), 0, Flip.Normal, True)
                                    End Select
                                End If
                        End Select

                        ' The selection frame is the 32x32 cell at source x 32 of UI texture 174.
                        If SelectedShopSlot = slot Then
                            RenderTexture(Tex_UI(174).graphic.Texture, col, Yc, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If

                        ' If item is a stack - draw the amount you have
                        If (Shop(InShop).TradeItem(slot).ItemValue > 1 AndAlso Item(itemNum).Type <> ItemType.Crafting AndAlso Shop(InShop).Type = ShopType.Buy) And Not itemNum = 1030 Then
                            i = Str(Shop(InShop).TradeItem(slot).ItemValue)
                            DrawFonte(ConvertCurrency(i), dfColor, col, Yc + 21, 0, GameWindow, False, 1, 0, 0, 1)
                        End If
                    End If
                End If
            Next
            ' Draw Shop
            Dim SpriteNew As Integer
            ' The lower panel depends on the shop kind. Kinds 1 and 4 show a four-direction
            ' character preview and a price, kind 3 shows the master-skill requirements, and the
            ' rest may show the mastery reward strip.
            Select Case shopKind
                Case 1, 4
                    ' Set Color
                    Dim Haircolor As SFML.Graphics.Color = IIf(SelectedShopSlot > 0 And shopKind = 1, Shop(InShop).TradeItem(SelectedShopSlot).Haircut.Color, Player(MyIndex).GetHairColor)
                    ' With kind 4 and slot 3 selected, Hairsprite is TradeItem(3).Haircut.Sprite
                    ' while Haircolor stays the player's own colour.
                    Dim Hairsprite As Integer = IIf(SelectedShopSlot > 0 And shopKind = 4, Shop(InShop).TradeItem(SelectedShopSlot).Haircut.Sprite, Player(MyIndex).GetHair)
                    SpriteNew = Player(MyIndex).GetSprite
                    ' Draw Characters ' cycle through sprites
                    For iX As Integer = 0 To 3
                        ' The four directions 0..3 are drawn 30 pixels apart, starting at X - 12,
                        ' Y + 251. When BarberDirection is True the full paperdoll with equipment
                        ' is drawn. When it is False, body, head and hair are layered by hand. In
                        ' that layering the hair frame row comes from GetCharacterFramePos(iX),
                        ' while the body and head use iX directly.
                        If BarberDirection Then
                            DrawCharacterPaperdoll(SpriteNew, Hairsprite, Haircolor, Player(MyIndex).GetPaperdoll, New Vector2(X + (iX * 30) - 12, Y + 251), Tool.none, False, iX, Player(MyIndex).GetClass)
                        Else
                            ' Draw paperdoll
                            RenderTexture(Tex_Player(SpriteNew).body, X + (iX * 30) - 12, Y + 251, 0, GetFrameDir(iX), 64, 64, 64, 64, IIf(GetPlayerRace(MyIndex, "") <> 1, Haircolor, dfColor), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Player(SpriteNew).head, X + (iX * 30) - 12, Y + 251, 0, GetFrameDir(iX), 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            ' Draw hair
                            RenderTexture(Tex_Hair(Hairsprite), X + (iX * 30) - 12, Y + 251, 0, GetFrameDir(GetCharacterFramePos(iX)), 64, 64, 64, 64, Haircolor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If
                    Next
                    ' Draw price
                    DrawItemIcon(Shop(InShop).TradeItem(SelectedShopSlot).CostItem, New Vector2(X + 162, Y + 275), dfColor, 0, Nothing, 0, Flip.Normal, False)
                    ' Price for the selected slot: the CostItem icon at (X + 162, Y + 275) and
                    ' CostValue beneath it.
                    DrawFonte(Shop(InShop).TradeItem(SelectedShopSlot).CostValue.ToString, dfColor, X + 162, Y + 292, 0, GameWindow, False, 1, 0, 0, 1)
                Case 3
                    ' spellnum holds the whole SpellRec of the selected slot's ItemValue. Its Int
                    ' fields give the requirements shown here: monstercard, reqitem, exp (printed
                    ' as AP) and the learned Spell. Input_Shop checks these same fields before it
                    ' sends MASTERSKILL.
                    Dim spellnum As SpellRec = Spell(Shop(InShop).TradeItem(SelectedShopSlot).ItemValue)
                    Dim apText As String

                    ' Draw header
                    DrawUITitle(UIEnum.SHOP, New Vector2(sX, sY), Lang.title_MasterSkill, Nothing, 4)

                    ' Draw text
                    DrawFonte(GetText(676, Nothing), getColor.Lilac, AlignCenter(GetText(676, Nothing), sX + 119, 3), sY + 39, 0, GameWindow, False, 3, 0, 0, 1)
                    DrawFonte(GetText(504, Nothing), getColor.Lilac, AlignCenter(GetText(504, Nothing), sX + 119, 3), sY + 171, 0, GameWindow, False, 3, 0, 0, 1)

                    ' Draw used to master card Icon
                    DrawMonsterCardIcon(spellnum.Int(MasterSkillVariables.monstercard), New Vector2(sX + 16, sY + 194))

                    ' Draw used item Icon
                    DrawItemIcon(spellnum.Int(MasterSkillVariables.reqitem), New Vector2(sX + 72, sY + 202), getColor.Original, 0, Nothing, 0, Flip.Normal, False)

                    ' Draw required points
                    apText = "AP"
                    ' The exp requirement is centred on sX + 144, and the "AP" label sits 11
                    ' pixels below it.
                    DrawFonte(spellnum.Int(MasterSkillVariables.exp).ToString, getColor.Original, AlignCenter(spellnum.Int(MasterSkillVariables.exp).ToString, sX + 144, 4), sY + 203, 0, GameWindow, False, 4, 0, 0, 1)
                    DrawFonte(apText, getColor.Original, sX + 134, sY + 214, 0, GameWindow, False, 4, 0, 0, 1)
                    ' Draw spell icon
                    DrawSpellIcon(Spell(spellnum.Int(MasterSkillVariables.Spell)).Icon, New Vector2(sX + 183, sY + 202), dfColor, True, 1, Nothing)
                Case Else
                    ' Shops priced in item 1251 show a strip with the reward named by
                    ' ServerOption.Mastery.Num. It reads "Level Up n/3" until PlayerStarsClaimed
                    ' is set, then GetText(132). Input_Shop button 44 lets the player claim the
                    ' reward once PlayerStarsCount reaches 3.
                    If Shop(InShop).PriceItem = 1251 Then
                        RenderTexture(Tex_White, X + 5, Y + 210, 0, 0, 215, 35, 215, 35, ColorRGBA(68, 37, 22, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
                        text = GetItemName(ServerOption.Mastery.Num, 0)
                        DrawFonte(text, ColorRGBA(179, 144, 102, 255), AlignCenter(text, X + 132, 3), Y + 212, 0, GameWindow, False, 3, 0, 0, 1)
                        If PlayerStarsClaimed Then text = GetText(132, Nothing) Else text = $"Level Up {PlayerStarsCount}/3"
                        DrawFonte(text, ColorRGBA(179, 144, 102, 255), AlignCenter(text, X + 132, 3), Y + 225, 0, GameWindow, False, 3, 0, 0, 1)
                        RenderTexture(Tex_UI(18).graphic.Texture, X + 9, Y + 214, (1 * 32) + 1, (0 * 32) + 1, 30, 30, 30, 30, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        DrawItemIcon(ServerOption.Mastery.Num, New Vector2(X + 9, Y + 212), dfColor, 0, Nothing, 0, Flip.Normal, False)
                        ' Hovering the reward icon opens a box to the left of window 12 with a
                        ' heading and the reward's item description.
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X + 9, Y + 212), New Vector2(32, 32), False) Then
                            DrawBox(195, 30, X - GUIWindow(12).Width + 27, Y + 12, getColor.Original, 1)
                            ' The heading text id follows the calendar month, 746 + Now.Month - 1.
                            ' January uses 746 and March uses 748.
                            text = GetText(686, GetText(746 + Now.Month - 1, Nothing))
                            DrawFonte(text, dfColor, AlignCenter(text, X - GUIWindow(12).Width + 128, 3), Y + 18, 0, GameWindow, False, 3, 0, 0, 1)
                            DrawItemDescription(ServerOption.Mastery.Num, X - GUIWindow(12).Width + 27, Y + 41, 0, 0, Nothing)
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' The exception is handed to GetExceptionInfo and not rethrown, so a bad index only
            ' cuts short this call's drawing.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Tooltip for the shop slot under the mouse: a cost box and, for most kinds, the item
    ''' description under it. It runs only while window 12 is visible and is the window last
    ''' clicked, and no forge is open. Spell shops get no tooltip.
    ''' </summary>
    Public Sub DrawShopItemDesc()
        Dim shopslot As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim W As Integer
        Dim showItem As Boolean
        Dim pos As Vector2

        ' Exit early if the shop window is not in use
        If Not GUIWindow(12).Visible Then Exit Sub
        If InForge > 0 Then Exit Sub

        If Not ClickOnGUI = 12 Then Exit Sub

        If Shop(InShop).Type = ShopType.Spell Then
            Exit Sub
        End If

        ' A result of 0 means the cursor is over no filled slot, and nothing is drawn.
        shopslot = IsShopItem(GlobalX, GlobalY)
        X = GetUIPos(UIEnum.SHOP, False).x
        Y = GetUIPos(UIEnum.SHOP, False).y
        W = GUIWindow(12).Width - 28

        With GUIWindow(12)
            ' When zoomed, the tooltip's left edge is the shop's screen x minus the width of
            ' window 10 plus 3 pixels, times ScreenZoom. The result is then divided by ScreenZoom
            ' to get unscaled coordinates. With x = 600, width 200 and zoom 2 this gives (600 -
            ' 406) / 2 = 97. Without zoom, the tooltip sits window 10's width to the left and 12
            ' pixels down.
            If .Zoom Then
                pos = New Vector2(GetUIPos(UIEnum.SHOP, False).x - ((GUIWindow(10).Width + 3) * ScreenZoom), GetUIPos(UIEnum.SHOP, False).y)
                pos = New Vector2(pos.X / ScreenZoom, pos.Y / ScreenZoom)
            Else
                pos = New Vector2((.X - GUIWindow(10).Width), .Y + 12)
            End If
        End With

        ' render
        If shopslot > 0 Then
            With Shop(InShop).TradeItem(shopslot)
                If .Item > 0 Then
                    ' Barber entries in the Original colour and Clinic entries with sprite 0 show
                    ' nothing, matching the slots Input_Shop will not select. Other Barber and
                    ' Clinic entries show only the cost box, with no item description.
                    Select Case Shop(InShop).Type
                        Case ShopType.Barber
                            showItem = False
                            If .Haircut.Color = getColor.Original Then
                                Exit Sub
                            End If
                        Case ShopType.Clinic
                            showItem = False
                            If .Haircut.Sprite = 0 Then
                                Exit Sub
                            End If
                        Case ShopType.Spell
                            If NotValid(.ItemValue, 255) Then Exit Sub
                            showItem = True
                        Case Else
                            showItem = True
                    End Select

                    ' The cost box is drawn 12 pixels down and is 36 pixels tall, so the
                    ' description starts at 47, just under it.
                    If Shop(InShop).Type <> ShopType.Spell Then DrawItemCost(2, shopslot, pos.x, pos.y + 12)
                    If showItem Then
                        If Shop(InShop).Type = ShopType.Spell Then
                            DrawSpellDesc(.ItemValue, pos.x, pos.y + 12, 0, True)
                        Else
                            DrawItemDescription(.Item, pos.x, pos.y + 47, shopslot, 0, Nothing)
                        End If
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Draws a 195x36 price box. WindowType 1 prices an inventory slot for selling to the current
    ''' shop. WindowType 2 prices a shop trade slot for buying. slotNum 0 or WindowType 0 draws
    ''' nothing.
    ''' </summary>
    Public Sub DrawItemCost(ByVal WindowType As Byte, ByVal slotNum As Long, ByVal X As Integer, ByVal Y As Integer)
        Dim name As String
        Dim amount As String
        Dim costItem As Integer
        '
        Dim ItemID As UShort
        Dim w As UShort = 195
        Dim h As UShort = 36

        If slotNum = 0 Then Exit Sub
        If WindowType = 0 Then Exit Sub

        Select Case WindowType
            Case 1
                costItem = GetInvItemNum(slotNum)
                If NotValid(costItem, 2000) Then Exit Sub
                ItemID = 1
                ' The sale price is used in full only when BuyRate is exactly 100. Any other rate
                ' halves it, so a sale price of 80 shows 40 whether BuyRate is 50 or 75.
                amount = GetCurrency(IIf(Shop(InShop).BuyRate = 100, Item(costItem).GetSalePrice, Item(costItem).GetSalePrice / 2), False)
                Dim team As MySkulls
                ' Shops whose PriceItem is 150 pay in item 150 instead. The amount is the item's
                ' specialPrice, and the halved currency amount above is replaced.
                If Shop(InShop).PriceItem = 150 Then
                    team = MySkulls.Bronze
                    ItemID = Shop(InShop).PriceItem
                    amount = Item(costItem).specialPrice
                Else
                    team = MySkulls.Normal
                End If
            Case 2
                ' The shop number and the slot must both pass NotValid. An empty slot (Item 0)
                ' draws no box.
                If NotValid(InShop, 255) Then Exit Sub
                If NotValid(slotNum, 36) Then Exit Sub
                With Shop(InShop).TradeItem(slotNum)
                    costItem = .Item
                    If costItem = 0 Then Exit Sub
                    ItemID = .CostItem
                    amount = GetCurrency(.CostValue, False)
                End With
            Case Else
                name = "Error"
                amount = "0"
        End Select

        ' The box is pulled left so it stays on screen. With X = 700 and ScreenWidth 800, 700 +
        ' 195 exceeds 800 by 95, so X becomes 605.
        If X + w > ScreenWidth Then X = X - ((X + w) - ScreenWidth)
        DrawBox(w, h, X, Y, getColor.Original, 1)

        ' The currency item's icon sits at the right end of the box. The left side shows a green
        ' GetText(9) heading, then the amount followed by the currency item's name.
        DrawItemIcon(ItemID, New Vector2(X + 161, Y + 2), dfColor, 0, Nothing, 0, Flip.Normal, False)

        DrawFonte(GetText(9, Nothing), getColor.Green, X + 7, Y + 2, 0, GameWindow, False, 3, 0, 0, 1)

        DrawFonte(amount & " " & GetItemName(ItemID, 0), dfColor, X + 7, Y + 16, 0, GameWindow, False, 3, 0, 0, 1)
    End Sub

    ' This looks for a shop item, given a specified x and y
    Public Function IsShopItem(ByVal X As Single, ByVal Y As Single) As Long
        Dim i As Long
        Dim px As Integer, py As Integer
        Dim DropLeft As Integer
        Dim DropBottom As Integer

        ' Returns the first slot 1..36 whose cell contains the mouse, or 0. Slots with Item
        ' outside 1..2000 are not tested, so clicking an empty cell gives 0.
        IsShopItem = 0

        ' Cycle through the shops maxtrades spaces
        px = getScreenPositionX(12, 0, False)
        py = getScreenPositionY(12, 0, False)

        ' This repeats DrawUI_Shop's layout in screen pixels: the 5 and 29 offsets and the
        ' 37-pixel pitch are multiplied by ScreenZoom. At zoom 1 with the window at (100, 50),
        ' slot 8 starts at (100 + 5 + 37, 50 + 29 + 37) = (142, 116).
        For i = 1 To 36
            If Shop(InShop).TradeItem(i).Item > 0 And Shop(InShop).TradeItem(i).Item <= 2000 Then

                'Find out what slotnumbers the mouse cursor is in (if any)
                DropLeft = CInt((px + (5 * ScreenZoom)) + ((5 * ScreenZoom) + 32 * ScreenZoom) * ((i - 1) Mod ShopColumns))
                DropBottom = CInt((py + (29 * ScreenZoom)) + ((5 * ScreenZoom) + 32 * ScreenZoom) * ((i - 1) \ ShopColumns))

                ' The test uses GlobalX and GlobalY, the same values every caller in this module
                ' passes as X and Y.
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(DropLeft, DropBottom), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                    IsShopItem = i
                    Exit Function
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Leaves the shop. It can notify the server, closes the currency dialog, closes an open forge
    ''' window and hides window 12. It then clears InShop and CurGUI, so it must run after anything
    ''' that still needs the shop record. Passing False skips the server message.
    ''' </summary>
    Public Sub Close_Shop(Optional ShopBool As Boolean = True)
        If ShopBool Then Send_CloseShop(True, True)
        modUI.UI_Currency.Close()
        If GUIWindow(64).Visible Then Close_Forge(False, True)
        If GUIWindow(12).Visible Then GUIAction(UIEnum.SHOP, True, False)
        InShop = 0
        CurGUI = 0
    End Sub

    '
    Public Sub BuyItem(ByVal isCash As Boolean, ByVal shopSlot As UShort, ByVal Quantity As Integer)
        ' bagSlot stays 0 unless a normal-shop branch picks a target slot. It is sent with the
        ' purchase, so every cash purchase sends 0.
        Dim bagSlot As UShort
        Try
            '
            Dim Cash As Long
            Dim i As Integer
            Select Case isCash ' [ BUY CASH ITEM ]
                Case True
                    If InCashShop = False Then Exit Sub
                    ' In the cash branch shopSlot selects the CashShop page and Quantity is used
                    ' as the slot index inside it. The whole branch only runs while InCashShop is
                    ' True.
                    With CashShop(shopSlot).Slot(Quantity)
                        Cash = PlayerCoins

                        If NotValid(.Item, 2000) Then Exit Sub
                        ' Not enough cash
                        If Cash < .Price Then
                            WaitingCoupon = True
                            UI_Coupon = 8
                            Exit Sub
                        End If

                        ' Check inventory
                        For i = 1 To 400
                            ' Item Empty
                            If PlayerCashInv(i).num = 0 Then
                                Exit For
                            End If
                            ' The 400 cash slots are scanned in order, and an empty slot or a
                            ' stackable copy of the item ends the scan. A non-stackable copy with
                            ' a Price of 0 stops the purchase. Reaching slot 400 without either
                            ' counts as a full inventory.
                            If PlayerCashInv(i).num = .Item Then
                                If Item(PlayerCashInv(i).num).Stackable Then
                                    Exit For
                                End If
                                If .Price = 0 Then Exit Sub
                            ElseIf i = 400 Then
                                ' Full Inventory
                                WaitingCoupon = True
                                UI_Coupon = 7
                                Exit Sub
                            End If
                        Next
                    End With
                Case False ' [ BUY NORMAL ITEM ]
                    ' Both the selection and the shop number must pass NotValid, although the
                    ' trade record read is TradeItem(shopSlot).
                    If NotValid(SelectedShopSlot, 36) Then Exit Sub
                    If NotValid(InShop, 255) Then Exit Sub
                    With Shop(InShop).TradeItem(shopSlot)
                        ' Cash here is the held count of the cost item from HasItem. The second
                        ' argument is True only when the cost item has Rarity 2.
                        Cash = HasItem(.CostItem, CBool(IIf(Item(.CostItem).Rarity = 2, True, False))) ' Not valid interface item

                        ' The price check covers only items that are not Forge, not Crafting and
                        ' not Rarity 7. With CostValue 50 and Quantity 3, at least 150 of the cost
                        ' item must be held.
                        If Not Item(.Item).Type = ItemType.Forge Then

                            If Not Item(.Item).Type = ItemType.Crafting Then
                                If Not Item(.Item).Rarity = 7 Then
                                    If Cash < .CostValue * Quantity Then
                                        CheckLogMsg(GetText(24, Item(.CostItem).Name), getColor.Red)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        '
                        Select Case Item(.Item).Type
                            ' Forge and crafting purchases are sent with no further client checks
                            ' and bagSlot 0.
                            Case ItemType.Forge
                            Case ItemType.Crafting
                            Case ItemType.Haircut
                                ' A haircut cannot be bought if it would change nothing. A Clinic
                                ' refuses the player's current style, and a Barber refuses the
                                ' player's current colour. A Circus refuses while the player is
                                ' polymorphed. Any other shop needs room in the cash inventory.
                                If Shop(InShop).Type = ShopType.Clinic Then
                                    If Player(MyIndex).GetHair = Shop(InShop).TradeItem(SelectedShopSlot).Haircut.Sprite Then Exit Sub
                                ElseIf Shop(InShop).Type = ShopType.Barber Then
                                    If Player(MyIndex).GetHairColor = Shop(InShop).TradeItem(SelectedShopSlot).Haircut.Color Then Exit Sub
                                ElseIf Shop(InShop).Type = ShopType.Circus Then
                                    If Player(MyIndex).GetPolymorph > 0 Then Exit Sub
                                Else
                                    ' The first empty slot is remembered, but a stackable copy of
                                    ' the item found later replaces it and ends the scan. At slot
                                    ' 400 a remembered empty slot is accepted; otherwise message
                                    ' 23 reports a full inventory.
                                    For i = 1 To 400
                                        ' Item Empty
                                        If PlayerCashInv(i).num = 0 And bagSlot = 0 Then
                                            bagSlot = i
                                        ElseIf PlayerCashInv(i).num = Shop(InShop).TradeItem(shopSlot).Item Then
                                            If Item(PlayerCashInv(i).num).Stackable Then
                                                bagSlot = i
                                                Exit For
                                            End If
                                        ElseIf i = 400 Then
                                            If bagSlot > 0 Then
                                                Exit For
                                            End If
                                            ' Full Inventory
                                            CheckLogMsg(GetText(23, Nothing), getColor.Red)
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            Case Else
                                If Not Shop(InShop).Type = ShopType.Spell Then
                                    ' Rarity 2 items go to the 400-slot cash inventory and
                                    ' everything else to the 49-slot inventory, using the same
                                    ' remember-the-first-empty scan.
                                    If Item(.Item).Rarity = 2 Then
                                        For i = 1 To 400
                                            ' Item Empty
                                            If PlayerCashInv(i).num = 0 And bagSlot = 0 Then
                                                bagSlot = i
                                            ElseIf PlayerCashInv(i).num = Shop(InShop).TradeItem(shopSlot).Item Then
                                                If Item(PlayerCashInv(i).num).Stackable Then
                                                    bagSlot = i
                                                    Exit For
                                                End If
                                            ElseIf i = 400 Then
                                                If bagSlot > 0 Then
                                                    Exit For
                                                End If
                                                ' Full Inventory
                                                CheckLogMsg(GetText(23, Nothing), getColor.Red)
                                                Exit Sub
                                            End If
                                        Next
                                    Else
                                        For i = 1 To 49
                                            ' Item Empty
                                            If PlayerInv(i).ID = 0 And bagSlot = 0 Then
                                                bagSlot = i
                                            ElseIf PlayerInv(i).ID = Shop(InShop).TradeItem(shopSlot).Item Then
                                                If Item(PlayerInv(i).ID).Stackable Then
                                                    ' A stack is joined only if it stays at 2000 or
                                                    ' below. Holding 1990 and buying 20 gives 2010, so
                                                    ' the scan keeps looking for an empty slot.
                                                    If PlayerInv(i).Value + Quantity > 2000 Then
                                                    Else
                                                        bagSlot = i
                                                        Exit For
                                                    End If
                                                End If
                                            ElseIf i = 49 Then
                                                If bagSlot > 0 Then
                                                    Exit For
                                                End If
                                                ' Full Inventory
                                                CheckLogMsg(GetText(23, Nothing), getColor.Red)
                                                Exit Sub
                                            End If
                                        Next
                                    End If

                                    ' Item 1030 carries a pin index in ItemValue, which must be
                                    ' 0..50. If the player's PlayerPin entry for it is already
                                    ' set, message 288 is shown instead.
                                    If .Item = 1030 Then
                                        If .ItemValue < 0 Or .ItemValue > 50 Then Exit Sub
                                        If PlayerPin(.ItemValue) Then
                                            CheckLogMsg(GetText(288, Nothing), getColor.Red)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                        End Select
                    End With
            End Select

            ' Reached only when every client check passed. The server receives the mode, the slot,
            ' the quantity and the chosen bag slot.
            Send_BuyItem(isCash, shopSlot, Quantity, bagSlot)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for buying a shop slot. It does nothing while any currency menu is open, and
    ''' slot 0 shows message 485.
    ''' </summary>
    Public Sub Input_BuyItem(ByVal Slot As Integer)
        If CurrencyMenu > 0 Then Exit Sub
        If Slot > 0 Then
            Dim HasShopSlot As Boolean
            ' Kinds 1 to 5 buy one unit at once with no RequiredVar check. Other kinds refuse
            ' slots whose RequiredVar is above ServerGlobalVar. For a stackable item with
            ' ItemValue 1 they ask for a quantity.
            Select Case Shop(InShop).Type
                Case 1, 2, 3, 4, 5
                    HasShopSlot = False
                Case Else
                    HasShopSlot = Item(Shop(InShop).TradeItem(Slot).Item).Stackable And Shop(InShop).TradeItem(Slot).ItemValue = 1
                    If Shop(InShop).TradeItem(Slot).RequiredVar > ServerGlobalVar Then
                        CheckLogMsg(GetText(5, Nothing), getColor.Red)
                        Exit Sub
                    End If
            End Select

            If HasShopSlot Then
                If Not inString() Then
                    ' tmpCurrencyItem and CurrencyMenu 5 tell the currency dialog which item it is
                    ' buying. The dialog is skipped while text input is active.
                    tmpCurrencyItem = Shop(InShop).TradeItem(Slot).Item
                    GUIAction(UIEnum.CURRENCY, False, False)
                    CurrencyMenu = 5 'Buy Item
                End If
            Else
                BuyItem(False, Slot, 1)
            End If
        Else
            CheckLogMsg(GetText(485, Nothing), getColor.Red)
        End If
    End Sub

    ''' <summary>
    ''' Starts selling an inventory slot, either into the player's own store or to the current shop.
    ''' It needs a slot that passes NotValid, window 5 visible and no text input. Both paths end by
    ''' opening the currency dialog to choose an amount.
    ''' </summary>
    Public Sub Input_SellItem(ByVal invSlot As Byte, ByVal isPlayerStore As Boolean)
        Dim ItemFree As Boolean
        Dim i As Integer
        Dim itemNum As Integer
        '
        Try
            ' Check subscript out of range
            If NotValid(invSlot, 49) Then Exit Sub
            If Not GUIWindow(5).Visible Or inString() Then Exit Sub

            ' Get the item num
            itemNum = GetInvItemNum(invSlot)
            ' Avoid selling prohibited items
            If Not Item(itemNum).CanTrade Then
                CheckLogMsg(GetText(43, Nothing), getColor.Red)
                Exit Sub
            End If

            Select Case isPlayerStore
                Case True
                    ' Store path: it proceeds only while PlayerStore.Status is False and the
                    ' store's Vendor is this player.
                    If PlayerStore.Status Or Not PlayerStore.Vendor = MyIndex Then Exit Sub

                    ' Check is there a free Slot
                    For i = 0 To 4
                        If PlayerStore.List(i).Item.ID = 0 Then
                            ItemFree = True
                        End If
                    Next

                    If Not ItemFree Then
                        CreateLogMsg(GetText(23, Nothing), getColor.Red)
                        Exit Sub
                    End If

                    '
                    Call modUI.UI_Currency.Open(10, invSlot, False)

                Case Else
                    '  
                    If Not Item(itemNum).CanSale Then
                        CheckLogMsg(GetText(43, Nothing), getColor.Red)
                        Exit Sub
                    End If

                    ' Check Shop
                    If Shop(InShop).PriceItem = 150 Then
                        If Item(itemNum).specialPrice = 0 Then
                            ' Check shop sold
                            CheckLogMsg(GetText(486, Nothing), getColor.Red)
                            Exit Sub
                        End If
                    Else
                        ' Check shop buy rate
                        If Shop(InShop).BuyRate = 0 Then
                            ' Check shop sold
                            CheckLogMsg(GetText(486, Nothing), getColor.Red)
                            Exit Sub
                        End If
                    End If

                    ' Item Price OK!
                    modUI.UI_Currency.Open(2, invSlot, False)
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Handle 1 is mouse down, 2 is mouse up over the window's buttons, and 3 buys the slot under
    ''' the cursor. myButton 1 is the only button acted on.
    ''' </summary>
    Public Sub Input_Shop(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim shopslot As Integer
        Select Case Handle
            Case 1
                ' A slot is selected only when HandleMouseDownByWindow returns False for the
                ' press.
                If Not HandleMouseDownByWindow(UIEnum.SHOP, 50, 0) Then

                    Select Case myButton
                        Case 1

                            If Handle = 1 Then
                                shopslot = IsShopItem(GlobalX, GlobalY)
                                If shopslot > 0 Then
                                    ' Selection is refused for spells above the player's level
                                    ' (message 509), for Clinic slots with sprite 0 and for Barber
                                    ' slots in the Original colour. DrawUI_Shop and
                                    ' DrawShopItemDesc skip those same entries.
                                    Select Case Shop(InShop).Type
                                        Case ShopType.Spell
                                            If Spell(Shop(InShop).TradeItem(shopslot).ItemValue).LevelReq > Player(MyIndex).GetLevel() Then
                                                CheckLogMsg(GetText(509, Spell(Shop(InShop).TradeItem(shopslot).ItemValue).LevelReq), getColor.Red)
                                                Exit Sub
                                            End If
                                        Case ShopType.Clinic
                                            If Shop(InShop).TradeItem(shopslot).Haircut.Sprite = 0 Then Exit Sub
                                        Case ShopType.Barber
                                            If Shop(InShop).TradeItem(shopslot).Haircut.Color = getColor.Original Then Exit Sub
                                    End Select

                                    ' SelectedShopSlot drives the preview panel, the price display
                                    ' and buttons 45, 190 and the learn button.
                                    SelectedShopSlot = shopslot

                                End If
                            End If
                        Case 2
                    End Select
                End If
            Case 2
                If myButton = 1 Then
                    Dim windowID As Integer = 12
                    Dim value As Integer = 50
                    Dim over As Boolean = False
                    Dim button As Integer
                    For i As Integer = 1 To value
                        ' Buttons 1..50 of window 12 are tested in turn. HandleMouseUpByWindow
                        ' returns the button id and sets over, and the loop stops once over
                        ' becomes True.
                        button = HandleMouseUpByWindow(windowID, i, over)
                        If button = 97 OrElse button = GUIWindow(12).button(7) Then
                            If InShop > 0 And CurGUI = 12 Then
                                Close_Shop(True)
                            End If
                        ElseIf button = 45 Then
                            Input_BuyItem(SelectedShopSlot)
                        ElseIf button = 44 Then
                            ' Button 44 has two uses. In shops priced in item 1251 it claims the
                            ' mastery reward, which needs all three stars and inventory room for
                            ' ServerOption.Mastery. In any other shop it sells the selected
                            ' inventory slot.
                            If Shop(InShop).PriceItem = 1251 Then
                                If PlayerStarsCount = 3 Then
                                    If InventoryFree(ServerOption.Mastery.Num, ServerOption.Mastery.Value, True) Then
                                        Send_Button(UIEnum.SHOP, 0, 0, Nothing, 0)
                                    End If
                                Else
                                    CheckLogMsg(GetText(685, Nothing), getColor.Red)
                                End If
                            Else
                                'Sell Item
                                Input_SellItem(SelectedInvSlot, False)
                            End If
                        ElseIf button = 189 Then
                            BarberDirection = Not BarberDirection
                        ElseIf button = 190 Then
                            Input_BuyItem(SelectedShopSlot)
                        ElseIf button = GUIWindow(12).button(6) Then 'Learn Spell
                            ' Learning checks run in this order, each stopping with its own
                            ' message. They are the level requirement, the target spell not yet
                            ' held in the 42 spell slots, a monster card level above 0, enough
                            ' achievement points for exp, and the required item somewhere in the
                            ' 49 inventory slots.
                            Dim spellNum As Integer = Shop(InShop).TradeItem(SelectedShopSlot).ItemValue
                            If NotValid(spellNum, 255) Then Exit Sub

                            If Spell(spellNum).LevelReq > Player(MyIndex).GetLevel Then
                                CheckLogMsg(GetText(509, Spell(spellNum).LevelReq), getColor.Red)
                                Exit Sub
                            End If

                            For spellSlot As Integer = 1 To 42
                                If PlayerSpells(spellSlot).Spell = Spell(spellNum).Int(MasterSkillVariables.Spell) Then
                                    CheckLogMsg(GetText(406, Nothing), getColor.Red)
                                    Exit Sub
                                End If
                            Next

                            If Not PlayerCards(Spell(spellNum).Int(MasterSkillVariables.monstercard)).Level > 0 Then
                                CheckLogMsg(GetText(408, GetNpcName(Card(Spell(spellNum).Int(MasterSkillVariables.monstercard)).Num)), getColor.Red)
                                Exit Sub
                            End If

                            If Player(MyIndex).GetAchievementPoints < Spell(spellNum).Int(MasterSkillVariables.exp) Then
                                CheckLogMsg(GetText(409, Nothing), getColor.Red)
                                Exit Sub
                            End If

                            ' The scan stops on the first slot holding the required item. Only
                            ' reaching slot 49 without a match reports it missing.
                            For invSlot As Integer = 1 To 49
                                If PlayerInv(invSlot).id = Spell(spellNum).Int(MasterSkillVariables.reqitem) Then
                                    Exit For
                                ElseIf invSlot = 49 Then
                                    CheckLogMsg(GetText(410, Nothing), getColor.Red)
                                    Exit Sub
                                End If
                            Next

                            ' The server receives the selected shop slot, not the spell number.
                            Send_Button(UIEnum.MASTERSKILL, 1, SelectedShopSlot, Nothing, 0)
                        End If
                        If over Then
                            Exit For
                        End If
                    Next
                ElseIf myButton = 2 Then
                End If
            Case 3
                If myButton = 1 Then
                    shopslot = IsShopItem(GlobalX, GlobalY)
                    Select Case Shop(InShop).Type
                        ' Kinds 1, 3 and 4 ignore Handle 3. Other kinds buy the slot under the
                        ' cursor through Input_BuyItem, which applies the quantity dialog and
                        ' RequiredVar rules.
                        Case 1, 3, 4 'Barbershop
                            Exit Sub
                    End Select
                    If shopslot > 0 Then
                        Input_BuyItem(shopslot)
                    End If
                End If
        End Select
    End Sub
End Module

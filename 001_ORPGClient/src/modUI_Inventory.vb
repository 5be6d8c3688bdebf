' Draws the player's 49-slot inventory grid and the item tooltip beside it, and turns mouse input
' on the grid into drag, swap, drop, trade, sell, deposit and use actions. DrawUI_Inventory and
' IsInvItem use the same 7-column, 36-pixel slot layout, so a hit test lands on the icon drawn
' there. DrawInventoryItemDesc finds the hovered slot and calls DrawItemDescription, which draws a
' frame chosen by item type. drawItemStats then stacks the primary, secondary, element and
' description panels downward, each reporting whether it drew so the next one moves up into any
' unused space. Clicks flow through Input_Inventory, and a double click goes to
' Inventory_DoubleClick, which runs CanUseItem before SendUseItem. Shared globals such as
' DragInvSlotNum, SelectedInvSlot, CurrencyMenu and enhanceSlot carry state between these calls.
Imports SFML.Graphics

Module modUI_Inventory
    ''' <summary>
    ''' Inventory slot of the enchantment item last used, set by CanUseItem instead of sending a use
    ''' request, and reset to 0 whenever the player right-clicks the grid.
    ''' </summary>
    Public enhanceSlot As Byte

    ''' <summary>
    ''' One label/value row for the stat panels; AddDescStat stores TransparentColor in Color when
    ''' the given colour has zero alpha.
    ''' </summary>
    Public Structure DescStatRec
        Dim Name As String
        Dim Value As String
        Dim Color As Color
    End Structure

    ''' <summary>
    ''' Draws the window background, title and both PlayerCalaveras totals, then the 49 slots as a
    ''' 7x7 grid; x and y are the window's screen position and size is the background's width and
    ''' height.
    ''' </summary>
    Public Sub DrawUI_Inventory(x As Integer, y As Integer, size As Vector2)
        Dim i As UShort
        Dim num As UShort
        Dim pic As UShort
        Dim top As Integer
        Dim Left As Integer
        Dim Message As String

        With GUIWindow(UIEnum.INVENTORY)
            ' The background is drawn only once UI textures are loaded, that is when the texture
            ' count is above zero.
            If GraphicFiles(MyTexture.UI).Max > 0 Then
                RenderTexture(Tex_UI(.pic).graphic.texture, x, y, 0, 0, size.x, size.y, size.x, size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
            DrawUITitle(UIEnum.INVENTORY, New Vector2(x, y), lang.Custom, Nothing, 4)
            ' Each total is right-aligned against a fixed edge (154 and 262) and placed at the
            ' height of buttons 5 and 6, the same buttons Input_Inventory uses to open the
            ' currency dialogue for index 0 and index 1.
            DrawFonte(PlayerCalaveras(0).ToString("N0"), dfColor, x + rightAlign(PlayerCalaveras(0).ToString("N0"), 154, 1), y + Buttons(GUIWindow(UIEnum.INVENTORY).button(5)).Y - 1, 0, GameWindow, False, 1, 0, 0, 1.0F)
            DrawFonte(PlayerCalaveras(1).ToString("N0"), dfColor, x + rightAlign(PlayerCalaveras(1).ToString("N0"), 262, 1), y + Buttons(GUIWindow(UIEnum.INVENTORY).button(6)).Y - 1, 0, GameWindow, False, 1, 0, 0, 1.0F)

            ' Slots run from 1 to 49, the same range IsInvItem scans, so a slot drawn here can
            ' always be hit-tested.
            For i = 1 To 49
                num = GetInvItemNum(i)

                ' Item numbers outside 1 to 2000 count as empty slots, the same bound IsInvItem
                ' and DrawItemDescription use.
                If num > 0 And num <= 2000 Then

                    pic = Item(num).Pic

                    ' The slot being dragged is skipped, so the grid shows it empty until the drag
                    ' ends on mouse up.
                    If DragInvSlotNum = i Then GoTo Continue_Next
                    If pic > 0 And pic <= GraphicFiles(MyTexture.item).Max Then

                        ' Cells are 32 pixels with a 4-pixel gap; for slot 9, row (9-1)\7 = 1 and
                        ' column (9-1) Mod 7 = 1, so top = y+75 and left = x+49.
                        top = y + 39 + (36 * ((i - 1) \ 7))
                        Left = x + 13 + (36 * ((i - 1) Mod 7))

                        ' The slot frame from texture 18 is drawn first, so the item icon is
                        ' painted over it.
                        RenderTexture(Tex_UI(18).graphic.texture, Left, top, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        DrawItemIcon(num, New Vector2(Left, top), Item(num).temp.color, 0, Nothing, 0, Flip.Normal, False)

                        ' The highlight appears only in a shop, in the bank or in the player's own
                        ' store, where a left click sets SelectedInvSlot instead of starting a
                        ' drag.
                        If InShop > 0 Or InBank Or MyIndex = PlayerStore.Vendor Then
                            If SelectedInvSlot = i And SelectedInvType = False Then
                                ' The highlight is the right-hand 32x32 cell (source x 32) of
                                ' texture 174.
                                RenderTexture(Tex_UI(174).graphic.texture, Left, top, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                        End If
                        ' A stack count appears only for values above 1; the number goes 21 pixels
                        ' lower and, after -1 then +2, one pixel right of the icon, formatted by
                        ' ConvertCurrency.
                        If GetInvItemValue(i) > 1 Then
                            top = top + 21
                            Left = Left - 1
                            Message = GetInvItemValue(i).ToString()
                            DrawFonte(ConvertCurrency(CLng(Message)), dfColor, Left + 2, top, 0, GameWindow, False, 1, 0, 0, 1.0F)
                        End If
                    End If
                End If
Continue_Next:
            Next
        End With
    End Sub

    ''' <summary>
    ''' Draws a 112x17 strip, then a 17x17 marker from texture 151 in each class column whose
    ''' ClassReq is not 1; columns are 19 pixels apart and start at pos.x+19.
    ''' </summary>
    Public Sub drawClassIcons(itemId As UShort, pos As Vector2, Optional Color As Color = Nothing)
        Dim c As Integer
        Dim n As Integer
        ' Items with no type get no class row at all.
        If Item(itemId).Type = ItemType.NoneType Then Exit Sub
        RenderTexture(Tex_Misc(45), pos.x + 19, pos.y, 0, 0, 112, 17, 112, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        ' n is the class index and c the column it is drawn in; classes 2 and 3 swap places, as do
        ' 4 and 5, so class 2's marker goes at column 3, that is pos.x+57.
        For n = 1 To 6
            Select Case n
                Case 1
                    c = 1
                Case 2
                    c = 3
                Case 3
                    c = 2
                Case 4
                    c = 5
                Case 5
                    c = 4
                Case 6
                    c = 6
            End Select

            ' Any ClassReq value other than 1, including 0, gets a marker.
            If Item(itemId).ClassReq(n) <> 1 Then
                ' A Color left as Nothing falls back to dfColor.
                RenderTexture(Tex_UI(151).graphic.texture, pos.x + c * 19, pos.y, 0, 0, 17, 17, 17, 17, CType(IIf(Color <> Nothing, Color, dfColor), Color), GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the tooltip height for an item: the height of texture 146 minus 291, which
    ''' DrawItemDescription also uses as its frame height, plus a per-type extra. Types no case
    ''' lists, such as Spells, return 0. With a 500-pixel texture, a weapon gives 209+155 = 364.
    ''' </summary>
    Public Function GetItemDescHeight(itemId As UShort) As Integer
        With Item(itemId)
            Select Case .Type
                Case ItemType.NoneType, ItemType.recipe, ItemType.pets, ItemType.Potion, ItemType.Bait, ItemType.Cosmetic, ItemType.key, ItemType.Food, ItemType.Scripted, ItemType.Forge, ItemType.weaponskin
                    Dim tmp As Integer = Tex_UI(146).graphic.texture.Size.Y - 291
                    ' And binds tighter than Or, so potions and food always get the extra 42, and
                    ' other types get it only when the description is neither empty nor "Vacio.".
                    If .Desc <> "Vacio." And .Desc <> "" Or .Type = ItemType.Potion Or .Type = ItemType.Food Then tmp = tmp + 42
                    GetItemDescHeight = tmp
                Case ItemType.Weapon To ItemType.Rings, ItemType.francotirador
                    Dim tmp As Integer = Tex_UI(146).graphic.texture.Size.Y - 291
                    tmp = tmp + 155

                    GetItemDescHeight = tmp
                Case ItemType.Runes
                    GetItemDescHeight = Tex_UI(146).graphic.texture.Size.Y - 291 + 65
                Case ItemType.glider
                    Dim tmp As Integer = Tex_UI(146).graphic.texture.Size.Y - 291
                    tmp = tmp + 40
                    GetItemDescHeight = tmp
                Case ItemType.Enchantment
                    GetItemDescHeight = Tex_UI(146).graphic.texture.Size.Y - 291 + 65
                Case ItemType.RandomBox
                    ' Random boxes and artifacts measure from the full texture height minus 24
                    ' rather than minus 291.
                    Dim tmp As Integer = Tex_UI(146).graphic.texture.Size.Y - 24
                    GetItemDescHeight = tmp
                Case ItemType.Artifact
                    Dim tmp As Integer = Tex_UI(146).graphic.texture.Size.Y - 24
                    GetItemDescHeight = tmp
            End Select
        End With
    End Function

    ''' <summary>
    ''' Draws wrapped text in a panel built from slices of texture 148: a 4-pixel top (source y
    ''' 114), one 12-pixel row per line (source y 118) and a 6-pixel bottom (source y 149).
    ''' </summary>
    Public Sub DrawDesc(ByVal Desc As String, ByVal Pos As Vector2, Optional Height As Integer = 0)
        Dim lines As Byte
        Try
            ' "Vacio." is treated the same as an empty description here, in GetItemDescHeight and
            ' in DrawItemDescription.
            If Not String.IsNullOrEmpty(Desc) And Desc <> "Vacio." Then

                ' WrapText wraps at 160 pixels in font 3 and returns the count through lines,
                ' which is then raised by one; if lines ends at 3, the rows sit at +4, +16 and +28
                ' and the bottom at Pos.y+16+24 = +40.
                WrapText(Desc, 3, 160S, lines)
                If lines >= 0 Then lines = lines + 1

                RenderTexture(Tex_UI(148).graphic.texture, Pos.x, Pos.y, 0, 114, 195, 4, 195, 4, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                For I As Integer = 1 To lines
                    RenderTexture(Tex_UI(148).graphic.texture, Pos.x, Pos.y + 4 + ((I - 1) * 12), 0, 118, 195, 12, 195, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                Next

                RenderTexture(Tex_UI(148).graphic.texture, Pos.x, Pos.y + 16 + ((lines - 1) * 12), 0, 149, 195, 6, 195, 6, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' The text is drawn after the panel, 7 pixels in and 2 down, wrapped with the same
                ' font, 12-pixel line height and 160-pixel width as the rows.
                DrawFonte(Desc, dfColor, Pos.x + 7, Pos.y + 2, 0, GameWindow, False, 3, 12, 160, 1.0F)
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed so a bad item does not abort the rest of the frame.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' shopSlot and Slot default to 0. Slot is the enhancement level shown as "(+N)". stat holds
    ''' the per-item upgrade bonuses that feed the name colour and the primary stats. amounts and
    ''' Plus are the same two values under the names some callers pass them by.
    ''' </summary>
    Public Sub DrawItemDescription(ByVal itemId As UShort, ByVal X As Integer, Y As Integer, Optional shopSlot As Byte = Nothing, Optional Slot As Byte = Nothing, Optional stat As UShort() = Nothing, Optional amounts As Byte = 0, Optional Plus As UShort() = Nothing)
        ' amounts and Plus are checked before anything else, so when a caller passes both forms,
        ' amounts and Plus win over Slot and stat.
        If amounts > 0 Then Slot = amounts
        If Plus IsNot Nothing Then stat = Plus
        Dim LineColor As Color
        Dim Width As Integer
        Dim Height As Integer
        Dim ItemName As String
        Dim priceStr As String
        Dim sLine As String
        Dim tmpString As Byte

        Try
            ' An item id outside 1 to 2000 draws nothing.
            If NotValid(itemId, 2000) Then Exit Sub

            ' Verificamos si la descripción es el tutorial inicial
            If Player(MyIndex).GetLevel < 2 And shopSlot = 0 And InShop = 0 And Not GUIWindow(UIEnum.FORGE).Visible Then
                X -= 120
                Y += 1

                DrawBox(317, 50, X, Y - 1, getColor.Original, 0)
                DrawFonte(GetText(140, Nothing), dfColor, X + 8, Y, 0, GameWindow, False, 1, 0, 0, 1.0F)
                DrawFonte(GetText(141, Nothing), dfColor, X + 8, Y + 15, 0, GameWindow, False, 1, 0, 0, 1.0F)
                DrawFonte(GetText(142, Nothing), dfColor, X + 8, Y + 30, 0, GameWindow, False, 1, 0, 0, 1.0F)
            Else
                With Item(itemId)
                    ' These window-based sizes are overwritten by every type case below with the
                    ' size of texture 146.
                    Width = GUIWindow(UIEnum.GUI_DESCRIPTION).Width * ScreenZoom
                    Height = GUIWindow(UIEnum.GUI_DESCRIPTION).Height * ScreenZoom

                    ' ItemName can later get a "(+N)" suffix or a shop reward name, and it is
                    ' drawn last in the rarity colour.
                    ItemName = GetItemName(itemId, 0)
                    ' priceStr holds the rarity label from GetItemRarityName, which is drawn at
                    ' X+76, Y+37 in each branch.
                    priceStr = GetItemRarityName(Item(itemId).Rarity)

                    If GetPlayerAccess(MyIndex) = AccessLevel.Admin Then
                        ' Admins in debug mode see the id, picture, paperdoll sprite and sale
                        ' prices 48 pixels above the box.
                        If Options.Debug Then DrawFonte($"{itemId} (PIC:{Item(itemId).Pic} PDL:{Item(itemId).Paperdoll.sprite} SALE:{Item(itemId).GetSalePrice()} - {Item(itemId).specialPrice})", dfColor, X, Y - 48, 0, GameWindow, False, 1, 0, 0, 1.0F)
                    End If

                    Select Case .Type
                        ' Non-equipment types share this frame, taken from source row Height*2 of
                        ' texture 146, while equipment, runes and gliders take source row 0.
                        Case ItemType.NoneType, ItemType.recipe, ItemType.pets, ItemType.Potion, ItemType.Bait, ItemType.Cosmetic, ItemType.key, ItemType.Food, ItemType.Scripted, ItemType.RandomBox, ItemType.Forge, ItemType.weaponskin, ItemType.Spells, ItemType.Artifact
                            Dim tIndex As Integer = 146
                            Width = Tex_UI(tIndex).graphic.texture.Size.X
                            Height = Tex_UI(tIndex).graphic.texture.Size.Y - 291

                            ' In the cash shop, Y is lowered so the frame plus an allowance (100
                            ' for title frames, 55 with a description) ends at ScreenHeight; with
                            ' ScreenHeight 600, Height 209 and Y 400, 400+209+55 = 664, so Y
                            ' becomes 600-264 = 336.
                            If InCashShop Then
                                If .Int(ItemInt.Type) = CosmeticType.TitlesFrames Then
                                    If Y + Height + 100 > ScreenHeight Then Y = ScreenHeight - (Height + 100)
                                Else
                                    If .Desc <> "Vacio." And .Desc <> "" Then
                                        If Y + Height + 55 > ScreenHeight Then Y = ScreenHeight - (Height + 55)
                                    End If
                                End If
                            End If

                            RenderTexture(Tex_UI(tIndex).graphic.texture, X, Y, 0, Height * 2, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            drawClassIcons(itemId, New Vector2(X + 57, Y + 73))
                            ' The 64x64 item icon sits at X+7, Y+26 in every branch; the shop
                            ' cases below paint a reward icon over it.
                            DrawItemIcon(itemId, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)

                            ' For a shop slot, recipes and forge items show the reward's icon, and
                            ' item 1030 shows the item of the slot's Pins entry at 48 pixels,
                            ' offset to X+19, Y+34.
                            If shopSlot > 0 AndAlso InShop > 0 Then
                                If .Type = ItemType.recipe Then
                                    DrawItemIcon(Crafting(Shop(InShop).TradeItem(shopSlot).ItemValue).Reward, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                                ElseIf .Type = ItemType.Forge Then
                                    DrawItemIcon(Forge(Shop(InShop).TradeItem(shopSlot).ItemValue).reward.num, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                                Else
                                    If itemId = 1030 Then
                                        DrawItemIcon(Pins(Shop(InShop).TradeItem(shopSlot).ItemValue).Item, New Vector2(X + 19, Y + 34), Item(itemId).temp.color, 0, New Vector2(48, 48), 0, Flip.Normal, True)
                                    End If
                                End If
                            End If

                            DrawFonte(priceStr, dfColor, X + 76, Y + 37, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            ' shopSlot is passed as itemValue, so drawItemStats can look up
                            ' Shop(InShop).TradeItem for recipes, forge items and item 1030.
                            drawItemStats(itemId, New Vector2(X, Y), shopSlot)
                            DrawFonte(modGameLogic.GetItemEquipmentName(itemId), dfColor, X + 76, Y + 24, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            Exit Select

                        ' Weapon To Rings depends on the enum order of ItemType, as
                        ' IsEquipmentItem does; francotirador is listed on its own.
                        Case ItemType.Weapon To ItemType.Rings, ItemType.francotirador
                            Dim tIndex As Integer = 146
                            Width = Tex_UI(tIndex).graphic.texture.Size.X
                            Height = Tex_UI(tIndex).graphic.texture.Size.Y - 291

                            RenderTexture(Tex_UI(tIndex).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawItemIcon(itemId, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                            DrawFonte(priceStr, dfColor, X + 76, Y + 37, 0, GameWindow, False, 3, 0, 0, 1.0F)

                            ' The enhancement int is the item's maximum level, and Slot is the
                            ' current one; with a maximum of 5 and Slot 2, the line reads "3 "
                            ' plus text 527 plus "s", with no "s" when one level is left and no
                            ' line once Slot reaches the maximum.
                            If GetItemInt(itemId, MyItemInt.Enhancement) > 0 Then
                                If GetItemInt(itemId, MyItemInt.Enhancement) - Slot > 0 Then
                                    DrawFonte($"{GetItemInt(itemId, MyItemInt.Enhancement) - Slot} {GetText(527, Nothing)}{(IIf(GetItemInt(itemId, MyItemInt.Enhancement) - Slot > 1, "s", ""))}", dfColor, X + 76, Y + 51, 0, GameWindow, False, 3, 0, 0, 1.0F)
                                End If
                            End If

                            drawClassIcons(itemId, New Vector2(X + 57, Y + 73))

                            If GetItemInt(itemId, MyItemInt.Enhancement) > 0 Then
                                ' The "(+N)" suffix appears only on items that can be enhanced and
                                ' that have at least one level.
                                If Slot > 0 Then ItemName = $"{ItemName} (+{Slot})"
                            End If

                            ' For equipment, itemId itself is passed as itemValue, and Slot, the
                            ' upgrade bonuses and Height are passed on to the primary stats.
                            drawItemStats(itemId, New Vector2(X, Y), itemId, Slot, stat, Height)
                            DrawFonte(modGameLogic.GetItemEquipmentName(itemId), dfColor, X + 76, Y + 23, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            Exit Select

                        Case ItemType.Runes
                            Dim tIndex As Integer = 146
                            Width = Tex_UI(tIndex).graphic.texture.Size.X
                            Height = Tex_UI(tIndex).graphic.texture.Size.Y - 291

                            RenderTexture(Tex_UI(tIndex).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawItemIcon(itemId, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                            DrawFonte(priceStr, dfColor, X + 76, Y + 37, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            ' Each stat requirement above 0 is drawn at the same point, X+74,
                            ' Y+48.
                            For cd As Integer = 1 To 6
                                If .Stat_Req(cd) > 0 Then DrawText(1, $"Req {GetStatName(cd)}: { .Stat_Req(cd)}", New Vector2(X + 74, Y + 48), dfColor, GameWindow, 0, 0, 13)
                            Next
                            drawClassIcons(itemId, New Vector2(X + 57, Y + 73))
                            drawItemStats(itemId, New Vector2(X, Y))
                            DrawFonte(modGameLogic.GetItemEquipmentName(itemId), dfColor, X + 76, Y + 24, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            Exit Select
                        Case ItemType.glider
                            Dim tIndex As Integer = 146
                            Width = Tex_UI(tIndex).graphic.texture.Size.X
                            Height = Tex_UI(tIndex).graphic.texture.Size.Y - 291

                            RenderTexture(Tex_UI(tIndex).graphic.texture, X, Y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            ' The icon comes from the item number stored in Int(3) of the glider's
                            ' projectile, not from the glider itself.
                            DrawItemIcon(Projectil(Item(itemId).ProjecTil).Int(3), New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                            DrawFonte(priceStr, dfColor, X + 76, Y + 37, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            For cd As Integer = 1 To 6
                                If .Stat_Req(cd) > 0 Then DrawText(1, $"Req {GetStatName(cd)}: { .Stat_Req(cd)}", New Vector2(X + 74, Y + 48), dfColor, GameWindow, 0, 0, 13)
                            Next
                            drawClassIcons(itemId, New Vector2(X + 57, Y + 73))
                            ' drawItemStats works on that projectile item, so its type picks the
                            ' panels, while the glider id goes in as itemValue.
                            drawItemStats(Projectil(Item(itemId).ProjecTil).Int(3), New Vector2(X, Y), itemId)
                            DrawFonte(modGameLogic.GetItemEquipmentName(itemId), dfColor, X + 76, Y + 24, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            Exit Select
                        ' Enchantments use the generic frame row but smaller cash-shop allowances
                        ' (82 and 41) and no class icons.
                        Case ItemType.Enchantment
                            Dim tIndex As Integer = 146
                            Width = Tex_UI(tIndex).graphic.texture.Size.X
                            Height = Tex_UI(tIndex).graphic.texture.Size.Y - 291

                            If InCashShop Then
                                If .Int(ItemInt.Type) = CosmeticType.TitlesFrames Then
                                    ' With ScreenHeight 600 and Height 209, a title frame at Y 400
                                    ' moves to 600-291 = 309.
                                    If Y + Height + 82 > ScreenHeight Then Y = ScreenHeight - (Height + 82)
                                Else
                                    If .Desc <> "Vacio." And .Desc <> "" Then
                                        If Y + Height + 41 > ScreenHeight Then Y = ScreenHeight - (Height + 41)
                                    End If
                                End If
                            End If

                            RenderTexture(Tex_UI(tIndex).graphic.texture, X, Y, 0, Height * 2, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawItemIcon(itemId, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)

                            If shopSlot > 0 AndAlso InShop > 0 Then
                                If .Type = ItemType.recipe Then
                                    DrawItemIcon(Crafting(Shop(InShop).TradeItem(shopSlot).ItemValue).Reward, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                                ElseIf .Type = ItemType.Forge Then
                                    DrawItemIcon(Forge(Shop(InShop).TradeItem(shopSlot).ItemValue).reward.num, New Vector2(X + 7, Y + 26), Item(itemId).temp.color, 0, New Vector2(64, 64), 0, Flip.Normal, False)
                                End If
                            End If

                            DrawFonte(priceStr, dfColor, X + 76, Y + 37, 0, GameWindow, False, 3, 0, 0, 1.0F)
                            ' As in the generic branch, shopSlot becomes itemValue for
                            ' drawItemStats.
                            drawItemStats(itemId, New Vector2(X, Y), shopSlot)
                            DrawFonte(modGameLogic.GetItemEquipmentName(itemId), dfColor, X + 76, Y + 24, 0, GameWindow, False, 3, 0, 0, 1.0F)
                    End Select

                    ' Requirement lines stack upward from Y+78 in steps of 8, with tmpString
                    ' counting the lines; a level requirement then a sex requirement land at Y+70
                    ' and Y+62.
                    For d As Integer = 0 To 6
                        If d = 0 Then
                            If .LevelReq > 0 Then
                                tmpString = tmpString + 1

                                ' The level label depends on the tool type; other items use text
                                ' 59, or text 682 for Maestria rarity.
                                Select Case .Tool
                                    Case ToolType.Herramienta
                                        sLine = $"{Trim(GetText(531, Nothing))}"
                                    Case ToolType.Arpon
                                        sLine = $"{Trim(GetText(530, Nothing))}"
                                    Case ToolType.Rastrillo
                                        sLine = $"{Trim(GetText(529, Nothing))}"
                                    Case ToolType.Horno
                                        sLine = $"{Trim(GetText(707, Nothing))}"
                                    Case ToolType.Pie_de_Cabra
                                        sLine = $"{Trim(GetText(528, Nothing))}"
                                    Case Else
                                        sLine = $"{IIf(Item(itemId).Rarity <> ItemRarity.Maestria, GetText(59, Nothing), GetText(682, Nothing)).Trim()}"
                                End Select
                                DrawFonte($"{sLine}: { .LevelReq}".ToUpper, dfColor, X + 13, Y + 78 - (8 * tmpString), 0, GameWindow, False, 8, 0, 0, 1.0F)
                            Else
                                ' "Mentor" is shown only when there is no level requirement.
                                If .UInt16(ItemInt16.Mentor) > 0 Then
                                    tmpString = tmpString + 1
                                    sLine = "Mentor"
                                    DrawFonte(sLine.ToUpper, dfColor, X + 13, Y + 78 - (8 * tmpString), 0, GameWindow, False, 8, 0, 0, 1.0F)
                                End If
                            End If

                            If .Int(ItemInt.Sex) > 0 Then
                                tmpString = tmpString + 1
                                ' Sex is stored as the code plus one, so 1 shows MALE and any
                                ' higher value shows FEMALE; CanUseItem compares GetSex against
                                ' the same stored value minus one.
                                DrawFonte($"SEX: {IIf(.Int(ItemInt.Sex) - 1 = 0, "MALE", "FEMALE")}", dfColor, X + 13, Y + 78 - (8 * tmpString), 0, GameWindow, False, 8, 0, 0, 1.0F)
                            End If

                            If .Int(ItemInt.honor) > 0 Then
                                tmpString = tmpString + 1
                                DrawFonte($"HONOR: { .Int(ItemInt.honor)}", dfColor, X + 13, Y + 78 - (8 * tmpString), 0, GameWindow, False, 8, 0, 0, 1.0F)
                            End If
                        ' Indexes 1 to 6 are the stat requirements; enchantments skip them because
                        ' DrawPrimaryStats lists their Stat_Req values as bonuses instead.
                        ElseIf .Stat_Req(d) > 0 And Not .Type = ItemType.Enchantment Then
                            tmpString = tmpString + 1
                            DrawFonte($"{GetStatName(d)}: { .Stat_Req(d)}", dfColor, X + 13, Y + 78 - (8 * tmpString), 0, GameWindow, False, 8, 0, 0, 1.0F)
                        End If
                    Next

                    ' The colour combines the rarity with the sum of the upgrade bonuses in stat;
                    ' see GetItemColor.
                    LineColor = GetItemColor(.Rarity, stat)

                    ' For a shop slot, recipes and forge items get the reward's name added, and
                    ' item 1030's name becomes its pin item's name followed by " Pin".
                    If shopSlot > 0 Then
                        If .Type = ItemType.recipe Then
                            ItemName = ItemName & $" {GetItemName(Crafting(Shop(InShop).TradeItem(shopSlot).ItemValue).Reward, 0)}"
                        ElseIf .Type = ItemType.Forge Then
                            ItemName = ItemName & $" {GetItemName(Forge(Shop(InShop).TradeItem(shopSlot).ItemValue).reward.num, 0)}"
                        Else
                            If itemId = 1030 Then
                                ItemName = $"{GetItemName(Pins(Shop(InShop).TradeItem(shopSlot).ItemValue).Item, 0)} Pin"
                            End If
                        End If
                    End If

                    ' Names wider than 170 pixels in font 3 switch to DrawText at size 11, so long
                    ' names still fit the frame.
                    If GetFontWidth(ItemName, 3) > 170 Then
                        DrawText(1, ItemName, New Vector2(X + 6, Y + 4), LineColor, GameWindow, 0, 0, 11)
                    Else
                        DrawFonte(ItemName, LineColor, X + 7, Y + 3, 0, GameWindow, False, 3, 0, 0, 1.0F)
                    End If
                End With
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a single-row panel: a 4-pixel top, a 32-pixel body with the icon and "itemvalue name",
    ''' and a 6-pixel bottom at +36. It sets extraY to 41 so the caller can place the description
    ''' below it.
    ''' </summary>
    Public Sub DrawScriptItem(itemId As UShort, itemvalue As UShort, position As Vector2, ByRef extraY As Integer)
        Const item_size = 32
        Dim itemname As String

        RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y, 0, 114, 195, 4, 195, 4, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y + 4, 0, 118, 195, item_size, 195, item_size, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        DrawItemIcon(itemId, New Vector2(position.x + 6, position.y + 4), dfColor, 0, Nothing, 0, Flip.Normal, False)

        itemname = $"{itemvalue} {GetItemName(itemId, 0)}"
        ' As in DrawItemDescription, names wider than 160 pixels switch to DrawText at size 12.
        If GetFontWidth(itemname, 3) > 160 Then
            DrawText(1, itemname, New Vector2(position.x + 40, position.y + 10), dfColor, GameWindow, 0, 0, 12)
        Else
            DrawFonte(itemname, dfColor, position.x + 40, position.y + 10, 0, GameWindow, False, 3, 0, 0, 1.0F)
        End If

        RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y + 36, 0, 149, 195, 6, 195, 6, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        extraY = 41
    End Sub

    ''' <summary>
    ''' Lists the rewards of RandomItem(randomnum), one 32-pixel row each, and returns the panel
    ''' height through extraY.
    ''' </summary>
    Public Sub DrawRandomRewardsDesc(randomnum As UShort, position As Vector2, Optional ByRef extraY As Integer = 0)
        Dim items_row As Byte
        Dim sLine As String
        Dim class_icon As Vector2 = New Vector2(0, 0)
        Dim classitem As Byte

        Try
            With RandomItem(randomnum)
                ' Counts the filled entries among indexes 0 to 10. Rows are later read from
                ' indexes 0 to count-1, so filled entries must be packed from the start of the
                ' list.
                For I As Integer = 0 To 10
                    If .item(I).num > 0 Then
                        items_row = items_row + 1
                    End If
                    ' With no rewards the method returns before drawing, and extraY keeps the
                    ' caller's value (0 by default), so the description starts at position.y.
                    If items_row = 0 And I = 10 Then
                        Exit Sub
                    End If
                Next

                RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y, 0, 114, 195, 4, 195, 4, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                For r As Integer = 1 To items_row
                    class_icon = New Vector2(0, 0)
                    classitem = 0
                    RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y + 4 + ((r - 1) * 32), 0, 118, 195, 32, 195, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                    DrawItemIcon(RandomItem(randomnum).item(r - 1).num, New Vector2(position.x + 6, position.y + 4 + ((r - 1) * 32)), dfColor, 0, Nothing, 0, Flip.Normal, False)

                    ' For class-based boxes, the first class whose ClassReq is 0 labels the row
                    ' with its class icon and text 758, and class_icon.y lifts the name 6 pixels
                    ' to make room.
                    If .classBased Then
                        For n As Integer = 1 To 6
                            If Item(.item(r - 1).num).ClassReq(n) = 0 Then
                                classitem = n
                                Exit For
                            End If
                        Next
                    End If

                    If classitem > 0 Then
                        DrawClassIcon(classitem, New Vector2(position.x + 5, position.y + ((r - 1) * 32) + 19))

                        class_icon.y = 6
                        DrawFonte(GetText(758, {GetClassName(classitem)}), dfColor, position.x + 40, position.y + ((r - 1) * 32) + 17, 0, GameWindow, False, 3, 0, 0, 1.0F)
                    Else
                        ' Rows without a class label show the drop chance as "N%" under the icon
                        ' when luck is above 0.
                        If RandomItem(randomnum).item(r - 1).luck > 0 Then
                            sLine = $"{RandomItem(randomnum).item(r - 1).luck}%"
                            DrawFonte(sLine, dfColor, position.x + 12, position.y + ((r - 1) * 32) + 17, 0, GameWindow, False, 8, 0, 0, 1.0F)
                        End If
                    End If

                    sLine = $"{ .item(r - 1).value} {GetItemName(.item(r - 1).num, 0)}"
                    If GetFontWidth(sLine, 3) > 160 Then
                        DrawText(1, sLine, New Vector2(position.x + 40, position.y + ((r - 1) * 32) + (10 - class_icon.y)), dfColor, GameWindow, 0, 0, 12)
                    Else
                        DrawFonte(sLine, dfColor, position.x + 40, position.y + ((r - 1) * 32) + (10 - class_icon.y), 0, GameWindow, False, 3, 0, 0, 1.0F)
                    End If
                Next
                RenderTexture(Tex_UI(148).graphic.texture, position.x, position.y + 36 + ((items_row - 1) * 32), 0, 149, 195, 6, 195, 6, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' The height covers the top slice, the rows and the bottom slice; three rewards
                ' give 41 + 2*32 = 105.
                extraY = 41 + ((items_row - 1) * 32)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the tooltip for the hovered slot, but only when the inventory is visible and is the
    ''' window in ClickOnGUI, and never while dragging or in the cash shop.
    ''' </summary>
    Public Sub DrawInventoryItemDesc()
        Dim i As Integer
        Dim Position As Vector2

        With GUIWindow(UIEnum.INVENTORY)
            If .Visible = False Or Not (ClickOnGUI = UIEnum.INVENTORY) Then Exit Sub
            If DragInvSlotNum > 0 Or InCashShop Then Exit Sub

            i = IsInvItem(GlobalX, GlobalY)
            ' The tooltip sits to the left of the window, offset by the description width. With
            ' zoom the offset is worked out in scaled pixels and then divided back; for .X 800,
            ' width 200 and zoom 2, x = (800-400)/2 = 200.
            If .Zoom Then
                Position = New Vector2(.X - GUIWindow(UIEnum.GUI_DESCRIPTION).Width * ScreenZoom, .Y + 11 * ScreenZoom)
                Position = New Vector2(Position.x / ScreenZoom, Position.y / ScreenZoom)
            Else
                Position = New Vector2(.X - GUIWindow(UIEnum.GUI_DESCRIPTION).Width - 1, .Y + 11)
            End If

            If i > 0 Then
                Dim tmpInv = GetPlayerInvItem(i)

                If InShop > 0 Then
                    ' Show = True means no cost panel; it starts True only for shops with BuyRate
                    ' 0.
                    Dim Show As Boolean = Shop(InShop).BuyRate = 0

                    ' Shops whose PriceItem is 150 decide instead by the item's specialPrice,
                    ' showing no cost only when it is 0.
                    If Shop(InShop).PriceItem = 150 Then
                        Show = Item(tmpInv.num).specialPrice = 0
                    End If

                    Select Case Item(tmpInv.num).BindType
                        Case 1, 3
                            ' Bind types 1 and 3 always hide the cost unless rarity is 7.
                            If Item(tmpInv.num).Rarity <> 7 Then Show = True
                    End Select

                    ' When a cost is shown the description moves down 35 pixels to make room for
                    ' DrawItemCost; shops of type 1 show no description.
                    If Shop(InShop).Type <> 1 Then DrawItemDescription(tmpInv.num, Position.x, Position.y + IIf(Show = False, 35, 0))
                    If Not Show Then DrawItemCost(1, i, Position.x, Position.y)

                Else
                    ' Outside shops the slot's enhancement level and upgrade bonuses are passed,
                    ' which drive the "(+N)" suffix, the remaining-levels line and the name
                    ' colour.
                    DrawItemDescription(tmpInv.num, Position.x, Position.y, , tmpInv.slot, tmpInv.StatToUpgrade)
                End If
                ' tmpInv is cleared after use.
                tmpInv = Nothing
            End If

        End With

    End Sub

    Public Function IsEquipmentItem(itmNum As UShort) As Boolean
        ' Inclusive range Weapon to Rings in ItemType order; francotirador counts only if its enum
        ' value falls inside that range.
        Return Item(itmNum).Type >= ItemType.Weapon And Item(itmNum).Type <= ItemType.Rings
    End Function

    ''' <summary>
    ''' Returns the first slot from 1 to 49 whose 32x32 cell contains GlobalX and GlobalY, or 0 when
    ''' none does. With emptySlot False, only slots holding an item from 1 to 2000 can match.
    ''' </summary>
    Public Function IsInvItem(X As Integer, Y As Integer, Optional emptySlot As Boolean = False) As Byte
        Dim skipSlot As Boolean
        Dim slotX As Integer
        Dim slotY As Integer

        For slot As Byte = 1 To 49
            If Not emptySlot Then
                If GetInvItemNum(slot) <= 0 Or GetInvItemNum(slot) > 2000 Then skipSlot = True
            End If

            If Not skipSlot Then
                With GUIWindow(UIEnum.INVENTORY)
                    If .Zoom Then
                        ' Under zoom every offset and the cell pitch scale together; at zoom 2,
                        ' slot 8 (row 1, column 0) sits at .X+26, .Y+78+72 with a 64x64 hit box.
                        slotX = .X + 13 * ScreenZoom + ((4 * ScreenZoom + 32 * ScreenZoom) * ((slot - 1) Mod 7))
                        slotY = .Y + 39 * ScreenZoom + ((4 * ScreenZoom + 32 * ScreenZoom) * ((slot - 1) \ 7))
                    Else
                        ' The unzoomed layout is the same as DrawUI_Inventory's, so hits match the
                        ' drawn icons.
                        slotX = .X + 13 + (36 * ((slot - 1) Mod 7))
                        slotY = .Y + 39 + (36 * ((slot - 1) \ 7))
                    End If
                End With

                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(slotX, slotY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                    IsInvItem = slot
                    Exit For
                End If
            End If

            ' skipSlot lives outside the loop, so it is reset here, otherwise one empty slot would
            ' hide every slot after it.
            skipSlot = False
        Next
    End Function

    ''' <summary>
    ''' Drops an inventory item only while the player is alive, not running a store, and not in the
    ''' bank, a shop or a trade.
    ''' </summary>
    Public Sub DropInventoryItem(invSlot As Byte)
        If Not Player(MyIndex).IsAlive() Then Exit Sub
        If PlayerStore.Status Then Exit Sub

        If Not InBank And InShop = 0 And Not InTrade Then
            ' Slot 0 (a right click off the grid) and an open currency dialogue do nothing.
            If invSlot <> 0 AndAlso CurrencyMenu = 0 Then
                If Item(PlayerInv(invSlot).id).Stackable Then
                    ' A stack of more than one opens the currency dialogue (CurrencyMenu 1, with
                    ' the slot kept in tmpCurrencyItem) to ask how many to drop; single items and
                    ' non-stackables send a drop of 1 at once.
                    If PlayerInv(invSlot).value > 1 Then
                        If inString() Then Exit Sub
                        CurrencyMenu = 1
                        tmpCurrencyItem = invSlot
                        textCurrency = ""
                        GUIAction(UIEnum.CURRENCY, False, False)
                    Else
                        SendDropItem(invSlot, 1)
                    End If
                Else
                    SendDropItem(invSlot, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the rarity label in Spanish when Options.Lang is "ES" and in English otherwise; any
    ''' rarity not listed reads as Common.
    ''' </summary>
    Public Function GetItemRarityName(Rarity As Byte) As String
        If Rarity = ItemRarity.Coleccionable Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Coleccionable", "Collectible"), String)
        ElseIf Rarity = ItemRarity.Premium Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Premium", "Premium"), String)
        ElseIf Rarity = ItemRarity.PVP Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "PvP", "PvP"), String)
        ElseIf Rarity = ItemRarity.Dojo Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Dojo!", "Dojo!"), String)
        ElseIf Rarity = ItemRarity.Maestria Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Maestría", "Mastery"), String)
        ElseIf Rarity = ItemRarity.Raro Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Raro", "Rare"), String)
        ElseIf Rarity = ItemRarity.Epico Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Épico", "Epic"), String)
        ElseIf Rarity = ItemRarity.Unico Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Único", "Unique"), String)
        ElseIf Rarity = ItemRarity.Legendario Then
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Legendario", "Legendary"), String)
        Else
            GetItemRarityName = CType(IIf(Options.Lang = "ES", "Común", "Common"), String)
        End If
    End Function

    ''' <summary>
    ''' Picks the name colour: collectible, premium, PvP, dojo and mastery rarities get fixed
    ''' colours, and the others are coloured by the total of the upgrade bonuses.
    ''' </summary>
    Public Function GetItemColor(ByVal Rarity As Byte, Optional ByVal itemStat As UShort() = Nothing) As Color
        Dim statBonus As Integer

        ' The bonus total sums every element of itemStat; {1,2,0} gives 3.
        If Not IsNothing(itemStat) Then
            For s As Integer = 0 To UBound(itemStat)
                statBonus = statBonus + itemStat(s)
            Next s
        End If

        If Rarity = ItemRarity.Coleccionable Then
            Return getColor.Aquamarine
        ElseIf Rarity = ItemRarity.Premium Then
            Return getColor.Yellow
        ElseIf Rarity = ItemRarity.PVP Then
            Return dfColor
        ElseIf Rarity = ItemRarity.Dojo Then
            Return getColor.Pink
        ElseIf Rarity = ItemRarity.Maestria Then
            Return ColorRGBA(140, 94, 56, 255)
        Else

            ' A total from 2 to 18 falls into a tier and overrides the rarity colour, so a
            ' legendary item with bonus 3 shows in sky blue; totals of 0, 1 or above 18 fall back
            ' to the rarity colour.
            Select Case statBonus
                Case 2 To 3
                    Return getColor.SkyBlue
                Case 4 To 5
                    Return ColorRGBA(131, 203, 65, 255)
                Case 6 To 12
                    Return ColorRGBA(172, 100, 255, 255)
                Case 13 To 18
                    Return ColorRGBA(100, 100, 255, 255)
                Case Else
                    If Rarity = ItemRarity.Raro Then
                        Return ColorRGBA(214, 98, 34, 255)
                    ElseIf Rarity = ItemRarity.Epico Then
                        Return getColor.Brown
                    ElseIf Rarity = ItemRarity.Unico Then
                        Return getColor.Red
                    ElseIf Rarity = ItemRarity.Legendario Then
                        Return ColorRGBA(200, 200, 0, 255)
                    Else
                        Return dfColor
                    End If
            End Select
        End If
    End Function

    ''' <summary>
    ''' Formats Data with the difference y - x in brackets, 0 when they are equal; Data 10 with x 5
    ''' and y 8 gives "10(+3)", and with x 8 and y 5 gives "10(-3)".
    ''' </summary>
    Public Function getStrDamageType(ByVal Data As Integer, ByVal getVal As Vector2) As String
        Dim Modifier As Integer

        If getVal.x < getVal.y Then
            Modifier = getVal.y - getVal.x
        ElseIf getVal.x > getVal.y Then
            Modifier = getVal.y - getVal.x
        End If

        getStrDamageType = $"{Data}({IIf(Modifier > 0, "+", "")}{Modifier})"
    End Function

    ''' <summary>
    ''' Returns the item's base Add_Stat for Stat plus Bonus(Stat - 1), since the bonus array starts
    ''' at 0 and stats at 1; Stat 2 reads Bonus(1). An error is logged and gives 0.
    ''' </summary>
    Public Function GetItemStat(itemId As Integer, ByVal Stat As Stats, Optional Bonus As UShort() = Nothing) As Integer
        Try
            GetItemStat = Item(itemId).Add_Stat(Stat)
            If Not IsNothing(Bonus) Then
                GetItemStat = GetItemStat + Bonus(Stat - 1)
            End If
            Return GetItemStat
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Fills one panel row; a colour with zero alpha, including an omitted one, is stored as
    ''' TransparentColor.
    ''' </summary>
    Public Sub AddDescStat(ByRef PrimaryStat As DescStatRec, ByVal Name As String, ByVal Value As String, Optional Color As Color = Nothing)
        PrimaryStat.Name = Name
        PrimaryStat.Value = Value

        If IsNothing(Color) Then
            PrimaryStat.Color = TransparentColor
        Else
            PrimaryStat.Color = IIf(Color.A > 0, Color, TransparentColor)
        End If
    End Sub

    ''' <summary>
    ''' Builds up to 255 rows, from index 1 with s as the count, then draws a 195x65 panel of them
    ''' or a preview for some equipment types. It returns True when at least one row was added, and
    ''' drawItemStats then moves the next panel 64 pixels down.
    ''' </summary>
    Public Function DrawPrimaryStats(ByVal itmNum As Integer, ByVal X As Integer, ByVal Y As Integer, Optional bonus As UShort() = Nothing, Optional Height As Integer = 0)
        Dim s As Integer
        Dim t As Integer
        Dim statPrefix As String
        Dim stat(255) As DescStatRec

        If GetItemInt(itmNum, MyItemInt.Defense) > 0 Then
            s = s + 1
            AddDescStat(stat(s), "DEF: ", GetItemInt(itmNum, MyItemInt.Defense).ToString(), dfColor)
        End If
        If GetItemInt(itmNum, MyItemInt.MagicDefense) > 0 Then
            s = s + 1
            AddDescStat(stat(s), "M. DEF: ", GetItemInt(itmNum, MyItemInt.MagicDefense).ToString(), dfColor)
        End If
        ' BLEEDING
        If Item(itmNum).attribute.bleedingDamage > 0 Then
            s = s + 1
            AddDescStat(stat(s), "BLEEDING DMG: ", Item(itmNum).attribute.bleedingDamage.ToString(), dfColor)
        End If

        For t = 1 To 6
            ' The six base stats include the upgrade bonuses, so the same bonus array that colours
            ' the name raises these values.
            If GetItemStat(itmNum, t, bonus) > 0 Then
                s = s + 1

                AddDescStat(stat(s), $"{GetStatName(t)}: ", $"+{GetItemStat(itmNum, t, bonus)}", dfColor)
            End If
        Next

        With Item(itmNum)
            Select Case .Type
                Case ItemType.francotirador
                    ' francotirador rows come from the item's projectile and are skipped when no
                    ' projectile is set.
                    If Item(itmNum).ProjecTil > 0 Then
                        With Projectil(Item(itmNum).ProjecTil)
                            If .Damage > 0 Then
                                s = s + 1
                                AddDescStat(stat(s), "DMG: ", Math.Round(.Damage).ToString(), dfColor)
                            End If

                            If .Range > 0 Then
                                s = s + 1
                                AddDescStat(stat(s), "RNG: ", $"{Math.Round(.Range)}m", dfColor)
                            End If

                            If .Speed > 0 Then
                                s = s + 1
                                ' Projectile speed is divided by 1000; 1500 shows as "1.5".
                                AddDescStat(stat(s), "SPD: ", $"{ .Speed / 1000}", dfColor)
                            End If
                        End With
                    End If

                Case ItemType.Mount
                    If Item(itmNum).Speed > 0 Then
                        s = s + 1
                        ' Mount speed shows as a percentage above 100; Speed 250 gives "125%".
                        AddDescStat(stat(s), "SPD: ", $"{100 + (Item(itmNum).Speed / 10)}%", dfColor)
                    End If

                Case ItemType.Weapon
                    If Item(itmNum).Data2 > 0 Then
                        s = s + 1
                        ' Damage is sky blue when MType is above 0 and red otherwise.
                        AddDescStat(stat(s), "DMG: ", Item(itmNum).Data2.ToString(), CType(IIf(Item(itmNum).MType > 0, getColor.SkyBlue, getColor.Red), Color))
                    End If

                    If Item(itmNum).Speed > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "SPD: ", $"{Item(itmNum).Speed / 1000}s", dfColor)
                    End If

                    If Item(itmNum).Tool = 4 Then
                        s = s + 1
                        AddDescStat(stat(s), "FHP: ", Item(itmNum).amount.ToString(), dfColor)
                    End If

                Case ItemType.Potion
                    ' VitalMode indexes 0, 1 and 2 are HP, MP and EXP, with a percent sign when
                    ' consumable.percentage is set.
                    For v = 0 To 2
                        If Item(itmNum).VitalMode(v) > 0 Then
                            Dim Val = Item(itmNum).VitalMode(v)

                            Select Case v
                                Case 0
                                    s = s + 1
                                    AddDescStat(stat(s), "HP: ", CType(IIf(Item(itmNum).consumable.percentage = True, $"+{Val}%", $"+{Val}"), String), getColor.Red)
                                Case 1
                                    s = s + 1
                                    AddDescStat(stat(s), "MP: ", CType(IIf(Item(itmNum).consumable.percentage = True, $"+{Val}%", $"+{Val}"), String), getColor.SkyBlue)
                                Case Else
                                    s = s + 1
                                    AddDescStat(stat(s), "EXP: ", CType(IIf(Item(itmNum).consumable.percentage = True, $"+{Val}%", $"+{Val}"), String), getColor.Yellow)
                            End Select
                        End If
                    Next

                Case ItemType.Food
                    ' The loop runs through food types 1 to 36 but only matches the item's own
                    ' FoodType, and only the listed types add a row; durations come from FoodTime,
                    ' except type 16, which uses buffDuration.
                    For e = 1 To 36
                        If Item(itmNum).Int(ItemInt.FoodType) = e Then
                            With Item(itmNum)
                                Select Case e
                                    Case 1, 2 ' Hp Mp
                                        If Item(itmNum).amount > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), CType(IIf(e = 1, "HP: ", "MP: "), String), $"+{ .amount} ({ .Int(ItemInt.FoodTime)}s)", dfColor)
                                        End If
                                    Case 4, 5
                                        If Item(itmNum).amount > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), CType(IIf(e = 5, "M. DAMAGE: ", "DAMAGE: "), String), $"+{ .amount} ({ .Int(ItemInt.FoodTime)}s)", dfColor)
                                        End If
                                    Case 3, 20 ' Def mag def
                                        If Item(itmNum).amount > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), CType(IIf(e = 3, "DEFENSE: ", "M. DEFENSE: "), String), $"+{ .amount} ({ .Int(ItemInt.FoodTime)}s)", dfColor)
                                        End If
                                    Case 16 ' Speed
                                        If GetItemInt(itmNum, MyItemInt.buffDuration) > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), "SPEED: ", $"+100% for {GetItemInt(itmNum, MyItemInt.buffDuration)}s", dfColor)
                                        End If
                                    Case 23
                                        If Item(itmNum).amount > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), "CRITICAL DMG: ", $"+{ .amount} ({ .Int(ItemInt.FoodTime)}s)", dfColor)
                                        End If
                                    Case 24
                                        If Item(itmNum).Int(ItemInt.FoodTime) > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), "INVISIBILITY: ", $"{ .Int(ItemInt.FoodTime)}s", dfColor)
                                        End If
                                    Case 30, 31
                                        If Item(itmNum).amount > 0 Then
                                            s = s + 1
                                            AddDescStat(stat(s), CType(IIf(e = 30, "Max HP: ", "Max MP: "), String), $"+{ .amount} ({ .Int(ItemInt.FoodTime)}s)", dfColor)
                                        End If
                                End Select
                            End With
                        End If
                    Next

                Case ItemType.Runes
                    For p = 1 To 4 'ItemInt
                        Select Case p
                            Case 1
                                If Item(itmNum).Int(ItemInt.DirNum) > 0 Then
                                    s = s + 1
                                    ' DirNum is shown divided by 10, plus 1 when it is below 10;
                                    ' 25 gives "*2.5" and 5 gives "*1.5".
                                    AddDescStat(stat(s), $"{GetText(146, Nothing)}: ", $"*{(Item(itmNum).Int(ItemInt.DirNum) / 10) + IIf(Item(itmNum).Int(ItemInt.DirNum) >= 10, 0, 1)}", dfColor)
                                End If
                            Case 2
                                ' VitalMode is read at v - 1, and the label is HP, MP or EXP by
                                ' the Vitals value.
                                For v As Vitals = Vitals.HP To 3 'Vital
                                    If Item(itmNum).VitalMode(v - 1) > 0 Then
                                        s = s + 1

                                        statPrefix = CType(IIf(v = Vitals.HP, "HP: ", IIf(v = Vitals.MP, "MP: ", "EXP: ")), String)
                                        AddDescStat(stat(s), statPrefix, $"+{Item(itmNum).VitalMode(v - 1)}", dfColor)
                                    End If
                                Next
                            Case 3
                                ' Only one element row is added, with freeze taking precedence
                                ' over burn.
                                If Item(itmNum).Element(Elements.freeze) > 0 Then ' speed
                                    s = s + 1
                                    AddDescStat(stat(s), "FREEZE: ", $"{Item(itmNum).Element(Elements.freeze)}%")
                                ElseIf Item(itmNum).Element(Elements.burn) > 0 Then ' burn
                                    s = s + 1
                                    AddDescStat(stat(s), "BURN: ", $"{Item(itmNum).Element(Elements.burn)}%")
                                End If
                            Case 4
                                If Item(itmNum).Data2 > 0 Then
                                    s = s + 1
                                    AddDescStat(stat(s), "DAMAGE: ", $"+{Item(itmNum).Data2}")
                                End If

                        End Select
                    Next

                Case ItemType.Cosmetic

                    ' For these cosmetic kinds a row is reserved but left without a name, so the
                    ' panel and its preview are drawn while the empty row itself is skipped when
                    ' rows are drawn.
                    If Item(itmNum).Int(ItemInt.eqType) = CosmeticType.Sidekick Or Item(itmNum).Int(ItemInt.eqType) = CosmeticType.card Or Item(itmNum).Int(ItemInt.eqType) = CosmeticType.TitlesFrames Or Item(itmNum).Int(7) = CosmeticType.Legacy Or Item(itmNum).Int(7) = CosmeticType.Bandeau Then
                        s = s + 1
                    End If

                Case ItemType.Enchantment
                    For q = 1 To 6
                        ' An enchantment's Stat_Req values are shown here as the bonuses it
                        ' grants.
                        If .Stat_Req(q) > 0 Then
                            s = s + 1
                            AddDescStat(stat(s), $"{GetStatName(q)}: ", $"+{ .Stat_Req(q)}")
                        End If
                    Next


                Case ItemType.Bait
                    If Item(itmNum).amount > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "BAIT LUCK: ", Item(itmNum).amount.ToString())
                    End If

                Case Else
                    ' For equipment types with no case above, VitalMode(2) is shown as a fishing
                    ' experience percentage.
                    If IsEquipmentItem(itmNum) Then
                        If Item(itmNum).VitalMode(2) > 0 Then
                            s = s + 1
                            AddDescStat(stat(s), "FISHING EXP: ", $"{ .VitalMode(2)}%", getColor.Yellow)
                        End If
                    End If
            End Select
        End With

        ' HP and MP bonuses are added for every item type after the type-specific rows.
        For I As Integer = 1 To 2
            Select Case I
                Case 1
                    If Item(itmNum).HPBonus > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "HP: ", $"+{ Item(itmNum).HPBonus}", getColor.Red)
                    End If
                Case 2
                    If Item(itmNum).MPBonus > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "MP: ", $"+{ Item(itmNum).MPBonus}", getColor.SkyBlue)
                    End If
            End Select
        Next

        If Item(itmNum).Int(ItemInt.hprevisor) > 0 Then
            s = s + 1
            AddDescStat(stat(s), "HPR: ", $"+{ Item(itmNum).Int(ItemInt.hprevisor)}", getColor.Red)
        End If
        If Item(itmNum).Int(ItemInt.mprevigor) > 0 Then
            s = s + 1
            AddDescStat(stat(s), "MPR: ", $"+{ Item(itmNum).Int(ItemInt.mprevigor)}", getColor.SkyBlue)
        End If

        If s > 0 Then
            ' The panel is the 195x65 slice at the top of texture 148.
            RenderTexture(Tex_UI(148).graphic.texture, X, Y, 0, 0, 195, 65, 195, 65, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            ' eqType chooses a preview instead of the rows: 2 draws the walking sprite of NPC
            ' number amount, 4 draws sprite number amount, and 6 draws font texture amount, red
            ' when IsColoredFont says so.
            If Item(itmNum).Int(ItemInt.eqType) = 2 Then
                DrawNpcWalk(Npc(Item(itmNum).amount).Int(NpcInt.Sprite), New Vector2(X + 64, Y - 2), 0, False, False)

            ElseIf Item(itmNum).Int(ItemInt.eqType) = 4 Then
                DrawNpcWalk(Item(itmNum).amount, New Vector2(X + 64, Y - 2), 0, False, False)

            ElseIf Item(itmNum).Int(ItemInt.eqType) = 6 Then
                RenderTexture(Tex_Fonts(Item(itmNum).amount), X + 16, Y + 24, 0, 0, 160, 16, 160, 16, CType(IIf(IsColoredFont(Item(itmNum).amount), getColor.Red, dfColor), Color), GameWindow, 0, False, False, 0, False, Flip.Normal)
            ElseIf Item(itmNum).Int(ItemInt.eqType) = 10 Then
                ' When the projectile picture is out of range the method returns False, so the
                ' caller does not move down by the panel height.
                If Not drawProjectileAnimation(itmNum, X, Y) Then
                    Return False
                End If

            ElseIf Item(itmNum).Int(ItemInt.eqType) = 11 Then
                ' Emoji numbers run from amount to FoodTime, centred on X+67; with amount 3 and
                ' FoodTime 5, Total is 2 and the icons sit at X+27, X+67 and X+107.
                Dim Total = Item(itmNum).Int(ItemInt.FoodTime) - Item(itmNum).amount
                For p = 0 To Total
                    DrawEmojiIcon(Item(itmNum).amount + p, X + 67 + (p * 40) - ((40 * Total) / 2), Y - 1, 2, False)
                Next
            Else
                For I As Integer = 1 To s
                    ' Rows reserved without a name, as for cosmetics, are skipped here.
                    If Not String.IsNullOrEmpty(stat(I).Name) Then
                        With stat(I)
                            ' A label longer than four characters once spaces are removed is drawn
                            ' with its value as one string in the left column, so "M. DEF: " (6)
                            ' is drawn whole while "DEF: " (4) is split.
                            If .Name.Replace(" ", "").Length > 4 Then
                                DrawFonte($"{ .Name}{ .Value}", .Color, X + 8, Y - 9 + (I * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                            Else
                                ' Short labels go in two columns: rows 1 to 5 on the left at X+8
                                ' and X+44, and rows 6 and up on the right at X+105 and X+143,
                                ' starting again at the top, so row 6 lands at Y-9+11 = Y+2.
                                Select Case I
                                    Case 1 To 5
                                        DrawFonte(.Name, .Color, X + 8, Y - 9 + (I * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                                        DrawFonte(.Value, .Color, X + 44, Y - 9 + (I * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                                    Case Else
                                        DrawFonte(.Name, .Color, X + 105, Y - 9 + ((I - 5) * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                                        DrawFonte(.Value, .Color, X + 143, Y - 9 + ((I - 5) * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                                End Select
                            End If
                        End With
                    End If
                Next
            End If
        End If
        Return s > 0
    End Function

    ''' <summary>
    ''' Draws the projectile preview for DrawPrimaryStats. Values of projectilAnimation below 10
    ''' show a frame of the projectile's animation, and larger values show the projectile picture
    ''' sliding right. It returns False only when the picture number is out of range.
    ''' </summary>
    Public Function drawProjectileAnimation(itemId As UShort, x As Integer, y As Integer) As Boolean
        Dim AnimFrame As Integer
        Dim AnimLoop As Integer
        Dim Pic As UShort
        Dim tmpProjectil = Item(itemId).ProjecTil

        If projectilAnimation < 10 Then
            ' Frames come from a 5-column sheet of 192-pixel cells; a value of 7 gives AnimFrame 1
            ' and AnimLoop 1, so source cell (192, 192).
            AnimFrame = (projectilAnimation - 1) \ 5
            AnimLoop = (projectilAnimation - 1) Mod 5

            With Animation(Projectil(tmpProjectil).Animation)
                RenderTexture(AnimationsGFX(.layer(1).sprite), x - 60, y - 54 + .layer(1).offset.y, 192 * AnimLoop, 192 * AnimFrame, 192, 192, 192, 192, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End With
        Else
            Pic = Projectil(tmpProjectil).Pic
            If modGameLogic.NotValid(Pic, modFiles.GraphicFiles(modFiles.MyTexture.Projectil).Max) Then Return False
            ' The sprite moves 12 pixels per step of projectilMoveAnimation; textures wider than
            ' 32 pixels switch frame with chatShowLine, and narrower ones always use frame 0.
            DrawMapProjectil(Projectil(tmpProjectil).Pic, CType(IIf(Tex_Projectil(Pic).Size.X > 32, IIf(chatShowLine = "|", 0, 1), 0), Byte), New Vector2(x + (projectilMoveAnimation * 12) + 49, y + 18), 90)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds a row for each secondary attribute above 0, draws them as "label: value" lines on a
    ''' 195x51 panel, and returns True when at least one row was added, which moves the next panel
    ''' down 50.
    ''' </summary>
    Public Function DrawSecondaryStats(itemId As UShort, ByVal Pos As Vector2, Optional Bonus As Byte() = Nothing)
        Dim s As Byte
        Dim stat(12) As DescStatRec
        For I As Integer = 0 To 14
            Select Case I
                Case 0
                    If Item(itemId).attribute.dodge > 0 Then
                        s = s + 1
                        ' Dodge, skull, bronze skull and experience values are stored in tenths;
                        ' dodge 25 shows "+2.5%".
                        AddDescStat(stat(s), GetText(736, Nothing), $"+{(Item(itemId).attribute.dodge / 10)}%", dfColor)
                    End If
                Case 1
                    If Item(itemId).attribute.skull > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), GetText(737, Nothing), $"+{(Item(itemId).attribute.skull / 10)}%", dfColor)
                    End If
                Case 2
                    If Item(itemId).attribute.bronzeSkull > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), GetText(738, Nothing), $"+{(Item(itemId).attribute.bronzeSkull / 10)}%", dfColor)
                    End If
                Case 3
                    If Item(itemId).attribute.expPenalty > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), GetText(739, Nothing), $"+{(Item(itemId).attribute.expPenalty / 10)}%", dfColor)
                    End If
                Case 4
                    If Item(itemId).Int(ItemInt.crit) > 0 Then
                        s = s + 1
                        ' Tools show their crit as "Critical Hit N%"; other items use text 479
                        ' with a plain "+N".
                        If IsTool(Item(itemId).Tool) Then
                            AddDescStat(stat(s), "Critical Hit", $"{Item(itemId).Int(ItemInt.crit)}%", dfColor)
                        Else
                            AddDescStat(stat(s), GetText(479, Nothing), $"+{Item(itemId).Int(ItemInt.crit)}", dfColor)
                        End If
                    End If
                Case 5
                    If Item(itemId).Int(ItemInt.rewardpoint) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), GetText(147, Nothing), $"+{Item(itemId).Int(ItemInt.rewardpoint)}%", dfColor)
                    End If
                Case 6
                    If Item(itemId).Int(ItemInt.expPoint) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), GetText(145, Nothing), $"+{Item(itemId).Int(ItemInt.expPoint)}%", dfColor)
                    End If
                Case 7
                    If Item(itemId).extraStat(0) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "Fishing Luck", $"+{Item(itemId).extraStat(0)}%", dfColor)
                    End If
                Case 9
                    ' The magic shield row applies only to items whose Type is 12.
                    If Item(itemId).Type = 12 Then
                        If Item(itemId).VitalMode(0) > 0 Then
                            s = s + 1
                            AddDescStat(stat(s), "Magic Shield HP", $"+{Item(itemId).VitalMode(0)}", dfColor)
                        End If
                    End If
                Case 10
                    If Item(itemId).UInt16(ItemInt16.MP_Reduction) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "MP Reduction", $"+{Item(itemId).UInt16(ItemInt16.MP_Reduction)}", dfColor)
                    End If
                Case 11
                    If Item(itemId).UInt16(ItemInt16.MoleHp) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "Mole HP", $"+{Item(itemId).UInt16(ItemInt16.MoleHp)}", dfColor)
                    End If
                Case 12
                    If Item(itemId).extraStat(2) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "Loot Magnet", $"{Item(itemId).extraStat(2)}%", dfColor)
                    End If
                Case 13
                    ' Shield Breaker reads Int(2) of the item's projectile.
                    If Projectil(Item(itemId).ProjecTil).Int(2) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "Shield Breaker", $"{Projectil(Item(itemId).ProjecTil).Int(2)}%", dfColor)
                    End If
                Case 14
                    If Item(itemId).extraStat(1) > 0 Then
                        s = s + 1
                        AddDescStat(stat(s), "Dodge Reduction", $"{Item(itemId).extraStat(1)}%", dfColor)
                    End If
            End Select
        Next

        If s > 0 Then
            ' The panel is the 51-pixel slice at source y 64 of texture 148, and lines fall 11
            ' pixels apart from Pos.y+3.
            RenderTexture(Tex_UI(148).graphic.texture, Pos.x, Pos.y, 0, 64, 195, 51, 195, 51, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            For I As Integer = 1 To s
                If Not IsNothing(stat(I)) Then
                    With stat(I)
                        DrawFonte($"{ .Name}: { .Value}", .Color, Pos.x + 8, Pos.y - 8 + (I * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                    End With
                End If
            Next
        End If
        Return s > 0
    End Function

    ''' <summary>
    ''' For elements 1 to 4 it adds a damage row and a chance row when each is above 0, draws them
    ''' on a 195x41 panel, and returns True when any row was added, which moves the description down
    ''' 40.
    ''' </summary>
    Public Function DrawElementStats(itemId As UShort, ByVal Pos As Vector2, Optional Bonus As Byte() = Nothing)
        Dim s As Byte
        Dim stat(12) As DescStatRec

        For I As Integer = 1 To 4
            If Item(itemId).Element(I) > 0 Then
                s = s + 1
                AddDescStat(stat(s), $"{GetEnumName(I, GetType(Elements))} Damage: ", $"+{Item(itemId).Element(I)}", dfColor)
            End If
            If Item(itemId).ElementChance(I) > 0 Then
                s = s + 1
                AddDescStat(stat(s), $"{GetEnumName(I, GetType(Elements))}: ", $"{Item(itemId).ElementChance(I)}%", dfColor)
            End If
        Next

        If s > 0 Then
            RenderTexture(Tex_UI(148).graphic.texture, Pos.x, Pos.y, 0, 114, 195, 41, 195, 41, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            For I As Integer = 1 To s
                If Not IsNothing(stat(I)) Then
                    With stat(I)
                        DrawFonte($"{ .Name}{ .Value}", .Color, Pos.x + 8, Pos.y - 8 + (I * 11), 0, GameWindow, False, 1, 0, 0, 1.0F)
                    End With
                End If
            Next
        End If
        Return s > 0
    End Function

    ''' <summary>
    ''' Picks the description text, then stacks the panels for the item's type from pos downward,
    ''' each panel moving pos.y only when it actually drew.
    ''' </summary>
    Private Sub drawItemStats(itemId As UShort, pos As Vector2, Optional itemValue As Integer = 0, Optional Slot As Byte = Nothing, Optional bonus As UShort() = Nothing, Optional Height As Integer = 0)
        Dim Desc As String
        Dim stats_s As Byte

        If Item(itemId).Type = ItemType.francotirador Then
            ' For francotirador items the text comes from Item(itemValue), which callers set to
            ' the item whose tooltip is open; outside 1 to 2000 nothing is drawn.
            If NotValid(itemValue, 2000) Then Exit Sub
            Desc = GetTranslatedText(Trim(Item(itemValue).Desc))
        Else
            Desc = GetTranslatedText(Trim(Item(itemId).Desc))
        End If

        ' Tags are replaced after translation, so the replacements apply to the translated text.
        Desc = ReplaceTags(Desc, Nothing)

        With Item(itemId)
            ' Panels start 96 pixels below the frame top, under the icon, name and class row.
            pos.y += 96

            Select Case .Type
                Case ItemType.Weapon To ItemType.Rings, ItemType.francotirador
                    ' Premium equipment skips every stat panel and shows only its description.
                    If .Rarity <> ItemRarity.Premium Then
                        ' Atributos del Arma
                        If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                            pos.y += 64
                        End If
                        If DrawSecondaryStats(itemId, pos) Then
                            pos.y += 50
                        End If
                        If DrawElementStats(itemId, pos) Then ' Quemar congelar etc
                            pos.y = pos.y + 40

                        End If
                    End If

                    ' DIBUJA LA FLAVOR TEXT
                    DrawDesc(Desc, pos, Height)

                Case ItemType.Potion
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If
                    ' DIBUJA LA FLAVOR TEXT
                    DrawDesc(Desc, pos, Height)

                Case ItemType.Runes
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If
                    DrawDesc(Desc, New Vector2(pos.x, pos.y), Height)

                Case ItemType.NoneType, ItemType.pets, ItemType.Cosmetic
                    ' Item 65 lists the entries of RandomItem(6) in the same row layout as
                    ' DrawRandomRewardsDesc, then continues below them.
                    If itemId = 65 Then
                        For I As Integer = 0 To 10
                            If RandomItem(6).item(I).num > 0 Then
                                stats_s += 1
                            End If
                        Next
                        If stats_s > 0 Then
                            RenderTexture(Tex_UI(148).graphic.texture, pos.x, pos.y, 0, 114, 195, 4, 195, 4, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            For I As Integer = 1 To stats_s
                                RenderTexture(Tex_UI(148).graphic.texture, pos.x, pos.y + 4 + ((I - 1) * 32), 0, 118, 195, 32, 195, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                ' Entry number 147 is shown as ServerOption.EventItem instead of
                                ' item 147.
                                If RandomItem(6).item(I - 1).num = 147 Then
                                    DrawItemIcon(ServerOption.EventItem, New Vector2(pos.x + 6, pos.y + 4 + ((I - 1) * 32)), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte(RandomItem(6).item(I - 1).value.ToString(), dfColor, pos.x + 9, pos.y + ((I - 1) * 32) + 21, 0, GameWindow, False, 1, 0, 0, 1.0F)
                                    DrawFonte(GetItemName(ServerOption.EventItem, 0), dfColor, pos.x + 38, pos.y + ((I - 1) * 32) + 10, 0, GameWindow, False, 3, 0, 0, 1.0F)
                                Else
                                    DrawItemIcon(RandomItem(6).item(I - 1).num, New Vector2(pos.x + 6, pos.y + 4 + ((I - 1) * 32)), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    DrawFonte($"{RandomItem(6).item(I - 1).value}", dfColor, pos.x + 9, pos.y + ((I - 1) * 32) + 21, 0, GameWindow, False, 1, 0, 0, 1.0F)
                                    DrawFonte(GetItemName(RandomItem(6).item(I - 1).num, 0), dfColor, pos.x + 38, pos.y + ((I - 1) * 32) + 10, 0, GameWindow, False, 3, 0, 0, 1.0F)
                                End If
                            Next
                            RenderTexture(Tex_UI(148).graphic.texture, pos.x, pos.y + 36 + ((stats_s - 1) * 32), 0, 149, 195, 6, 195, 6, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            pos.y += 41 + ((stats_s - 1) * 32)
                        End If
                    End If
                    ' Atributos del Arma
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If

                    ' DIBUJA LA FLAVOR TEXT
                    If itemId = 1030 Then
                        ' Item 1030 takes its text from the Pins entry of the shop slot passed as
                        ' itemValue, so it depends on InShop being set.
                        DrawDesc(GetTranslatedText(Pins(Shop(InShop).TradeItem(itemValue).ItemValue).Desc), New Vector2(pos.x, pos.y), Height)
                    Else
                        DrawDesc(Desc, New Vector2(pos.x, pos.y), Height)
                    End If

                Case ItemType.recipe
                    If InShop > 0 Then
                        ' In a shop, recipes and forge items draw the reward's whole description
                        ' at this position through DrawItemDescription, without a shop slot.
                        DrawItemDescription(Crafting(Shop(InShop).TradeItem(itemValue).ItemValue).Reward, pos.x, pos.y)
                    Else
                        If Item(itemId).Desc <> "Vacio." AndAlso Item(itemId).Desc <> "" Then
                            ' Outside a shop the text is drawn without a panel, 98 pixels lower
                            ' and wrapped at 165.
                            DrawFonte(Desc, dfColor, pos.x + 7, pos.y + 98, 0, GameWindow, False, 3, 12, 165, 1.0F)
                        End If
                    End If

                Case ItemType.Forge
                    If InShop > 0 Then
                        DrawItemDescription(Forge(Shop(InShop).TradeItem(itemValue).ItemValue).reward.num, pos.x, pos.y)
                    Else
                        If Item(itemId).Desc <> "Vacio." AndAlso Item(itemId).Desc <> "" Then
                            DrawFonte(Desc, dfColor, pos.x + 7, pos.y + 98, 0, GameWindow, False, 3, 12, 165, 1.0F)
                        End If
                    End If

                Case ItemType.Food
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If
                    DrawDesc(Desc, pos, Height)
                Case ItemType.Enchantment
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If
                    DrawDesc(Desc, pos, Height)
                Case ItemType.RandomBox
                    Dim tmpdesc As Integer
                    ' amount is the RandomItem index; tmpdesc receives the rewards panel height so
                    ' the description starts below it, or at pos.y when there are no rewards.
                    DrawRandomRewardsDesc(Item(itemId).amount, New Vector2(pos.x, pos.y), tmpdesc)
                    DrawDesc(Desc, New Vector2(pos.x, pos.y + tmpdesc), Height)
                Case ItemType.Scripted
                    Dim tmpdesc As Integer
                    ' Script 5 items show the item stored in amount with a count of 1 above the
                    ' description.
                    If Item(itemId).scriptnum = 5 Then
                        DrawScriptItem(Item(itemId).amount, 1, New Vector2(pos.x, pos.y), tmpdesc)
                    End If
                    DrawDesc(Desc, New Vector2(pos.x, pos.y + tmpdesc), Height)

                Case ItemType.Spells, ItemType.Artifact
                    ' Spells and artifacts hand the whole area to DrawSpellDesc with the spell in
                    ' Data1, with no description panel.
                    DrawSpellDesc(Item(itemId).Data1, pos.x, pos.y, 0, True)

                Case Else ' usable items
                    If DrawPrimaryStats(itemId, pos.x, pos.y, bonus, Height) Then
                        pos.y += 64
                    End If
                    DrawDesc(Desc, pos, Height)
            End Select
        End With
    End Sub
#Region "Equipment Consume"
    ''' <summary>
    ''' Client-side checks run before SendUseItem; each refusal returns False, mostly with a red log
    ''' message, and the GoTo CantUse paths show text 421. Scripted types 1 and 5 and enchantments
    ''' start a local action and also return False, so no use request is sent.
    ''' </summary>
    Function CanUseItem(itemId As UShort, Optional inventoryIndex As Byte = 0)
        Dim spellnum As UShort
        Dim shieldslot As UShort
        Dim n As Integer

        Try
            'Check cooldown
            If Not MyPlayer.cooldown.inventory.consumable Then Return False


            If Item(itemId).Type = ItemType.NoneType Then Return False

            ' Items are usable freely only on NoPVP maps; pk maps allow equipment only, and any
            ' other map refuses everything.
            If Not Moral(Map.Moral).Bool(MapFlags.NoPVP) Then
                If Moral(Map.Moral).Bool(MapFlags.pk) Then
                    If Not IsEquipmentItem(itemId) Then
                        CheckLogMsg(GetText(1, Nothing), getColor.Red)
                        Return False
                    End If
                Else
                    CheckLogMsg(GetText(1, Nothing), getColor.Red)
                    Return False
                End If
            End If

            ' Shops, the cash shop, the forge, an open vendor store and the bank all block item
            ' use.
            If InShop > 0 Or InCashShop Or InForge > 0 Or PlayerStore.Vendor > 0 Or InBank Then
                CheckLogMsg(GetText(685, Nothing), getColor.Red)
                Return False
            End If
            If Item(itemId).AccessReq > GetPlayerAccess(MyIndex) Then GoTo CantUse

            For n = 1 To 6
                ' A ClassReq above 0 for the player's class blocks use, so 0 marks a class that
                ' may use the item, matching how DrawRandomRewardsDesc picks a reward's class.
                If Item(itemId).ClassReq(n) > 0 And Player(MyIndex).GetClass = n Then
                    CheckLogMsg(GetText(46, {GetItemName(itemId, 0)}), getColor.Red)
                    Return False
                End If
            Next

            ' Tools check the level of the profession tied to the tool; other items check mastery
            ' level for Maestria rarity and character level otherwise.
            If IsTool(Item(itemId).Tool) = True Then
                If Item(itemId).LevelReq > PlayerProfession(GetProfessionByTool(Item(itemId).Tool)).level Then
                    CheckLogMsg(GetText(107, {Item(itemId).LevelReq}), getColor.Red)
                    Return False
                End If
            Else
                If Item(itemId).LevelReq > IIf(Item(itemId).Rarity = ItemRarity.Maestria, Player(MyIndex).masteryLevel, Player(MyIndex).GetLevel) Then
                    CheckLogMsg(GetText(107, {Item(itemId).LevelReq}), getColor.Red)
                    Return False
                End If
            End If

            If Item(itemId).Int(ItemInt.Sex) > 0 Then
                ' Sex is stored as the code plus one, so it is compared minus one.
                If Not Player(MyIndex).GetSex = Item(itemId).Int(ItemInt.Sex) - 1 Then GoTo CantUse
            End If

            With Item(itemId)
                If .Int(ItemInt.honor) > 0 Then
                    If .Int(ItemInt.honor) > Player(MyIndex).GetHonor Then GoTo CantUse
                End If
                If .Type >= ItemType.Armor And .Type <= ItemType.Rings Then
                    ' Equipping armour to rings during tutorial step 2 ends that tutorial; the use
                    ' still goes ahead.
                    If tutorialIndex = 2 Then
                        ClearTutorial()
                    End If
                ElseIf .Type = ItemType.Weapon Then
                    ' A weapon cannot be equipped while a spell is being cast.
                    If SpellBuffer > 0 And SpellCasting Then
                        CheckLogMsg(GetText(649, Nothing), getColor.Red)
                        Return False
                    End If
                ElseIf .Type = ItemType.Mount Then
                    If Player(MyIndex).Temp.Mount > 0 Then
                        CheckLogMsg(GetText(722, Nothing), getColor.Red)
                        Return False
                    End If
                    ' shieldslot holds the mount item in the cash-equipment slot, and the new
                    ' mount must share its amount.
                    shieldslot = GetPlayerCashEquipment(MyIndex, CashEquipment.Mount)
                    If shieldslot > 0 Then
                        If Not Item(shieldslot).amount = .amount Then
                            CheckLogMsg(GetText(723, Nothing), getColor.Red)
                            Return False
                        End If
                    End If
                ElseIf .Type = ItemType.recipe Then
                    If PlayerCraft(.recipe).active Then
                        CheckLogMsg(GetText(63, Nothing), getColor.Red)
                        Return False
                    End If
                ElseIf .Type = ItemType.Potion Then
                    ' Catch cards need a target of type 2 that is an NPC of the card's number,
                    ' with HP above 0 and no more than Percentage(HPSetTo, 40); otherwise a
                    ' tutorial may appear and nothing is sent.
                    If .Int(ItemInt.NpcCard) > 0 Then ' Promocion
                        If MyTarget = 0 Or Not MyTargetType = 2 Then
                            If Not DisableMonsterCatchTutorial Then CreateTutorial(28)
                            Return False
                        End If
                        If MapNpc(MyTarget).Num <> .Int(ItemInt.NpcCard) Then
                            CheckLogMsg(GetText(16, Nothing), getColor.Red)
                            Return False
                        End If
                        If MapNpc(MyTarget).Vital(1) = 0 Or MapNpc(MyTarget).Vital(1) > Percentage(MapNpc(MyTarget).HPSetTo, 40) Then
                            If Not DisableMonsterCatchTutorial Then CreateTutorial(28)
                            Return False
                        End If
                    Else
                        ' Except for item 17, characters below level 3 cannot use a potion that
                        ' restores HP or MP already at maximum.
                        If Not itemId = 17 Then
                            For n = 0 To 1
                                If .VitalMode(n) > 0 And GetPlayerVital(MyIndex, n + 1) = GetPlayerMaxVital(MyIndex, n + 1) Then
                                    If Player(MyIndex).GetLevel < 3 Then
                                        CheckLogMsg(GetText(419, {GetEnumName(n + 1, GetType(Vitals))}), getColor.Red)
                                        Return False
                                    End If
                                End If
                            Next
                        End If
                    End If

                ElseIf .Type = ItemType.Scripted Then
                    Select Case .scriptnum

                        Case 1
                            ' Script 1 marks the slot for an investigation, and script 5 opens the
                            ' friend selection prompt once, passing the slot; neither sends a use.
                            InvestigationInvSlot = inventoryIndex
                            questInvestigation = True
                            Return False
                        Case 5
                            If Not GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).Visible Then
                                interfaceFriendSelectionPromptInstance = New FriendSelectionPrompt(inventoryIndex)
                                interfaceFriendSelectionPromptInstance.OpenPrompt(AddressOf Send_FriendSelectionFromPrompt)
                            End If
                            Return False
                    End Select

                ElseIf .Type = ItemType.Enchantment Then
                    ' The slot is remembered in enhanceSlot rather than used.
                    enhanceSlot = inventoryIndex
                    Return False
                ElseIf .Type = ItemType.pets Then
                    If CheckRestriction() Then Return False
                ElseIf .Type = ItemType.Spells Then
                    spellnum = .Data1
                    ' A spell book needs the spell's class, or class 0, must not be a spell the
                    ' player already knows, and needs a free slot for the spell's Cases.
                    If Not Player(MyIndex).GetClass = Spell(spellnum).ClassReq And Spell(spellnum).ClassReq <> 0 Then GoTo CantUse
                    If playerHasSpell(spellnum) Then
                        CheckLogMsg(GetText(732, {GetSpellName(itemId)}), getColor.Red)
                        Return False
                    End If
                    If FindOpenSpellSlot(Spell(spellnum).Cases) = 0 Then GoTo CantUse
                ElseIf .Type = ItemType.key Then
                    If Not MyPlayer.canAddKey(itemId, True) Then
                        CreateLogMsg(GetText(735, {GetItemName(itemId, 0)}), getColor.Red)
                        Return False
                    End If
                ElseIf .Type = ItemType.Artifact Then
                    If Player(MyIndex).MagicShield.status Then Return False
                    ' Artifacts are blocked while a magic shield is active or until the cooldown
                    ' tick has passed.
                    If MyPlayer.cooldown.inventory.artifactTime > GetTickCount() Then
                        CheckLogMsg(GetText(17, Nothing), getColor.Red)
                        Return False
                    End If
                End If
            End With
        Catch ex As Exception
            ' An error in the checks is logged, and execution continues to Return True.
            GetExceptionInfo(ex, "", False)
        End Try

        Return True

CantUse:
        CheckLogMsg(GetText(421, {GetItemName(itemId, 0)}), getColor.Red)
        Return False
    End Function

    ''' <summary>
    ''' Routes a double click on a slot: sell in a shop, deposit in the bank, offer in a trade, list
    ''' in the player's own store before it opens, and otherwise use the item through CanUseItem.
    ''' </summary>
    Public Sub Inventory_DoubleClick()
        Dim invNum As Byte
        Dim itemNum As UShort
        Dim i As UShort

        Try
            If InCashShop Then Exit Sub
            If Not Player(MyIndex).IsAlive() Then Exit Sub
            If CurrencyMenu Then Exit Sub
            If Megaphone.Type Then Exit Sub
            ' The mouse press before the double click started a drag, so it is cancelled here.
            DragInvSlotNum = 0

            invNum = IsInvItem(GlobalX, GlobalY)

            If invNum > 0 Then

                itemNum = GetInvItemNum(invNum)

                ' Is this a SHOP
                If InShop Then
                    Input_SellItem(invNum, False)
                    Exit Sub
                End If

                ' is this bank
                If InBank Then
                    TryDepositItem(False)
                    Exit Sub
                End If

                If InTrade Then
                    If MyTradeStatus Then Exit Sub

                    ' lets make sure they aren't trying to trade more then they have
                    For i = 1 To MaxTrade
                        If TradeYourOffer(i).num = invNum Then
                            If Item(GetInvItemNum(TradeYourOffer(i).num)).Stackable Then
                                If TradeYourOffer(i).value = GetInvItemValue(TradeYourOffer(i).num) Then Exit Sub
                            Else
                                Exit Sub
                            End If
                        End If
                    Next

                    Select Case Item(itemNum).Stackable
                        Case True
                            ' Ask for a value
                            If inString() Then Exit Sub
                            ' Stacks above one open the currency dialogue with CurrencyMenu 7 to
                            ' ask for an amount; a single stackable item trades 1, and
                            ' non-stackables trade with an amount of 0.
                            If GetInvItemValue(invNum) > 1 Then
                                If inString() Then Exit Sub
                                CurrencyMenu = 7
                                tmpCurrencyItem = invNum
                                sDialogue = Nothing
                                Call GUIAction(UIEnum.CURRENCY, False, False)
                            Else
                                TradeItem(invNum, 1, False)
                            End If
                        Case False
                            TradeItem(invNum, 0, False)
                    End Select

                    Exit Sub
                End If

                ' While the player's own store is not yet open, a double click lists the item, but
                ' only on maps that allow stores.
                If PlayerStore.Vendor = MyIndex And Not PlayerStore.Status Then
                    If Map.PlayerStore Then
                        Input_SellItem(invNum, True)
                    Else
                        CheckLogMsg(GetText(685, Nothing), getColor.Red)
                    End If
                    Exit Sub
                End If

                If CanUseItem(itemNum, invNum) Then
                    SendUseItem(invNum)
                    ' Clearing the consumable flag makes CanUseItem refuse further uses until it
                    ' is set True again.
                    MyPlayer.cooldown.inventory.consumable = False
                End If

            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles mouse input on the inventory window: a press selects, drags, drops or opens a link,
    ''' and a release runs the window buttons and finishes a drag as a swap or an enchantment.
    ''' </summary>
    Public Sub Input_Inventory(myButton As Byte, Handle As Byte)
        Dim InvNum As Integer
        Dim canClick As Boolean
        Dim i As Integer

        If InCashShop Then Exit Sub

        With GUIWindow(UIEnum.INVENTORY)
            Select Case Handle
                Case InputTypes.MouseDown
                    ' When this call returns True the press belongs to the window itself, so slot
                    ' handling is skipped.
                    If HandleMouseDownByWindow(UIEnum.INVENTORY, 50, 0) Then
                        Exit Sub
                    End If

                    ' Has clicked on an inventory item?
                    InvNum = IsInvItem(GlobalX, GlobalY)
                    Select Case myButton
                        Case MOUSE.Middle
                            ' A middle click on item 1405 sets PromotionURL and opens the URL
                            ' window.
                            If GetPlayerInvItem(InvNum).num = 1405 Then
                                PromotionURL = "https://studio.example/games/promo"
                                GUIAction(UIEnum.URL, False, False)
                                Exit Sub
                            End If
                        Case MOUSE.Left
                            If Handle = InputTypes.MouseDown Then
                                If InvNum > 0 Then
                                    If InTrade Then Exit Sub
                                    ' Is this a shop?
                                    If InShop > 0 Or InBank Then
                                        If InShop > 0 Then
                                            If Shop(InShop).BuyRate = 0 Then Exit Sub
                                        End If

                                        SelectedInvSlot = InvNum
                                        SelectedInvType = False
                                        Exit Sub
                                    End If

                                    ' Your Own
                                    If PlayerStore.Vendor = MyIndex And Not PlayerStore.Status Then
                                        SelectedInvSlot = InvNum
                                        SelectedInvType = False
                                        Exit Sub
                                    End If

                                    If CurrencyMenu Then Exit Sub
                                    ' Start drag and drop
                                    DragInvSlotNum = InvNum

                                    ' Define Megaphone
                                    If Megaphone.Type Then
                                        ' With a megaphone pending, the pressed slot also becomes
                                        ' the megaphone's item.
                                        Megaphone.invItem = InvNum
                                    End If
                                End If

                            Else
                                Inventory_DoubleClick()
                            End If

                        Case MOUSE.Right
                            ' Right-click drops are blocked at level 1, and enhanceSlot is cleared
                            ' before the drop is tried.
                            If Player(MyIndex).GetLevel > 1 Then
                                enhanceSlot = 0
                                DropInventoryItem(InvNum)
                            End If

                    End Select

                Case InputTypes.MouseUp

                    If Input_CloseButton(UIEnum.INVENTORY, True) Then Exit Sub

                    If myButton = MOUSE.Left Then

                        ' Buttons 1 to 50 are tested until one reports canClick; the returned
                        ' value picks the action, with 46, 47, 48 and 76 opening the world map,
                        ' bestiary, craft and achievements windows.
                        For i = 1 To 50
                            Select Case HandleMouseUpByWindow(UIEnum.INVENTORY, i, canClick)

                                Case 46
                                    ' The world map opens if it is already visible or if the
                                    ' current map belongs to a world.
                                    If GUIWindow(UIEnum.WORLDMAP).Visible Or MapAnimation(Player(MyIndex).GetMap()).World > 0 Then
                                        OpenWorldmap(World(MapAnimation(Player(MyIndex).GetMap()).World).Sprite)
                                    End If
                                Case 47
                                    GUIAction(UIEnum.BESTIARY, False, False)
                                Case 48
                                    GUIAction(UIEnum.CRAFT, False, False)
                                Case 76
                                    GUIAction(UIEnum.ACHIEVEMENTS, False, False)
                                Case .button(5)
                                    If Not InBank AndAlso InShop = 0 Then
                                        If Not inString() And PlayerCalaveras(0) > 0 Then
                                            If InTrade And MyTradeStatus Then Exit Sub
                                            ' Button 5 opens the currency dialogue for
                                            ' PlayerCalaveras(0), set to trade mode during a trade
                                            ' and drop mode otherwise, with tmpCurrencyItem naming
                                            ' which total.
                                            CurrencyMenu = IIf(InTrade, _CurrencyType.TradeSkulls, _CurrencyType.DropCalaveras)
                                            tmpCurrencyItem = 0
                                            sDialogue = Nothing
                                            GUIAction(UIEnum.CURRENCY, False, False)
                                        End If
                                    End If

                                Case .button(6)
                                    If Not InBank AndAlso InShop = 0 Then
                                        If Not inString() AndAlso PlayerCalaveras(1) > 0 Then
                                            If InTrade And MyTradeStatus Then Exit Sub
                                            CurrencyMenu = IIf(InTrade, _CurrencyType.TradeSkulls, _CurrencyType.DropCalaveras)
                                            ' Same as button 5 but for PlayerCalaveras(1).
                                            tmpCurrencyItem = 1
                                            sDialogue = Nothing
                                            GUIAction(UIEnum.CURRENCY, False, False)
                                        End If
                                    End If

                                Case .button(7)
                                    GUIAction(UIEnum.PINS, False, False)

                                Case .button(8)
                                    GUIAction(UIEnum.PROFESSION, False, False)

                            End Select
                            If canClick = True Then Exit For
                        Next i

                        ' Change inventory slots around
                        If Not InTrade And Not InBank And InShop = 0 Then
                            If DragInvSlotNum > 0 Then
                                InvNum = IsInvItem(GlobalX, GlobalY, True)
                                If InvNum = 0 Or InvNum = DragInvSlotNum Then
                                    DragInvSlotNum = 0
                                    Exit Sub
                                End If
                                mouseClicked = False

                                ' Dragging an enchantment onto an item with rune slots opens the
                                ' enchantment amount dialogue with the source in
                                ' tmpCurrencyEnhancement instead of swapping.
                                If Item(PlayerInv(DragInvSlotNum).id).Type = ItemType.Enchantment Then
                                    If Not inString() And Item(PlayerInv(InvNum).id).Int(ItemInt.RuneSlots) > 0 Then
                                        tmpCurrencyEnhancement = DragInvSlotNum
                                        UI_Currency.Open(_CurrencyType.Enchantment, InvNum, False)
                                        Exit Sub
                                    End If

                                End If
                                ' Otherwise the server is asked to swap the two slots with kind 5.
                                SendSwapSlots(5, DragInvSlotNum, InvNum)
                            End If
                        End If

                    End If
                    ' On the normal path every left or other release clears the drag, so the
                    ' dragged slot's icon reappears in the grid.
                    DragInvSlotNum = 0

            End Select
        End With
    End Sub

End Module

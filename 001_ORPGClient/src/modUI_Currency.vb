' Draws and drives a quantity dialog shared by fourteen actions (drop, sell, deposit, withdraw,
' buy, skull drop, trade, stat training, store listing, store price, enhancement, store purchase,
' crafting), chosen by the global CurrencyMenu. DrawUI_Currency renders the title, prompt, icon
' and amount for the current mode. Input_Currency turns button clicks into accept, cancel or a
' one-step change of the textCurrency string. AcceptCurrency parses that string and dispatches the
' mode's request. All three read the same globals (textCurrency, tmpCurrencyItem, tmpCurrencyCash,
' tmpCurrencyStat, tmpCurrencyEnhancement, PlayerStoreCount), which must be set before the window
' opens.
Imports SFML.Graphics
Imports SFML.Window
Imports ORPGClient.modEnumerations

Module modUI_Currency

    ''' <summary>
    ''' Renders the dialog at X,Y with Size as the background extent; nothing is drawn while the
    ''' CURRENCY window is hidden.
    ''' </summary>
    Public Sub DrawUI_Currency(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        If Not modTypes.GUIWindow(UIEnum.CURRENCY).Visible Then Return

        Dim tmpNumber As Integer
        Dim isDropping As Boolean = False
        modGraphics.RenderTexture(Tex_UI(GUIWindow(UIEnum.CURRENCY).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)

        Dim showText As String
        Dim Name As String
        Dim Icon As UShort
        Dim IconReplacement As UShort

        ' A non-numeric or empty entry leaves tmpNumber at 0, so every total computed from it
        ' shows 0 rather than failing.
        If IsNumeric(textCurrency) Then
            tmpNumber = CInt(textCurrency)
        End If

        Select Case CurrencyMenu
            Case 1 ' drop item
                Icon = GetInvItemNum(tmpCurrencyItem)
                showText = GetText(214)
            Case 2 ' sell item
                Icon = GetInvItemNum(tmpCurrencyItem)
                Dim tmpValue As Integer
                ' Shops whose PriceItem is 150 price by specialPrice, e.g. specialPrice 10 with 4
                ' stackable units shows 40. Otherwise a BuyRate of 100 uses GetSalePrice per unit,
                ' and any other rate halves the whole total, e.g. sale price 30 × 3 units = 90,
                ' shown as 45.
                If Shop(InShop).PriceItem = 150 Then
                    If Item(Icon).Stackable Then
                        tmpValue = Item(Icon).specialPrice * tmpNumber
                    Else
                        tmpValue = Item(Icon).specialPrice
                    End If
                Else
                    If Shop(InShop).BuyRate = 100 Then
                        If Item(Icon).Stackable Then
                            tmpValue = Item(Icon).GetSalePrice() * tmpNumber
                        Else
                            tmpValue = Item(Icon).GetSalePrice()
                        End If
                    Else
                        tmpValue = CInt((Item(Icon).GetSalePrice() * tmpNumber) / 2)
                    End If
                End If
                showText = GetText(216, tmpValue)
            Case 3 ' deposit
                ' Cash deposits take the item number from the cash inventory entry's X field;
                ' normal deposits use the regular inventory slot.
                Icon = IIf(tmpCurrencyCash, GetCashInvItem(tmpCurrencyItem).X, GetInvItemNum(tmpCurrencyItem))
                showText = GetText(217)
            Case 4 ' withdraw
                Icon = GetPlayerBankItem(tmpCurrencyItem).ID
                showText = GetText(218)
            Case 5 ' buy
                Icon = tmpCurrencyItem
                showText = GetText(215, Shop(InShop).TradeItem(SelectedShopSlot).CostValue * tmpNumber, GetItemName(Shop(InShop).TradeItem(SelectedShopSlot).CostItem))
            Case 6 ' drop skulls
                ' A tmpCurrencyItem of 0 selects item 1, and any other value selects item 150;
                ' AcceptCurrency makes the same split between MySkulls.Normal and MySkulls.Bronze.
                Icon = IIf(tmpCurrencyItem = 0, 1, 150)
                showText = GetText(219, GetItemName(Icon))
            Case 7 ' trade item
                Icon = GetInvItemNum(tmpCurrencyItem)
                showText = GetText(438)
            Case 8 ' trade skulls
                Icon = IIf(tmpCurrencyItem = 0, 1, 150)
                showText = GetText(545, GetItemName(Icon))
            Case 9 'train stat
                ' For stat training, Icon is a column index into the stat sprite sheet rather than
                ' an item number; it is multiplied by the 17-pixel column width when drawn below.
                Select Case GetStatType(tmpCurrencyStat)
                    Case Stats.strength
                        Icon = 0
                    Case Stats.endurance
                        Icon = 1
                    Case Stats.spirit
                        Icon = 3
                    Case Stats.agility
                        Icon = 2
                    Case Else
                        Icon = 4
                End Select

                ' Only this mode fills Name, with the enum name capitalised; every other mode
                ' falls back to the item name of Icon.
                Name = GetEnumName(GetStatType(tmpCurrencyStat), GetType(modEnumerations.Stats))
                Name = Name(0).ToString.ToUpper() & Name.Substring(1)
                showText = GetText(546, GetStatName(GetStatType(tmpCurrencyStat)))
            Case 10 ' store
                Icon = GetInvItemNum(tmpCurrencyItem)

                showText = GetText(695)
            Case 11 ' items
                Icon = 1
                showText = GetText(691)
            Case 12
                ' Enhancement shows two icons: the enhancement item from tmpCurrencyEnhancement
                ' and the target item from tmpCurrencyItem. The amount text is hidden because no
                ' quantity applies.
                Icon = PlayerInv(tmpCurrencyEnhancement).id
                IconReplacement = PlayerInv(tmpCurrencyItem).id
                showText = GetText(715, GetItemName(IconReplacement))
                isDropping = True
            Case 13 'player store
                Icon = PlayerStore.List(tmpCurrencyItem).item.id
                ' Store purchases show unit price × quantity, labelled with the name of item 1 as
                ' the currency.
                showText = GetText(215, PlayerStore.List(tmpCurrencyItem).price * tmpNumber, GetItemName(1))
            Case 14 ' crafting
                Icon = Crafting(tmpCurrencyItem).Reward
                showText = GetText(721, Crafting(tmpCurrencyItem).RewardVal * tmpNumber, GetItemName(Icon))
        End Select

        ' Name is still empty here for every mode except 9, so the title comes from Icon's item
        ' name.
        If String.IsNullOrEmpty(Name) Then Name = GetItemName(Icon)

        modGraphics.DrawFonte(Name, dfColor, (modGameLogic.AlignCenter(Name, X + 130, 3)), Y + 8, 0, GameWindow, False, 5)

        If Not String.IsNullOrEmpty(showText) Then
            modGraphics.DrawFonte(showText, ColorRGBA(90, 20, 77, 255), (modGameLogic.AlignCenter(showText, X + 136, 3)), Y + 68, 0, GameWindow, False, 3)
        End If

        If CurrencyMenu = 9 Then
            ' Source X is 17 × Icon, e.g. agility → 2 → pixel 34 of the sheet.
            modGraphics.RenderTexture(Tex_Misc(24), X + 91, Y + 39, (17 * Icon), 0, 17, 17, 17, 17, dfColor, GameWindow)
        ElseIf (CurrencyMenu = 10 Or CurrencyMenu = 2) And Not Item(Icon).Stackable Then 'store or sell (no stack)
            modGraphics.RenderTexture(Tex_White, X + 91, Y + 39, 0, 0, 100, 19, 100, 19, ColorRGBA(248, 218, 156, 255), GameWindow)
            modGraphics.DrawItemIcon(Icon, New Vector2(X + (Size.x / 2) - 16, Y + 32), dfColor)
            isDropping = True
        ElseIf CurrencyMenu = 12 Then 'enhancement
            modGraphics.RenderTexture(Tex_White, X + 92, Y + 32, 0, 0, 100, 32, 100, 32, ColorRGBA(248, 218, 156, 255), GameWindow)
            modGraphics.RenderTexture(Tex_UI(30).graphic.texture, X + 114, Y + 32, 0, 0, 100, 32, 100, 32, dfColor, GameWindow)
            modGraphics.DrawItemIcon(Icon, New Vector2(X + 90, Y + 32), dfColor)
            modGraphics.DrawItemIcon(IconReplacement, New Vector2(X + 139, Y + 32), dfColor)
        Else
            modGraphics.DrawItemIcon(Icon, New Vector2(X + 82, Y + 32), dfColor)
        End If

        ' isDropping is the single switch that hides the typed amount; modes 12 and the
        ' non-stackable branch above set it.
        If isDropping <> True Then
            Call modGraphics.DrawFonte(String.Format("{0}{1}", textCurrency, menuShowLine), dfColor, X + 132, Y + 40, 0, GameWindow)
        End If
    End Sub

    ''' <summary>
    ''' Only left-button MouseUp is handled; Handle selects the input event type and myButton the
    ''' mouse button.
    ''' </summary>
    Public Sub Input_Currency(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim Result As Boolean, i As Integer, MouseBtn As Byte = myButton

        Select Case Handle

            Case InputTypes.MouseUp
                If (MouseBtn = MOUSE.Left) Then
                    ' Probes up to 50 control indices through HandleMouseUpByWindow and compares
                    ' each returned value with the window's four button ids. The loop stops once
                    ' Result comes back true.
                    For i = 1 To 50
                        Select Case HandleMouseUpByWindow(UIEnum.CURRENCY, i, Result)
                            Case GUIWindow(UIEnum.CURRENCY).button(1) ' acept
                                AcceptCurrency()

                            Case GUIWindow(UIEnum.CURRENCY).button(2) 'cancel
                                UI_Currency.Close()

                                ' Cancelling between the listing step (mode 10) and the price step
                                ' drops the half-built entry at PlayerStoreCount. Only
                                ' PlayerStore.List is reset; PlayerStoreData is written only when
                                ' a price is accepted.
                                If PlayerStore.List(PlayerStoreCount).InvSlot > 0 Then
                                    PlayerStore.List(PlayerStoreCount).InvSlot = 0
                                    PlayerStore.List(PlayerStoreCount).price = 0
                                    PlayerStore.List(PlayerStoreCount).item = New clsItem.InventorySlot()
                                End If

                            Case GUIWindow(UIEnum.CURRENCY).button(3) 'incrementar
                                If Not IsNumeric(textCurrency) Then
                                    textCurrency = "0"
                                End If

                                ' Int truncates a decimal entry before conversion, e.g. "3.7"
                                ' becomes 3.
                                Dim tmpNumber As Integer = CInt(Int(textCurrency))

                                ' Each mode raises the amount by one only while it is below that
                                ' mode's ceiling, so clicks at the limit change nothing. Deposits,
                                ' drops, sells and trades cap at the held quantity; bank
                                ' withdrawals cap at the banked quantity; shop buys cap at 2000.
                                Select Case CurrencyMenu
                                    Case 3 'deposito
                                        If tmpCurrencyCash Then
                                            If tmpNumber < PlayerCashInv(tmpCurrencyItem).value Then tmpNumber += 1
                                        Else
                                            If tmpNumber < PlayerInv(tmpCurrencyItem).value Then tmpNumber += 1
                                        End If
                                    Case 1, 2 'Drop,sell
                                        If tmpNumber < PlayerInv(tmpCurrencyItem).value Then tmpNumber += 1
                                    Case 4 'retirar
                                        If tmpNumber < PlayerBank.Item(tmpCurrencyItem).value Then tmpNumber += 1
                                    Case 5 'comprar
                                        If tmpNumber < 2000 Then tmpNumber += 1
                                    Case 6, 8 'trade/drop skulls
                                        If CurrencyMenu = 8 Then
                                            If tmpNumber < PlayerCalaveras(tmpCurrencyItem) Then tmpNumber += 1
                                        Else
                                            ' Dropping skulls caps at 5000 even when more are
                                            ' held, e.g. 7000 held allows 5000 and 300 held allows
                                            ' 300. Trading skulls caps only at the held count.
                                            If PlayerCalaveras(tmpCurrencyItem) > 5000 Then
                                                If tmpNumber < 5000 Then tmpNumber += 1
                                            Else
                                                If tmpNumber < PlayerCalaveras(tmpCurrencyItem) Then tmpNumber += 1
                                            End If
                                        End If
                                    Case 7 'trade item
                                        If tmpNumber < PlayerInv(tmpCurrencyItem).value Then tmpNumber += 1
                                    Case 9 'treinar
                                        If tmpNumber < Player(MyIndex).GetStatPoints() Then tmpNumber += 1
                                    Case 10 'player store
                                        ' Store listing is limited by both the held quantity and
                                        ' GetMaxPlayerStoreStack, whichever is lower.
                                        If tmpNumber < PlayerInv(tmpCurrencyItem).value And tmpNumber < GetMaxPlayerStoreStack() Then tmpNumber += 1
                                    Case 11
                                        ' This mode caps at 1,000,000 or the held skull count of
                                        ' tmpCurrencyItem, whichever is lower.
                                        If PlayerCalaveras(tmpCurrencyItem) > 1000000 Then
                                            If tmpNumber < 1000000 Then tmpNumber += 1
                                        Else
                                            If tmpNumber < PlayerCalaveras(tmpCurrencyItem) Then tmpNumber += 1
                                        End If
                                    Case 13 'player store
                                        If tmpNumber < PlayerStore.List(tmpCurrencyItem).item.value Then tmpNumber += 1
                                    Case 14 'crafting
                                        Dim tmpCraftCount As Integer = PlayerCraft(tmpCurrencyItem).count

                                        ' Crafting caps at the smaller of the craftable count and
                                        ' 2000.
                                        If tmpNumber < IIf(tmpCraftCount > 2000, 2000, tmpCraftCount) Then tmpNumber += 1
                                End Select

                                textCurrency = tmpNumber.ToString()

                            Case GUIWindow(UIEnum.CURRENCY).button(4) 'decrementar
                                If Not IsNumeric(textCurrency) Then
                                    textCurrency = "0"
                                End If

                                Dim tmpNumber As Integer = CInt(Int(textCurrency))

                                ' The amount never goes below 0.
                                If tmpNumber > 0 Then tmpNumber -= 1

                                textCurrency = tmpNumber.ToString()
                        End Select
                        If Result Then Exit For
                    Next
                End If

        End Select
    End Sub

    Public Sub AcceptCurrency()
        Try
            ' An empty or non-numeric entry is treated as 0 before dispatch. A numeric string that
            ' a later conversion rejects, such as a decimal for Convert.ToInt64 or a negative for
            ' CUInt, throws and lands in the Catch, which skips the Close so the dialog stays
            ' open.
            If String.IsNullOrEmpty(textCurrency) Or Not IsNumeric(textCurrency) Then
                textCurrency = "0"
            End If

            If IsNumeric(textCurrency) Then

                Select Case CurrencyMenu
                    Case 1 ' drop item
                        SendDropItem(tmpCurrencyItem, Convert.ToInt64(textCurrency))
                    Case 2 ' sell item
                        Send_SellItem(tmpCurrencyItem, Convert.ToUInt32(textCurrency))
                    Case 3 ' deposit
                        Send_DepositItem(tmpCurrencyItem, CInt(Convert.ToInt64(textCurrency)), tmpCurrencyCash)
                    Case 4 ' withdraw
                        WithdrawItem(tmpCurrencyItem, CInt(Convert.ToInt64(textCurrency)))
                    Case 5 ' buy item
                        BuyItem(False, SelectedShopSlot, CInt(Convert.ToInt64(textCurrency)))
                    Case 6 'drop skulls
                        SendDropCalaveras(IIf(tmpCurrencyItem = 0, MySkulls.Normal, MySkulls.Bronze), CInt(Convert.ToInt64(textCurrency)))
                    Case 7 'trade item
                        Call TradeItem(tmpCurrencyItem, Convert.ToInt64(textCurrency), False)
                    Case 8 'trade skulls
                        Call TradeItem(tmpCurrencyItem, Convert.ToInt64(textCurrency), True)
                    Case 9 'treinar stats
                        ' Only stat values 1 to 6 are sent; anything else closes the dialog
                        ' without a request.
                        If (tmpCurrencyStat > 0 And tmpCurrencyStat < 7) Then Send_TrainStat(tmpCurrencyStat, CInt(Convert.ToInt64(textCurrency)), True)
                    Case 10 ' player store
                        ' If CanShareItem refuses, the mode falls through to the Close below with
                        ' nothing staged.
                        If CanShareItem(UIEnum.PLAYERSTORE, PlayerInv(tmpCurrencyItem).id, CUInt(textCurrency)) Then
                            Dim i As Integer

                            ' The first of store slots 0–4 whose PlayerStoreData item id is 0
                            ' receives the staged item, and its index is kept in PlayerStoreCount
                            ' for the price step. If no slot is free, nothing is staged and
                            ' PlayerStoreCount keeps its old value.
                            For i = 0 To 4
                                If PlayerStoreData(i).item.id = 0 Then
                                    With PlayerStore.List(i)
                                        .InvSlot = tmpCurrencyItem
                                        .item.Set(PlayerInv(tmpCurrencyItem).id, CUInt(textCurrency), PlayerInv(tmpCurrencyItem).enhancement.count, PlayerInv(tmpCurrencyItem).enhancement.upgrade)

                                        PlayerStoreCount = i
                                    End With

                                    Exit For
                                End If
                            Next

                            UI_Currency.Close()
                            ' The dialog reopens for the price entry. Exit Sub skips the Close at
                            ' the end, which would otherwise shut the window just reopened.
                            UI_Currency.Open(_CurrencyType.sellPrice, , False)
                            Exit Sub
                        End If
                    Case 11
                        ' The price step completes the entry staged by the listing step. It
                        ' commits a copy of the staged item and its price into PlayerStoreData at
                        ' the same index, then sends slot, inventory slot, quantity and price to
                        ' the server.
                        With PlayerStore.List(PlayerStoreCount)
                            .price = CUInt(textCurrency)

                            PlayerStoreData(PlayerStoreCount).InvSlot = .InvSlot
                            PlayerStoreData(PlayerStoreCount).item = .item.Copy()
                            PlayerStoreData(PlayerStoreCount).price = .price

                            Send_SetPlayerStoreItem(PlayerStoreCount, True, .InvSlot, .item.value, .price)
                        End With

                    Case 12 'enhancement
                        Send_Enhancement(tmpCurrencyEnhancement, tmpCurrencyItem)

                    Case 13 ' player store buy
                        Send_Button(UIEnum.PLAYERSTORE, GUIButton.BTN_BUY, tmpCurrencyItem, Nothing, textCurrency)

                    Case 14 'crafting
                        ' Crafting requires a positive count that canCraft accepts for the
                        ' selected recipe; otherwise message 64 is logged and no request is sent.
                        If Integer.Parse(textCurrency) > 0 And canCraft(CraftingSelectedIndex, Integer.Parse(textCurrency)) Then
                            Send_Crafting(CraftingSelectedIndex, Integer.Parse(textCurrency))
                        Else
                            CheckLogMsg(GetText(64), getColor.Red)
                        End If

                End Select

            Else
                CheckLogMsg(GetText(484), getColor.Red)
            End If

            ' Every completed mode except the store listing step closes the dialog here.
            UI_Currency.Close()

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

End Module

' Runs the client's cash shop window and its pop-up. The shop draws one page of entries at a time.
' GetCashShopEntry turns a page position into an item record, reading either the hot-item list or
' the slots of the shop picked by the category and sub-category buttons. Each draw stores the
' entry under the cursor in CashShopHoverSlot, which Input_CashShop then reads on mouse release to
' open the buy pop-up or to toggle the item on the preview. Input_CashShopPopUp acts on
' CashShopPopUpType and resolves the same slot back into a shop index and slot position to buy it.
Imports ORPGClient.modEnumerations
Imports ORPGClient.modTypes

Module modUI_CashShop
    Public Const MAX_CASHSHOP_NEWITEM As Byte = 23
    Public Const MAX_CASHSHOP_PAGE As Byte = 20
    Public Const MAX_HOT_PAGE As Byte = 3
    Public Const CashShopPerPage As Byte = 8
    Public Const MAX_CASHSHOP_CATEGORY As Byte = 25
    Public Const MaxCashShopTrades As Byte = 100
    Public Const MaxShopCategory As Byte = 6
    Public Const MaxShopSubCategory As Byte = 10
    Public Const CODE_LENGTH As Byte = 17
    Public Const MAX_CASHSHOP_HOTITEM As Byte = 8
    Public Const MaxTopItemsList As Byte = 5

    Public Const ShopUrl As String = "https://game.example/store.php"
    Public Const GameCardUrl As String = "https://game.example/product.php?pid="

    ''' <summary>
    ''' One sellable entry. When Value is above 1 it is drawn as the amount, Price is drawn under
    ''' the name, and Hot draws the name in yellow.
    ''' </summary>
    Public Structure TradeCashItemRec
        Dim Item As UShort
        Dim Value As Long
        Dim Price As Long
        Dim Hot As Boolean
    End Structure

    ''' <summary>
    ''' In the hot list, Category is read as an index into CashShop and SubCategory as a slot
    ''' position inside that shop, not as category numbers.
    ''' </summary>
    Public Structure HotItemRec
        Dim Category As Byte
        Dim SubCategory As Byte
    End Structure

    ''' <summary>
    ''' SubCategory maps a sub-category number to an index in CashShop, and MaxSub caps which
    ''' sub-category buttons are accepted.
    ''' </summary>
    Public Structure CategoryRec
        Dim Name As String
        Dim MaxSub As Byte
        Dim SubCategory() As Integer
    End Structure

    Public Structure CashShopRec
        Dim Name As String
        Dim Slot() As TradeCashItemRec
        Dim Icon As Integer
    End Structure

    Public Structure WorldBlessRec
        Dim active As Boolean
        Dim type As Byte
        Dim classes As Byte
        Dim owner As String
        Dim time As UShort
        Dim sprite As UShort
        Dim hair As UShort
        Dim paperdoll() As Paperdoll
        Dim hairtint As SFML.Graphics.Color
        Dim value As Double
    End Structure

    ''' <summary>
    ''' Indices 0 to MAX_CASHSHOP_NEWITEM, so hot-list position p (from 1) reads HotItem(p - 1).
    ''' </summary>
    Public HotItem(MAX_CASHSHOP_NEWITEM) As HotItemRec
    Public Category(MaxShopCategory) As CategoryRec
    Public CashShop(MAX_CASHSHOP_CATEGORY) As CashShopRec
    Public CashCategory As Byte
    Public CashSubCategory As Byte
    ''' <summary>
    ''' Pages count from 1, because page p starts at entry (p - 1) * CashShopPerPage + 1.
    ''' </summary>
    Public CashShopPage As Byte = 1
    Public CashShopPopUpCode As String
    Public CanPutCouponCode As Boolean
    Public CashShopPopUpType As Byte

    Public CashShopPopUpAlready As Boolean
    Public CashShopPopUpSlot As Byte
    Public CashShopPopUpCard As Byte
    Public WorldBless As WorldBlessRec
    Public CashShopPlayerDir As Byte
    ''' <summary>
    ''' The entry (GetCashShopEntry slot) under the cursor at the last draw, 0 for none.
    ''' </summary>
    Public CashShopHoverSlot As Integer

    Public Enum CouponAlert As Integer
        Completed = 1
        Wrong
        Already
        Wait
        Invalid
        Busy
        Full
        NotEnough
        SteamFailed
        SteamCompleted
        SteamQueuFull
        SteamNotInitialized
        PromotionAlready
        ExpirationDate
    End Enum

    Public TopItems(8) As UShort

    ''' <summary>
    ''' True only for a non-stackable item that maps to an equipment slot and is already in the
    ''' player's cash equipment (slots 1 to 12) or cash inventory (slots 1 to 400).
    ''' </summary>
    Public Function Get_AlreadyBought(ByVal itemId As UShort) As Boolean
        ' In a Boolean function, Return Nothing gives False.
        If NotValid(itemId, MAX_ITEMS) Then Return Nothing
        If Item(itemId).Stackable Then Return Nothing
        For i = 1 To 12
            If GetPlayerCashEquipment(MyIndex, i) = itemId Then
                If GetEquipmentByNum(itemId) > 0 Then Return True
            End If
        Next
        For i = 1 To 400
            If PlayerCashInv(i).Num = itemId Then
                If GetEquipmentByNum(itemId) > 0 Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Toggles wearItem in PlayerWear at the equipment slot that GetEquipmentByNum gives for it, so
    ''' trying the same item twice takes it off again.
    ''' </summary>
    Public Sub WearCashShopPaperdoll(wearItem As UShort)
        Dim itemnum As UShort
        itemnum = CUShort(GetEquipmentByNum(wearItem))
        If wearItem > 0 Then
            ' Nothing changes unless CompareSex accepts the item's Int(4) value for the player.
            If CompareSex(MyIndex, CByte(Item(wearItem).Int(4)), True) Then
                For i = 1 To 6
                    If Item(wearItem).ClassReq(i) > 0 Then
                        If Player(MyIndex).GetClass = i Then Exit Sub
                    End If
                Next
                ' Paperdoll items are not previewed while the equipped weapon's tool is a pole or
                ' a torch.
                If Item(wearItem).Type = ItemType.Paperdoll Then
                    If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = ToolType.Pole Then Exit Sub
                    If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = ToolType.Torch Then Exit Sub
                End If
                If PlayerWear(itemnum) = wearItem Then
                    PlayerWear(itemnum) = 0
                Else
                    PlayerWear(itemnum) = wearItem
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the shop window: the CashShopPerPage entries of CashShopPage in two columns, each with
    ''' its amount, name and price, the page number, and the player facing CashShopPlayerDir in the
    ''' clothes picked with WearCashShopPaperdoll. The entry under the cursor becomes
    ''' SelectedCashItem, whose description DrawDescription shows. The offsets are this client's
    ''' own layout.
    ''' </summary>
    Public Sub DrawUI_CashShop(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Try
            RenderTexture(Tex_UI(GUIWindow(UIEnum.CASHSHOP).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y)
            DrawUITitle(UIEnum.CASHSHOP, New Vector2(X, Y))

            SelectedCashItem = 0
            CashShopHoverSlot = 0
            For i As Integer = 1 To CashShopPerPage
                ' Absolute entry number, e.g. page 2, i = 3 gives (2 - 1) * 8 + 3 = 11, the number
                ' CashShopHoverSlot stores.
                Dim entry As TradeCashItemRec = GetCashShopEntry((CashShopPage - 1) * CashShopPerPage + i)
                ' An entry that fails this check leaves its cell empty, and the later cells keep
                ' their positions.
                If NotValid(entry.Item, 2000) Then Continue For

                ' Entry 3 of a page sits in column 0, row 1: (X + 20, Y + 108).
                Dim pos As New Vector2(X + 20 + 160 * ((i - 1) Mod 2), Y + 60 + 48 * ((i - 1) \ 2))
                RenderTexture(Tex_UI(18).graphic.texture, pos.x, pos.y, 0, 0, 32, 32, 32, 32)
                DrawItemIcon(entry.Item, pos)
                If entry.Value > 1 Then DrawFonte(ConvertCurrency(entry.Value), dfColor, pos.x + 1, pos.y + 21)
                DrawFonte(GetItemName(entry.Item), IIf(entry.Hot, getColor.Yellow, dfColor), pos.x + 38, pos.y + 2)
                DrawFonte(ConvertCurrency(entry.Price), dfColor, pos.x + 38, pos.y + 18)
                ' Only the 32 by 32 icon area counts as hovering. The last entry matched wins,
                ' though cells do not overlap.
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), pos, New Vector2(32, 32), False) Then SelectedCashItem = entry.Item : CashShopHoverSlot = (CashShopPage - 1) * CashShopPerPage + i
            Next

            ' The page number is centred horizontally and drawn 30 pixels above the window's
            ' bottom edge.
            DrawFonte(CashShopPage.ToString(), dfColor, AlignCenter(CashShopPage.ToString(), X + Size.x / 2, 1), Y + Size.y - 30)

            ' PlayerWear holds an item per equipment slot, as a paperdoll array does.
            If Not IsNothing(PlayerWear) Then
                Dim wear(16) As Paperdoll
                ' Copies at most 16 slots, even when PlayerWear is longer. wear(0) stays empty.
                For i As Integer = 1 To Math.Min(16, UBound(PlayerWear))
                    wear(i).sprite = PlayerWear(i)
                Next
                With Player(MyIndex)
                    DrawCharacterPaperdoll(.GetSprite, .GetHair, .GetHairColor, wear, New Vector2(X + Size.x - 100, Y + 80), Tool.none, False, CashShopPlayerDir, .GetClass)
                End With
            End If
        Catch ex As Exception
            ' An exception is reported without being thrown again, so the window can stay half
            ' drawn for that frame.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The entry at position slot (from 1) of the chosen list, read the way Input_CashShopPopUp
    ''' buys it: category 1, sub-category 1 lists the HotItem entries, any other choice the slots
    ''' of its CashShop. Past the end of the list the entry is empty.
    ''' </summary>
    Public Function GetCashShopEntry(ByVal slot As Integer) As TradeCashItemRec
        Dim shopIndex As Integer
        ' The hot list uses each HotItem record both to pick the shop and to replace slot with a
        ' position inside it.
        If CashCategory = 1 And CashSubCategory = 1 Then
            ' HotItem ends at index MAX_CASHSHOP_NEWITEM, so position MAX_CASHSHOP_NEWITEM + 1 is
            ' the last one that can be read.
            If slot > MAX_CASHSHOP_NEWITEM + 1 Then Return Nothing
            shopIndex = HotItem(slot - 1).Category
            slot = HotItem(slot - 1).SubCategory
        Else
            ' Outside the hot list, slot is used unchanged as the position inside the shop mapped
            ' by the current sub-category.
            shopIndex = Category(CashCategory).SubCategory(CashSubCategory)
        End If
        ' An unmapped or out-of-range shop, or a shop with no slots, gives an empty record, whose
        ' Item of 0 ends paging in Input_CashShop.
        If shopIndex < 0 Or shopIndex > UBound(CashShop) OrElse IsNothing(CashShop(shopIndex).Slot) Then Return Nothing
        If slot > UBound(CashShop(shopIndex).Slot) Then Return Nothing
        Return CashShop(shopIndex).Slot(slot)
    End Function

    ''' <summary>
    ''' Maps a direction to a multiple of 64: 0 gives 192, 1 gives 0, 2 gives 64, and any other
    ''' value gives 128. All of these fit in a Byte.
    ''' </summary>
    Public Function GetFrameDir(ByVal Dir As Byte) As Byte
        Select Case Dir
            Case 0
                Return 3 * 64
            Case 1
                Return 0
            Case 2
                Return 1 * 64
            Case Else
                Return 2 * 64
        End Select
    End Function

    ''' <summary>
    ''' Mouse input of the shop window. Buttons 124 to 127 choose categories 1 to 4 and 130 to 139
    ''' the category's shown sub-categories, as the button drawing and ResetClickedButtons read
    ''' them; 140 opens the coupon pop-up, 171 and 172 turn the page back and on, 173 opens the
    ''' game-card pop-up (these four ids are this client's own choice). Releasing the left button
    ''' on an entry opens the buy pop-up for it, the right button tries it on the preview.
    ''' </summary>
    Public Sub Input_CashShop(ByVal myButton As Byte, ByVal Handle As Byte)
        Select Case Handle
            Case HANDLE_MOUSE_DOWN
                HandleMouseDownByWindow(UIEnum.CASHSHOP, 50, 0)
            Case HANDLE_MOUSE_UP
                ' Releases are ignored while a coupon answer is pending or the pop-up is open, so
                ' neither the page nor the selection changes under it.
                If WaitingCoupon Or GUIWindow(UIEnum.CASHPOPUP).Visible Then Exit Sub
                For i As Integer = 1 To 50
                    Dim Result As Boolean = Nothing
                    Dim id As Integer = HandleMouseUpByWindow(UIEnum.CASHSHOP, i, Result)
                    Select Case id
                        Case 124 To 127
                            CashCategory = id - 123
                            CashSubCategory = 1
                            CashShopPage = 1
                            ' Kept pressed by ResetClickedButtons while it is the current category.
                            Buttons(id).state = 2
                        Case 130 To 139
                            ' Sub-category buttons past the category's MaxSub do nothing.
                            If id - 129 <= Category(CashCategory).MaxSub Then
                                CashSubCategory = id - 129
                                CashShopPage = 1
                            End If
                        Case 140
                            CashShopPopUpCode = ""
                            OpenCashShopPopUp(1)
                        Case 171
                            If CashShopPage > 1 Then CashShopPage -= 1
                        Case 172
                            ' Moves forward only if the next page's first entry holds an item. On
                            ' page 2, for example, it checks entry 2 * 8 + 1 = 17.
                            If CashShopPage < MAX_CASHSHOP_PAGE AndAlso GetCashShopEntry(CashShopPage * CashShopPerPage + 1).Item > 0 Then CashShopPage += 1
                        Case 173
                            CashShopPopUpCard = 0
                            OpenCashShopPopUp(3)
                    End Select
                    ' A release that hit any button ends here, so it is never also read as a click
                    ' on an entry.
                    If id > 0 Then Exit Sub
                    If Result Then Exit For
                Next

                ' Uses the hover slot from the last draw, so a release outside every entry does
                ' nothing.
                If CashShopHoverSlot = 0 Then Exit Sub
                Dim entry As TradeCashItemRec = GetCashShopEntry(CashShopHoverSlot)
                Select Case myButton
                    Case MOUSE.Left
                        ' An owned item raises the Already coupon alert instead of opening the buy
                        ' pop-up.
                        If Get_AlreadyBought(entry.Item) Then
                            WaitingCoupon = True
                            UI_Coupon = CouponAlert.Already
                            Exit Sub
                        End If
                        CashShopPopUpSlot = CashShopHoverSlot
                        OpenCashShopPopUp(2)
                    Case MOUSE.Right
                        WearCashShopPaperdoll(entry.Item)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' CashShopPopUpType 1 is the coupon code, 2 is buying, and 3 is the game card.
    ''' Input_CashShopPopUp uses it to choose what its confirm button does.
    ''' </summary>
    Private Sub OpenCashShopPopUp(ByVal popUpType As Byte)
        CashShopPopUpType = popUpType
        GUIAction(UIEnum.CASHPOPUP, False, False)
    End Sub

    Public Sub Input_CashShopPopUp(ByVal myButton As Byte, ByVal Handle As Byte)
        ' Stays True, so Case MouseState below is the case where IsSteam is True.
        Dim MouseState As Boolean = True
        Select Case Handle
            Case HANDLE_MOUSE_DOWN
                HandleMouseDownByWindow(UIEnum.CASHPOPUP, 50, 0)
            Case HANDLE_MOUSE_UP
                For i As Integer = 1 To 50
                    Dim Result As Boolean = Nothing
                    Select Case HandleMouseUpByWindow(UIEnum.CASHPOPUP, i, Result)
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(1)
                            Select Case CashShopPopUpType
                                Case 1
                                    Send_Coupon(CashShopPopUpCode)
                                Case 2
                                    Dim thecategory As Byte
                                    Dim thesubcategory As Integer
                                    ' Resolves CashShopPopUpSlot the same way GetCashShopEntry
                                    ' does, so the item bought is the one that was shown and
                                    ' clicked.
                                    If CashCategory = 1 And CashSubCategory = 1 Then
                                        thecategory = HotItem(CashShopPopUpSlot - 1).Category
                                        thesubcategory = HotItem(CashShopPopUpSlot - 1).SubCategory
                                    Else
                                        thecategory = Category(CashCategory).SubCategory(CashSubCategory)
                                        ' Outside the hot list the slot position is passed on
                                        ' unchanged, e.g. slot 11 buys position 11 of the mapped
                                        ' shop.
                                        thesubcategory = 1 + (CashShopPopUpSlot - 1)
                                    End If
                                    BuyItem(True, thecategory, thesubcategory)
                                Case 3
                                    If IsSteam = True Then
                                        WaitingCoupon = True
                                        ' On Steam the purchase is sent to the server and
                                        ' WaitingCoupon blocks shop input until an answer arrives.
                                        Send_Button(UIEnum.CASHPOPUP, 0, 0, Nothing, 0)
                                    Else
                                        ' The page is opened with the one-based card number, so
                                        ' card 0 is sent as 1.
                                        GoToURL(GameCardUrl & CInt(CashShopPopUpCard + 1))
                                    End If
                            End Select
                            ' Clears the type before the same GUIAction call that
                            ' OpenCashShopPopUp makes to show the window.
                            CashShopPopUpType = 0
                            GUIAction(UIEnum.CASHPOPUP, False, False)
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(2)
                            CashShopPopUpType = 0
                            GUIAction(UIEnum.CASHPOPUP, False, False)
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(3)
                            ' The card index cannot go below 0.
                            If CashShopPopUpCard > 0 Then CashShopPopUpCard -= 1
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(4)
                            Select Case IsSteam
                                Case MouseState
                                    If Not IsNothing(GameCardSteam) Then
                                        ' The index stops at GameCardSteam.Count - 1, the last
                                        ' element of that list.
                                        If Not CashShopPopUpCard + 1 > GameCardSteam.Count - 1 Then CashShopPopUpCard += 1
                                    End If
                                Case Else
                                    If Not IsNothing(ServerOption.Promotion.GameCard) Then
                                        ' The limit here is UBound - 1, so the array's last
                                        ' element is never chosen as the card.
                                        If Not CashShopPopUpCard + 1 > UBound(ServerOption.Promotion.GameCard) - 1 Then CashShopPopUpCard += 1
                                    End If
                            End Select
                    End Select
                    If Result Then Exit For
                Next
        End Select
    End Sub


End Module

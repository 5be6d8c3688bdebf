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

    Public Structure TradeCashItemRec
        Dim Item As UShort
        Dim Value As Long
        Dim Price As Long
        Dim Hot As Boolean
    End Structure

    Public Structure HotItemRec
        Dim Category As Byte
        Dim SubCategory As Byte
    End Structure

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
    ''' VB array bounds are upper limits, so this holds 24 entries, 0 to 23.
    ''' </summary>
    Public HotItem(MAX_CASHSHOP_NEWITEM) As HotItemRec
    Public Category(MaxShopCategory) As CategoryRec
    Public CashShop(MAX_CASHSHOP_CATEGORY) As CashShopRec
    Public CashCategory As Byte
    Public CashSubCategory As Byte
    Public CashShopPage As Byte = 1
    Public CashShopPopUpCode As String
    Public CanPutCouponCode As Boolean
    Public CashShopPopUpType As Byte

    Public CashShopPopUpAlready As Boolean
    Public CashShopPopUpSlot As Byte
    Public CashShopPopUpCard As Byte
    Public WorldBless As WorldBlessRec
    Public CashShopPlayerDir As Byte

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

    ''' <summary>
    ''' Holds 9 entries, 0 to 8.
    ''' </summary>
    Public TopItems(8) As UShort

    Public Function Get_AlreadyBought(ByVal itemId As UShort) As Boolean
        ' Returning Nothing from a Boolean function yields False, so invalid or stackable items
        ' are never reported as already owned.
        If NotValid(itemId, Limit.Item) Then Return Nothing
        If Item(itemId).Stackable Then Return Nothing
        ' Looks through the 12 cash equipment slots first, then the 400 cash inventory slots.
        For i = 1 To 12
            If GetPlayerCashEquipment(MyIndex, i) = itemId Then
                ' An item only counts as owned if it maps to an equipment slot; a matching number
                ' with no slot is ignored.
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

    Public Sub WearCashShopPaperdoll(wearItem As UShort)
        Dim itemnum As UShort
        itemnum = CUShort(GetEquipmentByNum(wearItem))
        If wearItem > 0 Then
            If CompareSex(MyIndex, CByte(Item(wearItem).Int(4)), True) Then
                For i = 1 To 6
                    If Item(wearItem).ClassReq(i) > 0 Then
                        If Player(MyIndex).GetClass = i Then Exit Sub
                    End If
                Next
                If Item(wearItem).Type = ItemType.Paperdoll Then
                    If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = ToolType.Pole Then Exit Sub
                    If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = ToolType.Torch Then Exit Sub
                End If
                ' Choosing the item already previewed in that slot removes it, so each click
                ' toggles the preview.
                If PlayerWear(itemnum) = wearItem Then
                    PlayerWear(itemnum) = 0
                Else
                    PlayerWear(itemnum) = wearItem
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a facing direction into a sprite frame offset in 64-pixel steps: 0 gives 192, 1 gives
    ''' 0, 2 gives 64, anything else 128. The largest, 192, still fits in a Byte.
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

    Public Sub Input_CashShopPopUp(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim MouseState As Boolean = True
        Select Case Handle
            Case MOUSE_DOWN
                ' The 50 here matches the 1 To 50 control loop on mouse up.
                HandleMouseDownByWindow(UIEnum.CASHPOPUP, 50, 0)
            Case MOUSE_UP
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
                                    If CashCategory = 1 And CashSubCategory = 1 Then
                                        ' On category 1, subcategory 1, the popup slot is 1-based,
                                        ' so slot 1 reads HotItem(0).
                                        thecategory = HotItem(CashShopPopUpSlot - 1).Category
                                        thesubcategory = HotItem(CashShopPopUpSlot - 1).SubCategory
                                    Else
                                        thecategory = Category(CashCategory).SubCategory(CashSubCategory)
                                        ' This equals the popup slot itself, so slot 3 buys entry
                                        ' 3.
                                        thesubcategory = 1 + (CashShopPopUpSlot - 1)
                                    End If
                                    BuyItem(True, thecategory, thesubcategory)
                                Case 3
                                    If IsSteam = True Then
                                        WaitingCoupon = True
                                        Send_Button(UIEnum.CASHPOPUP, 0, 0, Nothing, 0)
                                    Else
                                        ' The card index is zero-based but the product id is
                                        ' one-based, so card 0 opens pid=1.
                                        GoToURL(GameCardUrl & CInt(CashShopPopUpCard + 1))
                                    End If
                            End Select
                            ' Clearing the type before closing means a reopened popup does not
                            ' repeat the last action.
                            CashShopPopUpType = 0
                            GUIAction(UIEnum.CASHPOPUP, False, False)
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(2)
                            CashShopPopUpType = 0
                            GUIAction(UIEnum.CASHPOPUP, False, False)
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(3)
                            ' Stops at 0, because going below 0 would overflow the Byte.
                            If CashShopPopUpCard > 0 Then CashShopPopUpCard -= 1
                        Case GUIWindow(UIEnum.CASHPOPUP).Button(4)
                            Select Case IsSteam
                                ' MouseState is always True, so this branch runs when IsSteam is
                                ' True.
                                Case MouseState
                                    If Not IsNothing(GameCardSteam) Then
                                        If Not CashShopPopUpCard + 1 > GameCardSteam.Count - 1 Then CashShopPopUpCard += 1
                                    End If
                                Case Else
                                    If Not IsNothing(ServerOption.Promotion.GameCard) Then
                                        If Not CashShopPopUpCard + 1 > UBound(ServerOption.Promotion.GameCard) - 1 Then CashShopPopUpCard += 1
                                    End If
                            End Select
                    End Select
                    ' Leaves the loop once a control reports handling the click, so one mouse-up
                    ' triggers at most one action.
                    If Result Then Exit For
                Next
        End Select
    End Sub


End Module

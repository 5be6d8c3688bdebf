''' <summary>
''' Draws the premium (cash) inventory window: a paged grid of 8 columns and 80 slots per page, plus
''' 12 premium equipment slots beside a character preview. The draw routine and the hit-test
''' functions IsCashInvItem and IsCashEquipItem share the layout constants and CashInvPage, so a
''' slot is clicked where it is drawn; the hit tests also scale by ScreenZoom when the window's Zoom
''' is set. Input_ShopInventory starts a drag on mouse down by storing the slot in DragCashInv. On
''' mouse up it sends a swap to the slot under the pointer and clears DragCashInv; while a drag is
''' active, the dragged slot is not drawn and DrawCashItemDesc shows no description. A double click
''' deposits to the bank, uses the item after class, sex and equipment checks, or unequips a premium
''' slot.
''' </summary>
Module modUI_CashInventory

    ''' <summary>
    ''' Current grid page, kept between 1 and MaxCashInvPage by the page buttons.
    ''' </summary>
    Public CashInvPage As Byte = 1

    'Inv

    Public Const CashInvTop As Byte = 59
    ''' <summary>
    ''' Each grid cell is 32 px plus the offset, so the pitch is 40 px across and 38 px down,
    ''' starting CashInvLeft/CashInvTop from the window origin.
    ''' </summary>
    Public Const CashInvLeft As Byte = 23
    Public Const CashInvOffsetY As Byte = 6
    Public Const CashInvOffsetX As Byte = 8
    Public Const CashInvColumns As Byte = 8
    Public Const MaxCashInvPage As Integer = 5
    ''' <summary>
    ''' 80 slots in 8 columns make 10 rows per page; page 5 ends at slot 400.
    ''' </summary>
    Public Const CashInvPerPage As UShort = 80

    'Equip slots
    Public Const CashEquipTop As Byte = 49
    ''' <summary>
    ''' Equipment slots use 3 columns with a 38 px pitch in both directions, so the 12 slots form 4
    ''' rows.
    ''' </summary>
    Public Const CashEquipLeft As Integer = 459
    Public Const CashEquipOffsetY As Byte = 6
    Public Const CashEquipOffsetX As Byte = 6
    Public Const CashEquipColumns As Byte = 3

    ''' <summary>
    ''' Absolute cash inventory slot being dragged; 0 means no drag.
    ''' </summary>
    Public DragCashInv As UShort

    Public Sub DrawUI_CashInventory(X As Integer, Y As Integer, Size As Vector2)
        Try
            Dim r As Integer
            Dim itemPic As Integer
            Dim devy As Integer
            Dim devx As Integer
            Dim itemnum As Integer
            Dim amount As String
            Dim CashInvSlotNum As Integer
            Dim CashInvStartSlot As Integer
            With GUIWindow(UIEnum.CASHINVENTORY)

                If GraphicFiles(MyTexture.UI).Max > 0 Then
                    RenderTexture(Tex_UI(.pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor)
                End If


                DrawUITitle(UIEnum.CASHINVENTORY, New Vector2(X - 117, Y + 1), Lang.Custom)

                'Inventory Loops

                If CashInvPage > 1 Then
                    ' Page 3 starts at (2 * 80) + 1 = 161 and the loop runs to 240; the formula
                    ' would also give 1 for page 1.
                    CashInvStartSlot = ((CashInvPage - 1) * CashInvPerPage) + 1
                Else
                    CashInvStartSlot = 1
                End If

                For CashInvSlotNum = CashInvStartSlot To (CashInvPerPage * CashInvPage)
                    itemnum = GetPlayerCashInvItem(CashInvSlotNum).x
                    'Make sure inv is not being dragged.
                    If DragCashInv = CashInvSlotNum Then Continue For

                    If itemnum > 0 And itemnum <= 2000 Then
                        itemPic = Item(itemnum).Pic
                        'Now anything that uses x and y could be manipulated to adjust position.
                        If itemPic > 0 And itemPic <= GraphicFiles(MyTexture.item).Max Then
                            ' Here r holds the screen y and devy the screen x. For slot 170 on
                            ' page 3, the in-page index 10 gives row (10 - 1) \ 8 = 1 and column
                            ' (10 - 1) Mod 8 = 1, so the cell is at Y + 59 + 38 and X + 23 + 40.
                            r = Y + CashInvTop + ((CashInvOffsetY + 32) * (((CashInvSlotNum - (CashInvStartSlot - 1)) - 1) \ CashInvColumns))
                            devy = X + CashInvLeft + ((CashInvOffsetX + 32) * (((CashInvSlotNum - (CashInvStartSlot - 1)) - 1) Mod CashInvColumns))
                            RenderTexture(Tex_UI(18).graphic.texture, devy, r, 0, 0, 32, 32, 32, 32, dfColor)
                            DrawItemIcon(CType(itemnum, UShort), New Vector2(devy, r), dfColor)

                            ' The selection frame appears only while a shop or bank is open and
                            ' SelectedInvType is set, which Input_ShopInventory does for clicks in
                            ' this grid.
                            If (InShop > 0 Or InBank) Then
                                If (SelectedInvSlot = CashInvSlotNum And SelectedInvType) Then
                                    RenderTexture(Tex_UI(174).graphic.texture, devy, r, 32, 0, 32, 32, 32, 32, dfColor)
                                End If
                            End If
                            ' Stack counts are drawn only for amounts above 1, formatted by
                            ' ConvertCurrency.
                            If GetPlayerCashInvItem(CashInvSlotNum).y > 1 Then
                                amount = CStr(GetPlayerCashInvItem(CashInvSlotNum).y)
                                DrawFonte(ConvertCurrency(CLng(amount)), dfColor, devy + 1, r + 21)
                            End If
                        End If
                    End If
                Next

                ' Draw current page
                DrawFonte(CashInvPage.ToString(), dfColor, AlignCenter(CashInvPage.ToString(), X + 182, 1), Y + 441)


                DrawFonte(GetText(109), dfColor, X + (GUIWindow(UIEnum.CASHINVENTORY).Width - 114) + AlignCenter(GetText(109), 0, 4), Y + 13,,, 4)
                With Player(MyIndex)
                    NewDrawPlayerCharacter(New Vector2(X + 380, Y + 53), .GetSprite, .GetClass, .hair, .HairTint, .equipment.normal.Clone(), .CashEquipment.Clone(), EquipmentType.premium, MyIndex)
                End With

                ' Slot 5 lands in column (5 - 1) Mod 3 = 1 and row (5 - 1) \ 3 = 1; icons are
                ' drawn only for slots holding an item.
                For CashInvSlotNum = 1 To 12
                    devx = X + CashEquipLeft + ((CashEquipOffsetX + 32) * ((CashInvSlotNum - 1) Mod CashEquipColumns))
                    r = Y + CashEquipTop + ((CashEquipOffsetY + 32) * ((CashInvSlotNum - 1) \ CashEquipColumns))

                    itemnum = GetPlayerCashEquipment(MyIndex, CashInvSlotNum)

                    If itemnum > 0 Then DrawItemIcon(CType(itemnum, UShort), New Vector2(devx, r), dfColor)

                Next
            End With

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when ClickOnGUI is the cash inventory and neither a drag nor the cash shop is
    ''' active. It tries the grid slot under the pointer first and falls back to the equipment slot
    ''' when that id is 0 or above 2000; the description is placed 16 px from the pointer and
    ''' divided by ScreenZoom.
    ''' </summary>
    Sub DrawCashItemDesc(Pos As Vector2, Optional IsEquip As Boolean = False)
        Try
            Dim cashinvnum As UShort

            If ClickOnGUI = UIEnum.CASHINVENTORY Then
                If DragCashInv > 0 Or InCashShop Then Exit Sub
                cashinvnum = GetPlayerCashInvItem(IsCashInvItem(GlobalX, GlobalY)).x
                If (cashinvnum = 0) Or (cashinvnum > 2000) Then cashinvnum = GetPlayerCashEquipment(MyIndex, IsCashEquipItem(GlobalX, GlobalY))

                If cashinvnum > 0 AndAlso cashinvnum <= 2000 Then
                    DrawItemDescription(cashinvnum, CInt((GlobalX + 16) / ScreenZoom), CInt((GlobalY + 16) / ScreenZoom))
                End If
            End If
        Catch ex As NullReferenceException

        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-12 equipment slot under (X, Y), or 0 when none matches. Unless emptySlot is
    ''' True, slots whose id is not in 1..2000 are skipped; isEmpty is reset at the end of each pass
    ''' so one empty slot does not hide the next.
    ''' </summary>
    Public Function IsCashEquipItem(X As Single, Y As Single, Optional emptySlot As Boolean = False) As Byte
        Dim i As Integer
        Dim tempRec As Vector2 = New Vector2(0, 0)
        Dim isEmpty As Boolean

        For i = 1 To 12

            If emptySlot = False Then
                If GetPlayerCashEquipment(MyIndex, i) <= 0 OrElse GetPlayerCashEquipment(MyIndex, i) > 2000 Then isEmpty = True
            End If

            If (Not isEmpty) Then
                With GUIWindow(UIEnum.CASHINVENTORY)
                    ' With Zoom set, each offset and the 32 px cell are scaled by ScreenZoom
                    ' before the column and row multiply; the hit box is 32 * ScreenZoom in both
                    ' branches.
                    If .Zoom Then
                        tempRec.x = .X + (CashEquipLeft * ScreenZoom) + ((CashEquipOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod CashEquipColumns)
                        tempRec.y = .Y + (CashEquipTop * ScreenZoom) + ((CashEquipOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ CashEquipColumns)
                    Else
                        tempRec.x = .X + CashEquipLeft + ((CashEquipOffsetX + 32) * ((i - 1) Mod CashEquipColumns))
                        tempRec.y = .Y + CashEquipTop + ((CashEquipOffsetY + 32) * ((i - 1) \ CashEquipColumns))
                    End If
                    If IsTriggerBox(New Vector2(CInt(X), CInt(Y)), tempRec, New Vector2(CInt(32 * ScreenZoom), CInt(32 * ScreenZoom))) Then
                        IsCashEquipItem = CType(i, Byte)
                        Exit Function
                    End If
                End With
            End If
            isEmpty = False

        Next
    End Function

    ''' <summary>
    ''' Returns the absolute slot number on the current page under (X, Y), for example 161 for the
    ''' first cell of page 3, or 0 when none matches. With emptySlot True, empty slots also count,
    ''' which lets a drag drop onto them.
    ''' </summary>
    Public Function IsCashInvItem(X As Single, Y As Single, Optional emptySlot As Boolean = False) As Long
        Dim tempRec As Vector2 = New Vector2(0, 0)
        Dim isEmpty As Boolean

        Dim CashInvSlotNum As Integer
        Dim CashInvStartSlot As Integer

        If CashInvPage > 1 Then
            CashInvStartSlot = ((CashInvPage - 1) * CashInvPerPage) + 1
        Else
            CashInvStartSlot = 1
        End If

        For CashInvSlotNum = CashInvStartSlot To (CashInvPerPage * CashInvPage)

            If emptySlot = False Then
                If GetPlayerCashInvItem(CashInvSlotNum).x <= 0 OrElse GetPlayerCashInvItem(CashInvSlotNum).x > 2000 Then isEmpty = True
            End If

            If Not isEmpty Then

                With GUIWindow(UIEnum.CASHINVENTORY)
                    If .Zoom Then
                        tempRec.x = .X + (CashInvLeft * ScreenZoom) + ((CashInvOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((CashInvSlotNum - (CashInvStartSlot - 1) - 1) Mod CashInvColumns)
                        tempRec.y = .Y + (CashInvTop * ScreenZoom) + ((CashInvOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((CashInvSlotNum - (CashInvStartSlot - 1) - 1) \ CashInvColumns)
                    Else
                        tempRec.x = .X + CashInvLeft + ((CashInvOffsetX + 32) * ((CashInvSlotNum - (CashInvStartSlot - 1) - 1) Mod CashInvColumns))
                        tempRec.y = .Y + CashInvTop + ((CashInvOffsetY + 32) * ((CashInvSlotNum - (CashInvStartSlot - 1) - 1) \ CashInvColumns))
                    End If
                    If IsTriggerBox(New Vector2(CInt(X), CInt(Y)), tempRec, New Vector2(CInt(32 * ScreenZoom), CInt(32 * ScreenZoom))) Then
                        IsCashInvItem = CashInvSlotNum
                        Exit Function
                    End If
                End With
            End If
            isEmpty = False
        Next

    End Function

    ''' <summary>
    ''' A grid slot under the pointer is handled first; when there is none, the equipment branch at
    ''' the end unequips instead.
    ''' </summary>
    Public Sub CashInventory_DoubleClick()
        Dim CashInvNum As UShort
        Dim CashItemNum As UShort
        Dim i As Integer
        Dim text1(0) As String
        Dim text2 As String

        Try

            If Not Player(MyIndex).IsAlive Then Exit Sub
            If InCashShop Then Exit Sub

            CashInvNum = IsCashInvItem(GlobalX, GlobalY)
            CashItemNum = GetPlayerCashInvItem(CashInvNum).x

            If (CashInvNum > 0) Then
                With MyPlayer
                    ' Proceeds only while the consumable flag is True. Reaching the end of the
                    ' Select clears it, while every early Exit Sub, including the megaphone and
                    ' Case Else paths, leaves it unchanged.
                    If .cooldown.inventory.consumable = False Then Exit Sub
                End With

                If InBank Then

                    ' With the bank open, a double click deposits the item instead of using it.
                    TryDepositItem(True)
                    Exit Sub

                End If

                'prevent admins to use anything ;)
                If GetPlayerAccess(MyIndex) <> AccessLevel.Admin Then
                    ' Is this a class specific item?
                    For i = 1 To 6
                        ' Refuses with text 46 when the item lists a class requirement at i and
                        ' CompareClass(MyIndex, i) returns True.
                        If Item(CashItemNum).ClassReq(i) > 0 Then
                            If CompareClass(MyIndex, CByte(i)) Then
                                text1(0) = GetItemName(CashItemNum)
                                text2 = GetText(46, text1)
                                CheckLogMsg(text2, getColor.Red)
                                Exit Sub
                            End If
                        End If
                    Next

                End If

                ' Choose action based on type
                Select Case Item(CashItemNum).Type

                    Case 1 To 9, 14, 15, 16  'Others
                        For i = 1 To 6
                            If Item(CashItemNum).ClassReq(i) > 0 And Player(MyIndex).GetClass = i Then
                                CheckLogMsg(GetText(46, New String() {GetItemName(CashItemNum)}), getColor.Red)
                                Exit Sub
                            End If
                        Next

                        ' Int(4) is a sex requirement stored plus one: 0 means none, and 2
                        ' requires GetSex to return 1; a mismatch logs text 329.
                        If Item(CashItemNum).Int(4) > 0 Then
                            If Player(MyIndex).GetSex <> (Item(CashItemNum).Int(4) - 1) Then
                                CreateLogMsg(GetText(329), getColor.Red)
                                Exit Sub
                            End If
                        End If

                        ' If ARMOR ITEM FOR RAFTER
                        If Item(CashItemNum).Type = ItemType.Wall Then
                            ' Items of type Wall are refused with text 423 when the equipped
                            ' weapon's Tool value is 7 or 2.
                            If Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 7 Then
                                CreateLogMsg(GetText(423), getColor.Red)
                                Exit Sub
                            ElseIf Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).Tool = 2 Then
                                CreateLogMsg(GetText(423), getColor.Red)
                                Exit Sub
                            End If
                        End If

                        ' Vehicle items
                        If Item(CashItemNum).Type = ItemType.Mount Then
                            ' Mount items need a mount already equipped. When the item has a
                            ' nonzero amount, the equipped mount's amount must match; otherwise
                            ' the method returns silently.
                            If GetPlayerEquip(MyIndex, Equipment.Mount).num = Nothing Then Exit Sub
                            If Item(CashItemNum).amount <> Nothing And Item(GetPlayerEquip(MyIndex, Equipment.Mount).num).amount <> Item(CashItemNum).amount Then Exit Sub
                        End If

                        SendUseCashItem(CashInvNum)


                    Case 28, 33   'COSTUME
                        SendUseCashItem(CashInvNum)

                    Case 19 'MEGAPHONE
                        ' Only scriptnum 2 opens the megaphone window and records the slot in
                        ' Megaphone.cashInvItem; other values fall through and clear the cooldown
                        ' flag without sending anything.
                        If Item(CashItemNum).scriptnum = 2 Then
                            Tex_UI(27).default = True
                            loadUITexture(27)

                            Call GUIAction(UIEnum.MEGAPHONE, False) 'Abre la ventana
                            Megaphone.Type = 2
                            Megaphone.cashInvItem = CashInvNum
                            Exit Sub
                        End If
                    Case Else
                        Exit Sub

                End Select
                MyPlayer.cooldown.inventory.consumable = False
            Else

                ' Sends an unequip with the premium flag when the equipment slot under the pointer
                ' holds an item.
                CashInvNum = IsCashEquipItem(GlobalX, GlobalY)
                If GetPlayerCashEquipment(MyIndex, CashInvNum) > 0 Then
                    SendUnequip(CByte(CashInvNum), True)
                End If

            End If

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handle 1 processes mouse down and Handle 2 mouse up; myButton 1 is a left click and 2 a
    ''' right click.
    ''' </summary>
    Sub Input_ShopInventory(myButton As Byte, Handle As Byte)
        Dim tmpInvSlot As UShort
        Dim CashInvNum As UShort
        Dim tmpMouseButton As Boolean
        Select Case Handle
            Case 1

                ' If the window handler consumes the press, no slot logic runs.
                If HandleMouseDownByWindow(UIEnum.CASHINVENTORY, 50, 0) Then Exit Sub

                tmpInvSlot = IsCashInvItem(GlobalX, GlobalY)

                Select Case myButton
                    Case 1
                        ' In a trade or currency menu the press is ignored. With a shop or bank
                        ' open, it selects the slot without dragging; otherwise a non-empty slot
                        ' starts a drag.
                        If tmpInvSlot > 0 Then
                            If InTrade Or CurrencyMenu > 0 Then Exit Sub
                            If InShop > 0 OrElse InBank Then
                                SelectedInvSlot = tmpInvSlot
                                SelectedInvType = True
                            End If
                            If InBank OrElse InShop <> 0 Then Exit Sub
                            If PlayerCashInv(tmpInvSlot).num > 0 Then DragCashInv = tmpInvSlot
                        End If

                    Case 2
                        ' Runs only when NotAdmin() returns False: it asks for confirmation and
                        ' then sends the slot through Send_Button to remove the item.
                        If Not NotAdmin() And tmpInvSlot > 0 Then
                            If MsgBox(String.Format("¿Quieres quitar {0} del inventario?", GetItemName(PlayerCashInv(tmpInvSlot).num)), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                Send_Button(UIEnum.CASHINVENTORY, 0, tmpInvSlot)
                            End If
                        End If

                End Select

            Case 2


                ' A close-button release ends processing before paging or dropping.
                If Input_CloseButton(UIEnum.CASHINVENTORY, True) Then Exit Sub

                If myButton = 1 Then '// click
                    'INVENTORY
                    Dim i As Integer
                    ' Checks up to 50 window buttons: button(1) pages back and button(2) forward,
                    ' both clamped to 1..MaxCashInvPage, and the loop stops once tmpMouseButton is
                    ' set.
                    For i = 1 To 50
                        CashInvNum = HandleMouseUpByWindow(UIEnum.CASHINVENTORY, i, tmpMouseButton)
                        If CashInvNum = CUShort(GUIWindow(UIEnum.CASHINVENTORY).button(1)) Then
                            If CashInvPage > 1 Then CashInvPage = CashInvPage - 1
                        ElseIf CashInvNum = CUShort(GUIWindow(UIEnum.CASHINVENTORY).button(2)) Then
                            If CashInvPage < MaxCashInvPage Then CashInvPage = CashInvPage + 1
                        End If
                        If tmpMouseButton Then Exit For
                    Next i
                    If DragCashInv > 0 Then
                        ' emptySlot True lets an empty cell be the target; releasing over no cell
                        ' gives 0, and the swap is still sent with it.
                        tmpInvSlot = CUShort(IsCashInvItem(GlobalX, GlobalY, True))
                        SendSwapSlots(Convert.ToByte(UIEnum.CASHINVENTORY), DragCashInv, tmpInvSlot)
                    End If
                    ' The drag ends on every left release, whether or not a swap was sent.
                    DragCashInv = 0
                ElseIf myButton = 2 Then '=Right click
                End If
        End Select
    End Sub

End Module

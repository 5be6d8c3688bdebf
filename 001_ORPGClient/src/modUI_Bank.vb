''' <summary>
''' Draws the bank window as pages of slots, finds which slot lies under the mouse, and turns bank
''' clicks into deposit and withdraw actions. BankPage picks which block of BankPerPage slots is
''' shown. DrawUI_Bank and IsBankItem compute the same slot range and grid, so hit-testing lines up
''' with what is drawn. Input_Bank sets SelectedBankSlot on mouse down, and TryWithdrawItem later
''' reads it. Stackable items with more than one unit open a quantity prompt instead of sending a
''' single unit.
''' </summary>
Module modUI_Bank

    ''' <summary>
    ''' Holds an absolute slot number across all pages, not a position within the page. Zero means
    ''' nothing is selected, and TryWithdrawItem refuses to act on zero.
    ''' </summary>
    Public SelectedBankSlot As Integer
    ' Rendering Constants
    Public Const BankTop As Byte = 75
    Public Const BankLeft As Byte = 16
    Public Const BankOffsetY As Byte = 6
    Public Const BankOffsetX As Byte = 6
    Public Const BankColumns As Byte = 8
    ''' <summary>
    ''' Pages are 1-based. The slot range for page p runs from (p-1)*BankPerPage+1 to p*BankPerPage.
    ''' </summary>
    Public BankPage As Byte = 1 ' 1 = Open page

    Public Const MaxBankPage As Integer = 2
    ''' <summary>
    ''' Each page holds 80 slots, which is 10 rows of 8 columns.
    ''' </summary>
    Public Const BankPerPage As UInt16 = 80
    Public Sub DrawUI_Bank()
        Dim Image As Integer
        Dim dX As Integer
        Dim dY As Integer

        Dim i As Integer, X As Integer, Y As Integer, sCount As Integer

        If Not InBank Then

            Return

        End If

        Image = GUIWindow(UIEnum.BANK).Pic
        dX = GUIWindow(UIEnum.BANK).Width
        dY = GUIWindow(UIEnum.BANK).Height
        Dim sText As String

        ' draw window
        Dim winX As Integer = getScreenPositionX(UIEnum.BANK)
        Dim winY As Integer = getScreenPositionY(UIEnum.BANK)
        RenderTexture(Tex_UI(Image).graphic.texture, winX, winY, 0, 0, dX, dY, dX, dY)

        DrawUITitle(UIEnum.BANK, New Vector2(winX + 6, winY), Lang.Custom)

        'for the loop
        Dim Begin_ As Integer
        Dim End_ As UInt16

        ' Page 2 gives Begin_ = 81 and End_ = 160. Page 1 gives 1 to 80, the same result the
        ' general formula would give.
        If BankPage > 1 Then
            Begin_ = (BankPage - 1) * BankPerPage + 1
        Else
            Begin_ = 1
        End If

        End_ = (BankPerPage * BankPage)

        For i = Begin_ To End_
            ' The page-relative index i-Begin_ picks the column (Mod 8) and the row (\ 8), and
            ' each cell is 32 px plus 6 px spacing. For example, i=90 on page 2 gives index 9,
            ' which is column 1 and row 1, so X = winX+54 and Y = winY+113.
            X = winX + 16 + ((i - (Begin_ - 1) - 1) Mod 8) * (32 + 6)
            Y = winY + 75 + ((i - (Begin_ - 1) - 1) \ 8) * (32 + 6)

            ' Slots past the player's unlocked count are drawn as locked. Up to slot 296 they get
            ' a tinted square with an overlay icon; beyond 296 they get a translucent black
            ' square.
            If i > GetMaxBankSlots() Then
                If i <= 296 Then
                    RenderTexture(Tex_White, X, Y, 0, 0, 32, 32, 32, 32, ColorRGBA(84, 57, 38))
                    RenderTexture(Tex_Misc(19), X + 7, Y + 7, 170, 0, 17, 17, 17, 17)
                Else
                    RenderTexture(Tex_White, X, Y, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 0, 0, 100))
                End If
            Else
                ' Only occupied slots draw a frame and icon, and the selected slot gets an extra
                ' highlight overlay.
                If GetPlayerBankItem(i).id > 0 Then
                    RenderTexture(Tex_UI(18).graphic.texture, X, Y, 0, 0, 32, 32, 32, 32)
                    DrawItemIcon(GetPlayerBankItem(i).id, New Vector2(X, Y), dfColor, 0, Nothing, 0, Flip.Normal)
                    If SelectedBankSlot = i Then
                        RenderTexture(Tex_UI(174).graphic.texture, X, Y, 32, 0, 32, 32, 32, 32)
                    End If
                End If

                ' A quantity label appears only when the slot holds more than one unit.
                If GetBankItemValue(i) > 1 Then
                    sText = GetBankItemValue(i).ToString()
                    DrawFonte(ConvertCurrency(sText), dfColor, X, Y + 20, , GameWindow)
                End If
            End If
        Next

    End Sub
    ' Used to draw item description when hovering over
    Public Sub DrawBankItemDesc()
        Dim itemNum As UInt16
        Dim i As UInt16

        If Not GUIWindow(UIEnum.BANK).Visible Then Exit Sub
        ' The tooltip shows only while the bank window is visible and the bank is the GUI under
        ' interaction.
        If ClickOnGUI <> UIEnum.BANK Then Exit Sub

        i = IsBankItem(GlobalX, GlobalY, False)

        If i > 0 Then
            itemNum = GetPlayerBankItem(i).id
            ' The tooltip is offset 16 px from the cursor and then scaled by ScreenZoom.
            Call DrawItemDescription(itemNum, (GlobalX + 16) / ScreenZoom, (GlobalY + 16) / ScreenZoom, 0, GetPlayerBankItem(i).enhancement.count, GetPlayerBankItem(i).enhancement.upgrade)
        End If

    End Sub

    ''' <summary>
    ''' Returns the absolute index of the slot under (X,Y) on the current page. If no slot matches,
    ''' the function ends without Return, so it gives 0. When emptySlot is False, empty or
    ''' out-of-range item ids are skipped, so only occupied slots can match. Rectangle edges count
    ''' as inside.
    ''' </summary>
    Public Function IsBankItem(ByVal X As Integer, ByVal Y As Integer, Optional emptySlot As Boolean = False) As Integer
        Dim i As Integer, r As newRECT, hanno As Boolean


        Dim Begin_ As Integer
        Dim End_ As UInt16

        If BankPage > 1 Then
            Begin_ = (BankPage - 1) * BankPerPage + 1
        Else
            Begin_ = 1
        End If

        End_ = (BankPerPage * BankPage)

        For i = Begin_ To End_
            With r
                ' If slot is empty we can accept it matching mouse into slot graph
                If (emptySlot = False) Then
                    If GetPlayerBankItem(i).id <= 0 Or GetPlayerBankItem(i).id > MAX_ITEMS Then
                        hanno = True
                    End If
                End If

                If hanno = False Then
                    ' Uses the same row and column math as DrawUI_Bank, so the rectangle covers
                    ' the drawn slot.
                    .top = getScreenPositionY(UIEnum.BANK) + BankTop + ((i - (Begin_ - 1) - 1) \ BankColumns) * (32 + BankOffsetY)
                    .bottom = .top + PIC_Y

                    .left = getScreenPositionX(UIEnum.BANK) + BankLeft + (((i - (Begin_ - 1) - 1) Mod BankColumns) * (32 + BankOffsetX))
                    .right = .left + PIC_X

                    ' Check inventory slot
                    If X >= r.left Then
                        If X <= r.right Then
                            If Y >= r.top Then
                                If Y <= r.bottom Then
                                    Return i ' Select Inventory
                                End If
                            End If
                        End If
                    End If
                End If
            End With

            'reset
            hanno = False
        Next i
    End Function

    ' :::::::::::::::::::::
    ' :: DepositItem sub ::
    ' :::::::::::::::::::::
    Public Sub TryDepositItem(isCashItem As Boolean)
        ' Any exception is reported through GetExceptionInfo and goes no further.
        Try
            Dim Num As UInt16 = Nothing
            Dim Value As Long = Nothing

            If Not InBank Then Exit Sub
            ' Make sure they aren't trying to do something
            If InShop > 0 Or InTrade Or InForge > 0 Or inString() Then Exit Sub

            ' The selected slot is checked against the cash or regular inventory size, depending
            ' on isCashItem.
            If NotValid(SelectedInvSlot, IIf(isCashItem, MAX_CASHINV, MAX_INV)) Then
                Exit Sub
            End If

            ' Cash inventory entries store the item number in .x and the quantity in .y.
            Num = IIf(isCashItem, GetCashInvItem(SelectedInvSlot).x, GetInvItemNum(SelectedInvSlot))
            Value = IIf(isCashItem, GetCashInvItem(SelectedInvSlot).y, GetInvItemValue(SelectedInvSlot))

            ' Bind-type BoE items are never deposited. Stackable stacks larger than one open the
            ' currency prompt in mode 3 so the player can choose an amount. Everything else sends
            ' exactly one unit.
            If Item(Num).BindType = BindTypeEnum.BoE Then
                Exit Sub
            ElseIf Item(Num).Stackable And Value > 1 Then
                UI_Currency.Open(3, SelectedInvSlot, isCashItem)
                Exit Sub
            End If

            Send_DepositItem(SelectedInvSlot, 1, isCashItem)
        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    ' ::::::::::::::::::::::
    ' :: Item Click      ::
    ' ::::::::::::::::::::::
    Public Sub TryWithdrawItem()
        ' hasVote is True and serves as the second Case label, so that branch handles stackable
        ' items.
        Dim hasVote = True
        Dim bankNum = GetPlayerBankItem(SelectedBankSlot).id
        Dim bankValue As Integer = GetBankItemValue(SelectedBankSlot)

        ' An empty slot or an id above MAX_ITEMS leaves the method without any action.
        If bankNum = 0 Or bankNum > MAX_ITEMS Then
            Exit Sub
        End If


        If SelectedBankSlot = 0 Or InShop > 0 Or InTrade Then Exit Sub

        ' Withdrawing is blocked while the item description window is open.
        If GUIWindow(UIEnum.GUI_DESCRIPTION).Visible Then
            Exit Sub
        End If

        Select Case Item(bankNum).Stackable
            Case False
                WithdrawItem(SelectedBankSlot, 1)
                Exit Sub
            Case hasVote
                If bankValue > 1 Then
                    'exit function first
                    If inString() Then Exit Sub

                    ' The currency window reads CurrencyMenu, tmpCurrencyItem and tmpCurrencyCash,
                    ' so they are set before it opens. Rarity 2 marks the item as cash.
                    CurrencyMenu = 4
                    tmpCurrencyItem = SelectedBankSlot
                    tmpCurrencyCash = (Item(bankNum).Rarity = 2)

                    GUIAction(UIEnum.CURRENCY)
                Else
                    ' A stackable item with a single unit is withdrawn directly, with no prompt.
                    WithdrawItem(SelectedBankSlot, 1)
                End If
        End Select


    End Sub

    ' ::::::::::::::::::::
    ' :: Bank input sub ::
    ' ::::::::::::::::::::
    Public Sub Input_Bank(myButton As Byte, Handle As Byte)
        Dim i As Integer, tempIndex As Integer
        Dim resetButton As Boolean

        If SelectedBankSlot > 999 Then
            For i = 1 To 64
                If SelectedBankSlot <> i Then
                    Exit For
                End If
            Next
        End If

        Select Case Handle
            Case HANDLE_MOUSE_DOWN
                ' Window-level mouse-down handling (dragging or buttons) takes precedence over
                ' slot selection.
                If HandleMouseDownByWindow(UIEnum.BANK, 50, 0) Then
                    Exit Sub
                End If

                i = IsBankItem(GlobalX, GlobalY, False)

                Select Case myButton
                    Case MOUSE.Left
                        If Handle = HANDLE_MOUSE_DOWN Then
                            If i > 0 Then
                                ' Exit out if needed
                                If InTrade Then Exit Sub
                                If InShop > 0 Then Exit Sub

                                ' Selection changes only on a left press over an occupied slot,
                                ' and never during trade or shop.
                                SelectedBankSlot = i

                            End If
                        End If

                End Select


            Case HANDLE_MOUSE_UP

                If InTrade OrElse InShop > 0 Then Exit Sub
                If Input_CloseButton(UIEnum.BANK, True) Then Exit Sub

                Select Case myButton
                    Case MOUSE.Left
                        ' Each of the window's up to 50 buttons is tested. The loop stops once
                        ' HandleMouseUpByWindow sets resetButton.
                        For i = 1 To 50

                            tempIndex = HandleMouseUpByWindow(UIEnum.BANK, i, resetButton)
                            Select Case tempIndex

                                Case GUIWindow(UIEnum.BANK).button(1)

                                    TryDepositItem(SelectedInvType)


                                Case GUIWindow(UIEnum.BANK).button(2)

                                    TryWithdrawItem()

                                    ' Pages buttons
                                Case GUIWindow(UIEnum.BANK).button(3) To GUIWindow(UIEnum.BANK).button(7)
                                    ' The page becomes tempIndex-331, but only if
                                    ' BankPerPage*(page-1)+8 is at most 296. For example, index
                                    ' 335 gives page 4 and 248 ≤ 296, so it is accepted. Index 336
                                    ' gives page 5 and 328, so the page stays unchanged.
                                    If BankPerPage * (tempIndex - 332) + 8 <= 296 Then
                                        BankPage = tempIndex - 331
                                    End If

                            End Select

                            If resetButton Then Exit For
                        Next
                End Select

                ' Reset drag icon incase of glitch
                DragInvSlotNum = 0

            Case HANDLE_MOUSE_MOVE

            ' A double-click withdraws only when the cursor is over an occupied slot. It relies on
            ' the preceding mouse down having already set SelectedBankSlot.
            Case HANDLE_MOUSE_DOBLECLICK
                Select Case myButton
                    Case MOUSE.Left
                        i = IsBankItem(GlobalX, GlobalY, False)

                        If i > 0 Then
                            TryWithdrawItem()
                        End If
                End Select

        End Select
    End Sub

End Module

''' <summary>
''' Shows the megaphone dialog, where the player writes a message to send with an inventory item,
''' and handles its item tooltip and buttons. The shared Megaphone record holds the typed text and
''' the inventory slot of the chosen item. The draw routine renders that slot and the text, and the
''' description routine shows the item tooltip while the cursor is over the slot. Input either sends
''' the megaphone when an item is set or closes the dialog, and both paths clear the record.
''' </summary>
Module modUI_Megaphone

    Public Structure MegaphoneRec
        Dim Message As String
        ''' <summary>
        ''' Inventory slot of the chosen megaphone item; 0 means none, and the tooltip accepts only
        ''' 1 to 49.
        ''' </summary>
        Dim invItem As Byte
        Dim Type As Byte
        Dim cashInvItem As UShort
    End Structure

    Public Megaphone As MegaphoneRec
    Public Const MaxMegaphoneInput As Byte = 50
    Public CanPutMegaphone As Boolean

    Public Sub DrawUI_Megaphone(ByVal X As Integer, Y As Integer, ByVal Size As Vector2)
        RenderTexture(Tex_UI(GUIWindow(UIEnum.MEGAPHONE).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)
        DrawUITitle(UIEnum.MEGAPHONE, New Vector2(X + 6, Y), Lang.Custom, , 4)

        ' The item slot, icon and name are drawn only once an item is chosen, while the message
        ' line below is always drawn.
        If Megaphone.invItem > 0 Then
            RenderTexture(Tex_UI(UITexture.InventorySlot).graphic.texture, X + 21, Y + 40, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
            DrawItemIcon(GetPlayerInvItem(Megaphone.invItem).num, New Vector2(X + 21, Y + 40))
            DrawFonte(String.Format("{0}", GetItemName(GetPlayerInvItem(Megaphone.invItem).num, GetPlayerInvItem(Megaphone.invItem).slot)), GetItemColor(Item(GetPlayerInvItem(Megaphone.invItem).num).Rarity), X + 64, Y + 47, , GameWindow, False, 5)
        End If
        DrawFonte(String.Format("{0}{1}", Megaphone.Message, chatShowLine.Replace("|", "l")), dfColor, X + 28, Y + 80, , GameWindow, False, 1, 12, 153)
    End Sub

    Public Sub DrawMegaphoneItemDesc()
        If Not GUIWindow(UIEnum.MEGAPHONE).Visible Then Exit Sub
        If ClickOnGUI <> UIEnum.MEGAPHONE Then Exit Sub
        If Megaphone.invItem = 0 Or Megaphone.invItem > 49 Then Exit Sub

        Dim tempX As Integer = getScreenPositionX(UIEnum.MEGAPHONE)
        Dim tempY As Integer = getScreenPositionY(UIEnum.MEGAPHONE)

        ' The tooltip sits just left of the dialog, one pixel clear of its edge, aligned 11 pixels
        ' below its top.
        Dim Pos As Vector2 = New Vector2(tempX - GUIWindow(UIEnum.GUI_DESCRIPTION).Width - 1, tempY + 11)

        ' The hit box matches the 32-pixel slot drawn at offset 21, 40, and unlike the shop boxes
        ' it is not multiplied by ScreenZoom.
        If IsTriggerBox(New Vector2(GlobalX, GlobalY),
                        New Vector2(tempX + 21, tempY + 40), New Vector2(32, 32)) Then

            With GetPlayerInvItem(Megaphone.invItem)
                DrawItemDescription(.num, Pos.x, Pos.y, , .slot, .StatToUpgrade)
            End With
        End If
    End Sub

    Public Sub Input_Megaphone(ByVal myButton As Byte, ByVal Handle As Byte)
        Select Case Handle
                '//////////////////////////////////////
            Case InputType.MouseDownRepeat, InputType.MouseDown
                If HandleMouseDownByWindow(UIEnum.MEGAPHONE) = 0 Then
                    Select Case myButton
                        Case MOUSE.Left
                        Case MOUSE.Right
                    End Select
                    Exit Sub
                End If
                '//////////////////////////////////////
            Case InputType.MouseUp

                If myButton = MOUSE.Left Then
                    Dim tempButton As Boolean
                    Dim ActionID As UShort

                    For i = 1 To 50
                        ActionID = HandleMouseUpByWindow(UIEnum.MEGAPHONE, i, tempButton)

                        ' Button 1 sends only when an item is set and otherwise does nothing.
                        ' Button 2 closes without sending, and button 3 has no action.
                        If ActionID = GUIWindow(UIEnum.MEGAPHONE).button(1) Then
                            If Megaphone.invItem > 0 Then
                                Send_UseMegaphone()
                                GUIAction(UIEnum.MEGAPHONE, True)
                                ' Setting Megaphone to Nothing resets every field to its default,
                                ' so the dialog opens empty next time.
                                Megaphone = Nothing
                            End If
                        ElseIf ActionID = GUIWindow(UIEnum.MEGAPHONE).button(2) Then
                            GUIAction(UIEnum.MEGAPHONE, True)
                            Megaphone = Nothing
                        ElseIf ActionID = GUIWindow(UIEnum.MEGAPHONE).button(3) Then

                        End If
                        If tempButton Then Exit For
                    Next
                ElseIf myButton = MOUSE.Right Then

                End If
                '//////////////////////////////////////
            Case InputType.MouseDoubleClick

        End Select
    End Sub

End Module

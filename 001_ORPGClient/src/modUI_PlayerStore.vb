' Draws the window of a store run by a player and handles clicks in it. The window shows one
' vendor's avatar, name, remaining time and five priced item slots, all kept in the shared
' PlayerStore record. DrawUI_PlayerStore reads that record on every frame. InputUI_PlayerStore
' turns clicks into actions: the owner edits the title, saves the store or takes items back, and
' any other player buys. CanOpenPlayerStore lets a save go ahead only if the map allows stores and
' no other player or NPC is on or next to the player's tile. ClearPlayerStore resets the record
' and sizes List.
Option Strict Off
Option Explicit On
Imports SFML.Graphics
Public Module modUI_PlayerStore
    ''' <summary>
    ''' This is the highest slot index, not a count. Loops run 0 To MAX_PLAYERSTORE, which gives
    ''' five slots.
    ''' </summary>
    Public Const MAX_PLAYERSTORE As Byte = 4
    Public Const MAX_PLAYERSTORE_STACK As UShort = 500
    Public Const MAX_PLAYERSTORE_SKULL As Integer = 1000000
    ''' <summary>
    ''' Base title length before GetMaxPlayerStoreTitleLength adds the profession bonus.
    ''' </summary>
    Public Const MAX_PLAYERSTORE_LENGTH As Byte = 15
    ''' <summary>
    ''' Both drawing and input use this record. Vendor is the owner's player index, and comparing it
    ''' with MyIndex chooses between owner behaviour (edit) and customer behaviour (buy).
    ''' </summary>
    Public PlayerStore As PlayerStoreRec
    Public PlayerStoreCount As Byte

    Public Sub DrawUI_PlayerStore(ByVal X As Integer, ByVal Y As Integer, Size As Vector2)
        Dim playerIndex As UShort = PlayerStore.Vendor
        Dim i As Integer, hoverIndex As SByte
        Dim XOffSet As Integer, YOffSet As Integer
        Dim itemAmount As String

        'draw background
        RenderTexture(Tex_UI(GUIWindow(UIEnum.PLAYERSTORE).pic).graphic.Texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        ' When the vendor has set no title, text 690 is shown instead.
        DrawUITitle(UIEnum.PLAYERSTORE, New Vector2(X, Y), Lang.Custom, IIf(String.IsNullOrEmpty(Player(PlayerStore.Vendor).Temp.store.Title), GetText(690), Player(playerIndex).Temp.store.Title), 4)

        ' A vendor under polymorph is drawn with the NPC walking sprite instead of the equipment
        ' paperdoll.
        If Player(playerIndex).GetPolymorph > 0 Then
            DrawNpcWalk(Player(playerIndex).GetPolymorph, New Vector2(X + 47, Y + 47), 0, False, True)
        Else
            DrawCharacterPaperdoll(Player(playerIndex).GetSprite,
                                              Player(playerIndex).GetHair,
                                              Player(playerIndex).GetHairColor,
                                              Player(playerIndex).GetPaperdoll,
                                              New Vector2(X + 49, Y + 47),
                                              Tool.none, False, 1, Player(playerIndex).GetClass)
        End If

        'player Class
        DrawClassIcon(Player(playerIndex).GetClass, New Vector2(X + 119, Y + 45))

        'name
        DrawFonte(Player(playerIndex).GetName, getColor.Lilac, X + 138, Y + 43, 0, GameWindow, False, 3, 0, 0, 1)

        'Timer Store
        DrawFonte(formatMinutes(PlayerStore.Timer), getColor.Lilac, X + 138, Y + 60, 0, GameWindow, False, 3, 0, 0, 1)

        'Calaveras
        DrawFonte(PlayerCalaveras(0).ToString("N0"), dfColor, rightAlign(PlayerCalaveras(0).ToString("N0"), X + 264, 1), Y + 97, 0, GameWindow, False, 1, 0, 0, 1)

        ' Reads List(0) through List(4), so List must hold at least five entries.
        ' ClearPlayerStore(4) or a larger size provides that.
        For i = 0 To MAX_PLAYERSTORE

            'Load Position
            XOffSet = UI_PlayerStore.IconPosition(i, New Vector2(X, Y)).x
            YOffSet = UI_PlayerStore.IconPosition(i, New Vector2(X, Y)).y

            DrawItemIcon(PlayerStore.List(i).item.id, New Vector2(XOffSet, YOffSet), dfColor, 0, Nothing, 0, Flip.Normal, False)

            ' A stack amount is printed under the icon only when value is above zero.
            If PlayerStore.List(i).item.value > 0 Then _
                DrawFonte(CStr(CUInt(PlayerStore.List(i).item.value)), dfColor, XOffSet, YOffSet + 20, 0, GameWindow, False, 5, 0, 0, 1)

            DrawFonte(GetItemName(PlayerStore.List(i).item.id, 0), GetItemColor(Item(PlayerStore.List(i).item.id).Rarity, PlayerStore.List(i).item.enhancement.upgrade), XOffSet + (32 + 8), YOffSet, 0, GameWindow, False, 5, 0, 0, 1)
            ' For a stacked item the price line starts with "1" and text 450. Prices use N0, so
            ' 1500 prints with a group separator, e.g. "1,500".
            itemAmount = IIf(PlayerStore.List(i).item.value > 0, $"1 {GetText(450)} ", "")
            DrawFonte($"{itemAmount}{PlayerStore.List(i).price.ToString("N0")} Skulls", ColorRGBA(255, 255, 255, 255), XOffSet + (32 + 8), YOffSet + 15, 0, GameWindow, False, 5, 0, 0, 1)

        Next

        'Draw tooltip if any
        hoverIndex = UI_PlayerStore.Hover(GlobalX, GlobalY)
        ' Hover returns a slot number that starts at 1, with 0 meaning no slot, hence the minus
        ' one below.
        If hoverIndex > 0 Then
            ' The tooltip is moved left by the shop window's width times ScreenZoom.
            DrawItemDescription(PlayerStore.List(hoverIndex - 1).item.id, CInt(GlobalX - (GUIWindow(UIEnum.SHOP).Width * ScreenZoom)), GlobalY, 0, PlayerStore.List(hoverIndex - 1).item.enhancement.count, PlayerStore.List(hoverIndex - 1).item.enhancement.upgrade)
        End If


        DrawFonte("1", dfColor, AlignCenter("1", X + 157, 1), Y + 375, 0, GameWindow, False, 1, 0, 0, 1)

    End Sub

    Public Function GetMaxPlayerStoreTitleLength() As Byte
        ' Example: an upgrade(3) of 2 allows 15 + 2 = 17 characters. The sum is narrowed to Byte
        ' on return.
        Return CUShort(MAX_PLAYERSTORE_LENGTH + PlayerProfession(5).upgrade(3)) 'increase max length by profession
    End Function

    Public Function GetMaxPlayerStoreStack() As Object
        ' Each level of upgrade(4) adds 50, so level 3 gives 500 + 150 = 650.
        Return MAX_PLAYERSTORE_STACK + PlayerProfession(5).upgrade(4) * 50
    End Function

    Public Function CanOpenPlayerStore() As Boolean
        Dim x As Integer, y As Integer, i As UShort

        ' Any exception is logged, and execution falls through to Return False, so a failure never
        ' allows opening.
        Try
            x = GetPlayerX(MyIndex)
            y = GetPlayerY(MyIndex)
            'Player
            If Map.PlayerStore = False Then
                CheckLogMsg(GetText(696), getColor.Red)
                Return False
            End If


            ' Another player blocks only when standing on exactly the same tile. The player's own
            ' entry is skipped.
            For Each playIndex As UShort In GetPlayerList()
                If Not playIndex = MyIndex Then
                    If ComparePosition(New Vector2(x, y), Player(playIndex).GetPosition) Then
                        CheckLogMsg(GetText(697), getColor.Red)
                        Return False
                    End If
                End If
            Next

            'Npc
            If MapNpc_HighIndex > 0 Then
                ' An NPC blocks when on the same tile or within range 1 as IsInRange judges it.
                ' Empty NPC slots (Num 0) are skipped.
                For i = 1 To MapNpc_HighIndex
                    If MapNpc(i).Num = 0 Then Continue For
                    If ComparePosition(New Vector2(x, y), MapNpc(i).Pos) Or
                    IsInRange(CUShort(1), x, y, MapNpc(i).Pos.x, MapNpc(i).Pos.y) Then
                        CheckLogMsg(GetText(697), getColor.Red)
                        Return False
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        Return False
    End Function

    Public Sub ClearPlayerStore(Optional ByVal lstSize As Byte = 0)
        ' Assigning Nothing to the structure resets every field, including Title, Vendor, Status
        ' and Timer.
        PlayerStore = Nothing
        PlayerStore.ItemListSize = lstSize
        ' ReDim to ItemListSize gives ItemListSize + 1 entries, so the default 0 leaves a single
        ' slot.
        ReDim PlayerStore.List(PlayerStore.ItemListSize)
        ' This also cancels any title edit that the title button started.
        SetPlayerStoreTitle = False
    End Sub

    Public Sub InputUI_PlayerStore(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim i As UShort, Value As Byte, freeSlot As Byte
        Dim close As Boolean

        Select Case Handle
            Case 1 'Down
                ' Handle 1 is mouse down, 2 is mouse up and 3 is a press event. Only the left
                ' button (1) acts under handles 2 and 3.
                HandleMouseDownByWindow(UIEnum.PLAYERSTORE, 50)
            Case 3 'Event - UI affects the Game not UI
                If myButton = 1 Then
                    For n As Integer = 1 To 50
                        ' Checks each of the 50 window buttons. i is then compared with button 9,
                        ' the title button.
                        HandleMouseDownByWindow(UIEnum.PLAYERSTORE, n, i)
                        Select Case i
                            Case GUIWindow(UIEnum.PLAYERSTORE).button(9) 'Title (change)
                                ' Only the owner can change the title, and only while Status is
                                ' False.
                                If PlayerStore.Vendor <> MyIndex Or PlayerStore.Status = True Then Exit Sub
                                If inString() Then Exit Sub
                                ' Marks title editing as active before the chat input opens.
                                ' ClearPlayerStore and the save path clear this flag.
                                SetPlayerStoreTitle = True
                                OpenChat()
                                Exit For
                        End Select
                    Next
                End If
            Case 2 'Up
                If myButton = 1 Then
                    ' A click on the close button ends handling here.
                    If Input_CloseButton(UIEnum.PLAYERSTORE, True) Then Exit Sub
                    'Process Pressed button
                    For n As Integer = 1 To 50
                        i = HandleMouseUpByWindow(UIEnum.PLAYERSTORE, n, close)
                        Select Case i
                            Case GUIWindow(UIEnum.PLAYERSTORE).button(3) 'Save (change)
                                If CanOpenPlayerStore() Then
                                    ' The save request is sent only if at least one of the five
                                    ' slots holds an item. An empty store sends nothing.
                                    For j As Integer = 0 To 4 'Clean up void Title, this avoid buggy title
                                        If PlayerStore.List(j).item.id > 0 Then
                                            SetPlayerStoreTitle = False
                                            Send_Button(UIEnum.PLAYERSTORE, 1, 0, Player(MyIndex).Temp.store.Title, 0)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case GUIWindow(UIEnum.PLAYERSTORE).button(4) To GUIWindow(UIEnum.PLAYERSTORE).button(8) '5 list item
                                ' Buttons 4 to 8 map to slots 0 to 4. For example, if button(4) is
                                ' 20 and i is 22, Value is 2.
                                Value = i - GUIWindow(UIEnum.PLAYERSTORE).button(4)
                                With PlayerStore.List(Value)
                                    If .item.id > 0 Then
                                        If Not (PlayerStore.Vendor = MyIndex) Then 'Buy
                                            ' A buyer who cannot cover the price is stopped before
                                            ' any request is sent. The message uses item 1's name.
                                            If .price > PlayerCalaveras(0) Then
                                                CheckLogMsg(GetText(24, GetItemName(1, 0)), getColor.Red)
                                                Exit Sub
                                            End If

                                            ' More than one unit opens amount dialog 13 for this
                                            ' slot. A single unit is bought directly with amount
                                            ' 1.
                                            If PlayerStore.List(Value).item.value > 1 Then
                                                UI_Currency.Open(13, Value, False)
                                            Else
                                                Send_Button(UIEnum.PLAYERSTORE, 2, Value, , 1)
                                            End If
                                        Else 'Edit
                                            If Map.PlayerStore = False Then
                                                CheckLogMsg(GetText(685), getColor.Red)
                                            Else
                                                If PlayerStore.Status = True Then Exit Sub
                                                ' Taking an item back needs a free inventory slot
                                                ' for its id and amount. If the result is 0, nothing
                                                ' is sent.
                                                freeSlot = InventoryFree(.item.id, .item.value, True)
                                                If freeSlot > 0 Then
                                                    Send_SetPlayerStoreItem(Value, False, freeSlot, .item.value, .price)
                                                End If
                                            End If
                                        End If

                                    End If
                                End With
                        End Select
                        ' Button scanning stops once a handler reports that the window closed.
                        If close Then Exit For
                    Next
                End If
        End Select

    End Sub

    Public Structure PlayerStoreItemListRec
        Dim InvSlot As Byte
        Dim item As clsItem.InventorySlot
        ''' <summary>
        ''' Price in skulls, checked against PlayerCalaveras(0) before a purchase.
        ''' </summary>
        Dim price As UInteger
    End Structure

    Public Structure PlayerStoreRec
        Dim Title As String
        Dim Vendor As UShort
        ''' <summary>
        ''' While True, the owner cannot change the title or take items back.
        ''' </summary>
        Dim Status As Boolean
        Dim ItemListSize As Byte
        Dim List() As PlayerStoreItemListRec
        ''' <summary>
        ''' Displayed through formatMinutes under the vendor's name.
        ''' </summary>
        Dim Timer As Integer
    End Structure

End Module

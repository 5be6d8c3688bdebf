''' <summary>
''' Keeps the client's chat history and turns it into the on-screen chat panel. New messages enter
''' through AddToChat or AddText and are pushed onto the front of the Chat array by ReOrderChat, so
''' index 1 holds the newest line and the entry at MaxChat is dropped. ChatLogic rebuilds ShowChat
''' from Chat and filters it by the selected tab (MoveChat) while the input is open. DrawChat then
''' renders ShowChat, the frame from Draw_ChatBox, the input line and the tab labels, so it only
''' shows what the latest ChatLogic call copied. OnChat, set by OpenChat and cleared by CloseChat,
''' switches every part between the expanded typing view and the collapsed, fading view.
''' </summary>
Module modUI_Chat
    Public Const MaxChatLen As Integer = 300
    Public Const MaxChatInput As Byte = 80
    Public Const MaxCurrencyLenght As Byte = 7
    Public Const MAX_CURRENCYLENGHT_PRICE As Byte = 6
    ''' <summary>
    ''' Not a constant, yet it sizes ShowChat at load, sets how many rows tall the expanded box is,
    ''' and sets how many lines DrawChat lays out per scroll position.
    ''' </summary>
    Public MAX_CHATLINES As Byte = 12
    ''' <summary>
    ''' One chat line. Tsp is the alpha the line is drawn with while the chat is closed, and OffTmr
    ''' is the fade timer value given at insertion. Megaphone carries an item whose description is
    ''' shown as a tooltip when the cursor is over the line.
    ''' </summary>
    Public Structure ChatRec
        Dim Text As String
        Dim Type As Byte ' 0 = GAME; 1 = GLOBAL; 2 = COMBAT; 3 = GUILD, 4 = PARTY; 5 = TRADE; 6 = WHISPER
        Dim Color As SFML.Graphics.Color
        Dim Space As Byte
        Dim OffTmr As Long
        Dim Tsp As Single
        Dim Megaphone As clsItem.InventorySlot
        Dim MultiLine As Boolean
    End Structure

    Public Structure ChatBubbleRec
        Dim Msg As String
        Dim Colour As SFML.Graphics.Color
        Dim Target As UShort
        Dim TargetType As Byte
        Dim Timer As Long
        Dim duration As Integer
        Dim Active As Boolean
        Dim pos As Vector2
        Dim tName As String
    End Structure

    ''' <summary>
    ''' Message history used from index 1 (newest) to MaxChat (oldest). ReOrderChat never writes
    ''' index 0.
    ''' </summary>
    Public Chat(400) As ChatRec
    ''' <summary>
    ''' Filtered copy of Chat that DrawChat reads. ChatLogic re-dimensions it to MaxChat on every
    ''' call, so this declared size only matters before the first call.
    ''' </summary>
    Public ShowChat(MAX_CHATLINES) As ChatRec
    Public chatBubble(255) As ChatBubbleRec
    Public ChatTextHeight As Long
    Public Const MaxChat As UShort = 400
    ''' <summary>
    ''' The selected chat tab. It is compared both with ChatMod values and with the numbers 0 to 6
    ''' used as line types, and it filters ChatLogic and highlights a label in DrawChat.
    ''' </summary>
    Public MoveChat As Byte
    ''' <summary>
    ''' When set, OpenChat switches to the Map tab and prefills the input with the player's store
    ''' title instead of a message.
    ''' </summary>
    Public SetPlayerStoreTitle As Boolean
    Public chatBubbleIndex As UShort

    ''' <summary>
    ''' Entry point for a single, already wrapped line. Null or empty text is dropped, and a color
    ''' equal to Nothing falls back to dfColor before the line is pushed as the newest entry.
    ''' </summary>
    Public Sub AddText(ByVal Msg As String, Optional ByVal gColor As SFML.Graphics.Color = Nothing, Optional ByVal invItem As clsItem.InventorySlot = Nothing, Optional ByVal IsMultiLine As Boolean = False, Optional ByVal chatType As Byte = 0)
        If String.IsNullOrEmpty(Msg) Then Exit Sub

        ReOrderChat(Msg, IIf(gColor = Nothing, dfColor, gColor), False, invItem, IsMultiLine, chatType)
    End Sub

    ''' <summary>
    ''' Shifts every entry one slot older, walking from MaxChat - 1 down to 1 so each slot is read
    ''' before it is overwritten. The entry in Chat(MaxChat) is lost. Walking upward instead would
    ''' copy Chat(1) over the whole array.
    ''' </summary>
    Public Sub ReOrderChat(ByVal nText As String, ByVal nColor As SFML.Graphics.Color, ByVal Space As Boolean, Optional ByVal invItem As clsItem.InventorySlot = Nothing, Optional ByVal IsMultiLine As Boolean = False, Optional ByVal chatType As Byte = 0)
        Dim i As Integer
        For i = MaxChat - 1 To 1 Step -1
            Chat(i + 1).Type = Chat(i).Type
            Chat(i + 1).Text = Chat(i).Text
            Chat(i + 1).Color = Chat(i).Color
            Chat(i + 1).OffTmr = Chat(i).OffTmr
            Chat(i + 1).Tsp = Chat(i).Tsp
            Chat(i + 1).Megaphone = Chat(i).Megaphone
            Chat(i + 1).MultiLine = Chat(i).MultiLine
            Chat(i + 1).Space = Chat(i).Space
        Next

        ' Fills the freed slot 1 with the new line.
        With Chat(1)
            .Type = chatType
            .Text = nText
            .Color = nColor
            Select Case chatType
                Case 2 ' // combat? no fade. enuf said
                    .OffTmr = 0
                    .Tsp = 0
                ' Other types start fully opaque (Tsp 255). A yellow Game line that meets the
                ' condition below gets a timer of 300 instead of 200.
                Case Else
                    If (chatType = ChatMod.Game And
                      Not IsNothing(Megaphone) And
                      CompareColor(.Color, getColor.Yellow)) Then
                        .OffTmr = 300
                    Else
                        .OffTmr = 200
                    End If
                    .Tsp = 255
            End Select
            .Megaphone = invItem
            .MultiLine = IsMultiLine
            ' AddText only ever passes False here, which is stored as 0.
            .Space = CByte(Space)
        End With
    End Sub

    ''' <summary>
    ''' Below resolution option 7 the font scales with the chat width. For example, a width term of
    ''' 300 pixels gives Int(300 * 0.036) = 10. Other resolutions use a fixed size of 14.
    ''' </summary>
    Public Function GetChatFontSize() As Integer
        Select Case Options.Resolution
            Case Is < 7
                Return CInt(Int((getScreenPositionX(2, 0, True) - Percentage(ScreenWidth, 8)) * 0.036))
        End Select
        Return 14
    End Function

    ''' <summary>
    ''' Returns the base Y that DrawChat stacks lines up from, and reports the font size through
    ''' fontSize. The base is raised when eight rows of ChatTextHeight + 6 exceed 120 pixels.
    ''' Example: ChatTextHeight 14 gives 8 * 20 = 160, so Y moves up by (160 - 120) / 4 = 10. With
    ''' ChatTextHeight 9 or less, Y comes back unchanged.
    ''' </summary>
    Public Function GetChatHeight(ByVal Y As Integer, ByRef fontSize As Byte) As Object
        Dim sngValue As Object

        sngValue = Y
        fontSize = GetChatFontSize()

        Dim nHeight As Integer = 8 * (ChatTextHeight + 6)

        If nHeight > 120 Then sngValue = Y - (nHeight - 120) / 4

        GetChatHeight = sngValue
    End Function

    ''' <summary>
    ''' Uses the same width rule as GetChatFontSize: narrow resolutions derive the width from the
    ''' screen, and others use the chat window's own width. Draw_ChatBox and the fade test in
    ''' DrawChat both rely on it.
    ''' </summary>
    Public Function GetChatWidth() As Object
        Select Case Options.Resolution
            Case Is < 7
                Return getScreenPositionX(2, 0, True) - Percentage(ScreenWidth, 8)
        End Select
        Return GUIWindow(UIEnum.CHAT).Width
    End Function

    ''' <summary>
    ''' Rebuilds ShowChat from Chat, newest first. It stops at the first empty entry, since
    ''' ReOrderChat keeps filled entries contiguous from index 1.
    ''' </summary>
    Sub ChatLogic()
        ' Chats
        Dim i, ii As Integer
        Dim canShow As Boolean

        Try
            ReDim ShowChat(MaxChat)
            For i = 1 To MaxChat

                If String.IsNullOrEmpty(Chat(i).Text) Then Exit For

                With Chat(i)
                    canShow = False
                    ' While typing, only lines that match the selected tab pass. With the input
                    ' closed every line passes, and DrawChat handles the fading.
                    If OnChat Then
                        Select Case MoveChat
                            ' On the Map or Game tab, type 1 lines always show, and type 0 lines
                            ' show only when MoveChat is 0. Tabs 2 to 6 show their own type only,
                            ' and any other value shows everything.
                            Case ChatMod.Map, ChatMod.Game
                                If .Type = 0 Then
                                    If MoveChat = 0 Then
                                        canShow = True
                                    End If
                                ElseIf .Type = 1 Then
                                    canShow = True
                                End If
                            Case 2 To 6
                                If .Type = MoveChat Then
                                    canShow = True
                                End If
                            Case Else
                                canShow = True
                        End Select
                    Else
                        canShow = True
                    End If
                    If canShow Then
                        ' ii counts the kept lines, so ShowChat stays packed from index 1 no
                        ' matter how many Chat entries were filtered out.
                        ii += 1
                        ShowChat(ii).Type = .Type
                        ShowChat(ii).Text = .Text
                        ShowChat(ii).Space = .Space
                        ShowChat(ii).OffTmr = .OffTmr
                        ShowChat(ii).Color = .Color
                        ShowChat(ii).MultiLine = .MultiLine
                        ShowChat(ii).Tsp = .Tsp
                        ' The item is copied field by field into a freshly dimensioned six-slot
                        ' upgrade array, so the shown copy does not share that array with the
                        ' history entry. An entry without an item id has its Megaphone reset in
                        ' Chat itself.
                        If .Megaphone.id > 0 Then
                            ShowChat(ii).Megaphone.id = .Megaphone.id
                            ShowChat(ii).Megaphone.value = .Megaphone.value
                            ShowChat(ii).Megaphone.enhancement.count = .Megaphone.enhancement.count
                            If .Megaphone.enhancement.count > 0 Then
                                ReDim ShowChat(ii).Megaphone.enhancement.upgrade(5)
                                For i1 As Integer = 0 To 5
                                    ShowChat(ii).Megaphone.enhancement.upgrade(i1) = .Megaphone.enhancement.upgrade(i1)
                                Next
                            End If
                        Else
                            .Megaphone = Nothing
                        End If
                    End If
                End With
            Next i
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the text with the name, wraps it to the chat width minus 14 pixels, and adds at
    ''' most two history lines, optionally with an overhead bubble.
    ''' </summary>
    Public Sub AddToChat(ByVal playerName As String, ByVal playerText As String, ByVal Color As SFML.Graphics.Color, Optional ByVal BubbleTarget As Integer = 0, Optional ByVal invItem As clsItem.InventorySlot = Nothing, Optional chatType As Byte = 0)
        Try
            Dim sLine As String
            Dim sRem As String = ""
            Dim lConvert As Integer
            Dim addingLine As Byte
            Dim uiChat = GetUISize(UIEnum.CHAT)

            lConvert = uiChat.x - 14

            sLine = WrapChat(String.Format("{0}{1}", playerName, playerText), lConvert, sRem, addingLine, GetChatFontSize())

            ' If WrapChat reports more than one extra line, the whole message is discarded,
            ' together with its bubble and combat signal.
            If addingLine > 1 Then Exit Sub

            ' The first line goes in before the remainder, so the remainder becomes Chat(1) and is
            ' drawn one row beneath it, flagged MultiLine.
            AddText(sLine, Color, invItem, False, chatType)

            If addingLine > 0 Then
                If Not String.IsNullOrEmpty(sRem) Then AddText(LTrim(sRem), Color, invItem, True, chatType)
            End If

            ' A bubble appears only for a positive target, and never for Buddies or Trade
            ' messages.
            If BubbleTarget > 0 Then
                If (chatType = ChatMod.Buddies) Or (chatType = ChatMod.Trade) Then Exit Sub
                AddChatBubble(BubbleTarget, TargetType.Player, playerText, getColor.Black, New Vector2(0, 0), 5)
            End If

            ' Marks the combat tab for blinking in DrawChat when a combat message arrives while
            ' another tab is selected.
            If chatType = ChatMod.Combat And Not MoveChat = ChatMod.Combat Then signalChatCombat = True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the chat frame from slices of the chat window texture. It uses 2-pixel corners,
    ''' 17-pixel top and bottom rows, and a top strip stretched from the single texture column at
    ''' 281. When expanded, it also draws a stretched center.
    ''' </summary>
    Sub Draw_ChatBox(ByVal X As Integer, ByVal Y As Integer, ByVal Colour As SFML.Graphics.Color)
        Dim top_win As Integer
        Dim left_win As Integer
        Dim fourth_win_lines As Integer, fourth_win_left As Integer
        Dim second_win_goal As Integer
        Dim newLine As Boolean = True

        ' second_win_goal is the texture width used to find the right-edge slices, fourth_win_left
        ' is the window height, and fourth_win_lines is the on-screen width from GetChatWidth.
        second_win_goal = GUIWindow(UIEnum.CHAT).Width
        fourth_win_left = GUIWindow(UIEnum.CHAT).Height
        left_win = getScreenPositionX(2, 0, False)
        fourth_win_lines = GetChatWidth()

        Dim fontSize As Integer = GetChatFontSize()

        ' newLine is True, so the first case is the open chat. The closed chat gets only a top
        ' bar, shifted down.
        Select Case OnChat
            Case newLine
                ' top_win is the height of MAX_CHATLINES rows plus 4. With a 14-pixel "W" and 12
                ' lines it is 12 * 20 + 4 = 244, and the box's top is placed that far above the
                ' bottom rows.
                top_win = (MAX_CHATLINES * (GetTextHeight("W", fontSize, 1) + 6)) + 4

                ' top left
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X, Y + fourth_win_left - 34 - top_win, 0, 0, 2, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' top center
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + 2, Y + fourth_win_left - 34 - top_win, 281, 0, fourth_win_lines - 4, 17, 1, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' top right
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + fourth_win_lines - 2, Y + fourth_win_left - 34 - top_win, second_win_goal - 2, 0, 2, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' center
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X, Y + 17 + fourth_win_left - 34 - top_win, 0, 17, fourth_win_lines, top_win, fourth_win_lines, fourth_win_left - 34, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' bottom left
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X, Y + fourth_win_left - 17, 0, fourth_win_left - 17, 2, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' bottom center
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + 2, Y + fourth_win_left - 17, 2, fourth_win_left - 17, fourth_win_lines - 4, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)

                ' bottom right
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + fourth_win_lines - 2, Y + fourth_win_left - 17, second_win_goal - 18, fourth_win_left - 17, 2, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)
            Case Else
                ' This is the same 136-pixel shift DrawChat applies before placing lines, so the
                ' collapsed bar lines up with the text.
                Y += 136
                ' top left
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X, Y + 18, 0, 0, 2, 17, 2, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' top center
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + 2, Y + 18, 281, 0, fourth_win_lines - 4 + 1, 17, 1, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' top left
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X, Y + 18, 0, 0, 281, 17, 281, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' top right
                RenderTexture(Tex_UI(GUIWindow(UIEnum.CHAT).pic).graphic.texture, X + fourth_win_lines - 1, Y + 18, second_win_goal - 1, 0, 1, 17, 1, 17, Colour, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End Select
    End Sub

    ''' <summary>
    ''' Renders the chat panel each frame from ShowChat, using OnChat to choose between solid
    ''' expanded drawing and faded collapsed drawing.
    ''' </summary>
    Public Sub DrawChat()
        Dim newLine As Boolean = True
        Dim i As Integer, x As Integer, y As Integer, w As Integer, h As Integer, linestoShow As Integer, tmpText As String = ""
        Dim tmpChat As ChatRec()
        Dim tmpColor As SFML.Graphics.Color
        Dim tmpAlpha As Byte
        Dim nOffset As UShort
        Dim toolTipTarget As Byte

        ReDim tmpChat(MAX_CHATLINES)
        Try
            x = getScreenPositionX(UIEnum.CHAT, 0, False)
            y = getScreenPositionY(UIEnum.CHAT, 0, False)
            w = GUIWindow(UIEnum.CHAT).Width
            h = GUIWindow(UIEnum.CHAT).Height

            ' While closed, the panel drops to alpha 50 whenever the player's on-screen position
            ' falls inside the chat area near the screen bottom, so the player stays visible.
            If OnChat Then
                tmpColor = dfColor
                tmpAlpha = 255
            Else
                Dim chatX As Integer = GetPlayerX(MyIndex) * (32 * GameZoom) - TileView.left * (32 * GameZoom) - Camera.Left
                Dim chatY As Integer = GetPlayerY(MyIndex) * (32 * GameZoom) - TileView.top * (32 * GameZoom) - Camera.Top

                If chatX >= 0 And chatX <= 0 + GetChatWidth() And
                    ((chatY >= ScreenHeight - 40 And chatY <= y + (ScreenHeight - 40))) Then
                    tmpColor = ColorRGBA(255, 255, 255, 50)
                    tmpAlpha = 50
                Else
                    tmpColor = dfColor
                    tmpAlpha = 255
                End If
            End If

            Draw_ChatBox(x, y, tmpColor)
            y += 136

            For i = 1 To MaxChat
                With ShowChat(i)
                    If i > UI_Chat.Scroll - (i - UI_Chat.Scroll) - 2 And i < UI_Chat.Scroll + MAX_CHATLINES Then
                        tmpText = .Text
                        linestoShow = GetChatHeight(y, CByte(GetChatFontSize())) - ((i - nOffset - UI_Chat.Scroll) * (ChatTextHeight + 6))
                        Select Case OnChat
                            Case False
                                ' Closed chat draws only lines whose Tsp is still above zero,
                                ' using Tsp as the alpha. Lines of type 2 start at 0, so they
                                ' never show here.
                                If .Tsp > 0 Then
                                    DrawText(1, tmpText, New Vector2(x + 2, linestoShow), ColorRGBA(.Color.R, .Color.G, .Color.B, CLng(.Tsp)), GameWindow, 3, 0, GetChatFontSize)
                                    If Not IsNothing(.Megaphone) Then
                                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x + 2, linestoShow + 2), New Vector2(CInt(GetTextWidth(tmpText, GetChatFontSize, 1)), CInt(ChatTextHeight + 6)), False) Then
                                            toolTipTarget = i
                                        End If
                                    End If
                                Else
                                    nOffset += 1
                                End If
                            Case newLine
                                DrawText(1, tmpText, New Vector2(x + 2, linestoShow), .Color, GameWindow, 0, 0, GetChatFontSize)
                        End Select
                        ' Item tooltips are hit-tested against the line's text rectangle at the
                        ' cursor position, and the last matching line wins.
                        If OnChat = True Or (OnChat = False And .OffTmr <> 0 And .Tsp > 0) Then
                            If .Megaphone.id > 0 Then
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x + 2, linestoShow + 2), New Vector2(CInt(GetTextWidth(tmpText, GetChatFontSize, 1)), CInt(ChatTextHeight + 6)), False) Then
                                    toolTipTarget = i
                                End If
                            End If
                        End If
                    ElseIf OnChat = False And .OffTmr = 0 Then
                        Exit For
                    End If
                End With
            Next i
            If OnChat Then
                Dim dialogueText As String = ""

                If Not IsNothing(sDialogue) Then
                    ' If the input is wider than the window minus 22 pixels at size 16, leading
                    ' characters are dropped one at a time until the tail fits, so the end being
                    ' typed stays visible.
                    If GetTextWidth(sDialogue, 16, 1) > GetUISize(UIEnum.CHAT).x - 22 Then

                        Dim lineLen As Integer = Len(sDialogue)

                        For i = 1 To lineLen
                            w = CInt(GetTextWidth(sDialogue.Remove(0, i), 16, 1))
                            If w < GetUISize(UIEnum.CHAT).x - 22 Then
                                dialogueText = sDialogue.Remove(0, i)
                                Exit For
                            End If
                        Next i
                    Else
                        dialogueText = sDialogue
                    End If
                Else
                    dialogueText = sDialogue
                End If

                ' chatShowLine is appended as the caret. The tab blinking below also depends on
                ' whether it currently equals "|".
                DrawText(1, String.Format("{0}{1}", dialogueText, chatShowLine), New Vector2(x + 3, y + 15), SFML.Graphics.Color.White, GameWindow, 0, 0, 16)
            End If
            If OnChat Then DrawButtonByWindow(UIEnum.CHAT, 50, 255)

            ' Moves y down to the expanded box's lower edge, mirroring the top_win height from
            ' Draw_ChatBox.
            y += (h - 34 - ((MAX_CHATLINES * (ChatTextHeight + 6)) + 4))
            ' Draws the seven tab labels at fixed x offsets. The selected tab is green and the
            ' others are white at the panel's alpha. A tab with a pending signal alternates
            ' between red and dfColor as chatShowLine changes.
            For i = 0 To 6
                If MoveChat = i Then
                    tmpColor = ColorRGBA(0, 255, 0, 255)
                Else
                    tmpColor = ColorRGBA(255, 255, 255, tmpAlpha)
                End If
                Select Case i
                    Case ChatMod.Map
                        ' Labels sit 141 pixels above that row while the chat is open, or 25
                        ' pixels above the screen bottom while it is closed.
                        DrawFonte("GENERAL", tmpColor, x + 5, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Game
                        DrawFonte("GLOBAL", tmpColor, x + 48, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Combat
                        If Not MoveChat = i And signalChatCombat Then tmpColor = IIf(chatShowLine = "|", dfColor, ColorRGBA(255, 0, 0, 255))
                        DrawFonte("COMBAT", tmpColor, x + 87, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Buddies
                        If Not MoveChat = i And signalChatParty Then tmpColor = IIf(chatShowLine = "|", dfColor, ColorRGBA(255, 0, 0, 255))
                        DrawFonte("BUDDIES", tmpColor, x + 128, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Party
                        If Not MoveChat = i And signalChatParty Then tmpColor = IIf(chatShowLine = "|", dfColor, ColorRGBA(255, 0, 0, 255))
                        DrawFonte("PARTY", tmpColor, x + 170, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Trade
                        If Not MoveChat = i And signalChatTrade Then tmpColor = IIf(chatShowLine = "|", dfColor, ColorRGBA(255, 0, 0, 255))
                        DrawFonte("TRADE", tmpColor, x + 209, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                    Case ChatMod.Private
                        If Not MoveChat = i And signalChatWhisper Then tmpColor = IIf(chatShowLine = "|", dfColor, ColorRGBA(255, 0, 0, 255))
                        DrawFonte("WHISPER", tmpColor, x + 245, IIf(OnChat, y - 141, ScreenHeight - 25), 0, GameWindow, False, 8, 0, 0, 1)
                End Select
            Next

            ' The tooltip is drawn in screen view. The cursor coordinates plus 16 are divided by
            ' ScreenZoom, and the box is lifted by its own height so it opens above the cursor.
            ' The game view is restored afterwards.
            If toolTipTarget > 0 Then
                SetGameView(True, ScreenZoom)
                Dim locX As Integer = CInt((GlobalX + 16) / ScreenZoom)
                Dim locY As Integer = CInt((GlobalY + 16) / ScreenZoom)
                DrawItemDescription(ShowChat(toolTipTarget).Megaphone.id, locX, locY - GetItemDescHeight(ShowChat(toolTipTarget).Megaphone.id), 0, ShowChat(toolTipTarget).Megaphone.enhancement.count, ShowChat(toolTipTarget).Megaphone.enhancement.upgrade)
                SetGameView(False, ScreenZoom)
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps UnicodeText and sDialogue in step, since sDialogue is what DrawChat shows as the input
    ''' line.
    ''' </summary>
    Public Sub SetChat(ByVal Text As String)
        UnicodeText = Text
        sDialogue = UnicodeText
    End Sub

    ''' <summary>
    ''' Puts the chat into typing mode, which also turns on the tab filtering in ChatLogic.
    ''' </summary>
    Public Sub OpenChat()
        OnChat = True
        If SetPlayerStoreTitle Then
            MoveChat = ChatMod.Map
            ' An empty store title is replaced by a default prefill.
            If String.IsNullOrEmpty(Player(MyIndex).Temp.store.Title) Then
                SetChat("My Store")
            Else
                SetChat(Player(MyIndex).Temp.store.Title)
            End If
        Else
            ' On the whisper tab, the input starts with "!" followed by the current whisper name.
            If MoveChat = ChatMod.Private Then
                UnicodeText = String.Format("!{0}", PlayerWhisper)
                sDialogue = UnicodeText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears both input buffers before returning DrawChat and ChatLogic to the collapsed,
    ''' unfiltered mode.
    ''' </summary>
    Public Sub CloseChat()
        sDialogue = Nothing
        UnicodeText = Nothing
        OnChat = False
    End Sub

End Module

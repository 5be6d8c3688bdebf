''' <summary>
''' Draws the two-sided trade window: both characters and names, each side's accepted state, skull
''' currency amounts after a tiered fee, and two 4x3 grids of offered items, plus item tooltips and
''' Accept/Decline input. The local offer's num holds an inventory slot that GetInvItemNum turns
''' into an item number, while the partner's offer holds item numbers directly, so every reader
''' treats the two arrays differently. MyTradeStatus and TargetTradeStatus grey out a side once it
''' has accepted. ClearTrade resets both offers, the flags and the skull amounts. Drawing uses
''' unzoomed coordinates, and IsTradeItem uses the zoomed screen equivalent.
''' </summary>
Module modUI_Trade
    'GUI
    Public MyTradeStatus As Boolean
    Public TargetTradeStatus As Boolean
    
    ''' <summary>
    ''' Item grid layout in unzoomed pixels: 4 columns by 3 rows (TradeFiles) of 32-pixel icons,
    ''' spaced 4 apart horizontally and 6 apart vertically. This gives the 36 and 38 pixel pitch
    ''' used in DrawUI_Trade.
    ''' </summary>
    Public Const TradeTop As Byte = 140
    Public Const TradeLeft As Byte = 26
    Public Const TradeTargetTop As Byte = 140
    Public Const TradeTargetLeft As Byte = 193
    Public Const TradeOffsetY As Byte = 6
    Public Const TradeOffsetX As Byte = 4
    Public Const TradeColumns As Byte = 4
    Public Const TradeFiles As Byte = 3
    Public MaxTrade As Byte = 12
    Public Sub DrawUI_Trade(X As Integer, Y As Integer, Size As Vector2)
        If Not InTrade Then Exit Sub
        
        Dim Pic As Integer
        Dim SkullFee As Integer
        Dim percentFee As Byte
        
        RenderTexture(Tex_UI(GUIWindow(UIEnum.TRADE).pic).graphic.Texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow)
        
        DrawUITitle(UIEnum.TRADE, New Vector2(X, Y))
        Dim i As Integer = MyIndex
        
        With Player(i)
            NewDrawPlayerCharacter(New Vector2(X + 64, Y + 40), .GetSprite, .GetClass, .hair, .HairTint, .equipment.normal.Clone, .CashEquipment.Clone, EquipmentType.freemium, i)
            RenderTexture(Tex_UI(150).graphic.Texture, X + 100, Y + 40, IIf(MyTradeStatus, 32, 64), 0, 32, 32, 32, 32, dfColor, GameWindow)
        End With
        
        
        i = FindPlayer(Tradername)
        With Player(i)
            NewDrawPlayerCharacter(New Vector2(X + 232, Y + 40), .GetSprite, .GetClass, .hair, .HairTint, .equipment.normal.Clone, .CashEquipment.Clone, EquipmentType.freemium, i)
            RenderTexture(Tex_UI(150).graphic.Texture, X + 266, Y + 40, IIf(TargetTradeStatus, 32, 64), 0, 32, 32, 32, 32, dfColor, GameWindow)
        End With
        
        DrawFonte(Player(MyIndex).GetName, dfColor, AlignCenter(Player(MyIndex).GetName, X + 99, 1), Y + 110, 0, GameWindow, False, 1)
        DrawFonte(Tradername, dfColor, AlignCenter(Tradername, X + 266, 1), Y + 110, 0, GameWindow, False, 1)
        
        If MyTradeStatus Then
            RenderTexture(Tex_White, X + 41, Y + 255, 0, 0, 125, 14, 32, 125, ColorRGBA(128, 128, 128, 100), GameWindow)
            RenderTexture(Tex_White, X + 41, Y + 275, 0, 0, 125, 14, 32, 125, ColorRGBA(128, 128, 128, 100), GameWindow)
        End If
        Dim s As String
        ' Each skull type shows the offered amount minus its fee, right-aligned, with rows 20
        ' pixels apart. GetTradeFee also hands back the tier percentage through percentFee, which
        ' is printed beside the amount when it is non-zero.
        For k As MySkulls = 0 To MySkulls.Hardcore
            SkullFee = GetTradeFee(tradeYourSkull(k), percentFee)
            s = $"{tradeYourSkull(k) - SkullFee}"
            DrawFonte(s, dfColor, rightAlign(s, X + 167, 1), Y + 253 + (k * 20), 0, GameWindow, False, 1)
            If percentFee > 0 Then DrawFonte($"{percentFee}%", dfColor, X + 47, Y + 256 + (k * 20), 0, GameWindow, False, 8)
        Next
        If TargetTradeStatus Then
            RenderTexture(Tex_White, X + 207, Y + 255, 0, 0, 125, 14, 32, 125, ColorRGBA(128, 128, 128, 100), GameWindow)
            RenderTexture(Tex_White, X + 207, Y + 275, 0, 0, 125, 14, 32, 125, ColorRGBA(128, 128, 128, 100), GameWindow)
        End If
        For k As MySkulls = 0 To MySkulls.Hardcore
            SkullFee = GetTradeFee(tradeTheirSkull(k), percentFee)
            s = $"{tradeTheirSkull(k) - GetTradeFee(tradeTheirSkull(k), percentFee)}"
            DrawFonte(s, dfColor, rightAlign(s, X + 334, 1), Y + 253 + (k * 20), 0, GameWindow, False, 1)
            If percentFee > 0 Then DrawFonte($"{percentFee}%", dfColor, X + 214, Y + 256 + (k * 20), 0, GameWindow, False, 8)
        Next
        
        'INVENTORY
        
        Dim itemnum As Integer
        Dim currency As Long
        Dim tradeX, tradeY As Integer
        
        ' Cell i sits at row (i-1)\4 and column (i-1) Mod 4, so cell 6 is drawn at (X+62, Y+178).
        ' The local offer's num is an inventory slot, so it is converted to an item number first.
        For i = 1 To MaxTrade
            tradeY = Y + 140 + (38 * ((i - 1) \ 4))
            tradeX = X + 26 + (36 * ((i - 1) Mod 4))
            
            ' Only draw pic if exists
            itemnum = GetInvItemNum(TradeYourOffer(i).num)
            If itemnum > 0 And itemnum <= 2000 Then
                Pic = Item(itemnum).Pic
                If Pic > 0 And Pic <= GraphicFiles(MyTexture.item).Max Then
                    RenderTexture(Tex_UI(18).graphic.Texture, tradeX, tradeY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                    DrawItemIcon(CUShort(itemnum), New Vector2(tradeX, tradeY))
                    
                    If TradeYourOffer(i).value > 1 Then
                        currency = CLng( TradeYourOffer(i).value.ToString)
                        DrawFonte(ConvertCurrency(currency), dfColor, tradeX - 1, tradeY + 21, 0, GameWindow, False, 1)
                    End If
                End If
            End If
            ' The grey overlay covers every cell of an accepted side, including empty ones.
            If MyTradeStatus Then RenderTexture(Tex_White, tradeX, tradeY, 0, 0, 32, 32, 32, 32, ColorRGBA(128, 128, 128, 100), GameWindow)
        Next
        
        'INVENTORY
        For i = 1 To MaxTrade
            ' The partner's offer already holds item numbers, so no inventory lookup is done here.
            itemnum = TradeTheirOffer(i).num
            tradeY = Y + 140 + (38 * ((i - 1) \ 4))
            tradeX = X + 193 + (36 * ((i - 1) Mod 4))
            
            ' Only draw pic if exists
            If itemnum > 0 And itemnum <= 2000 Then
                Pic = Item(itemnum).Pic
                If Pic > 0 And Pic <= GraphicFiles(MyTexture.item).Max Then
                    RenderTexture(Tex_UI(18).graphic.Texture, tradeX, tradeY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                    DrawItemIcon(CUShort(itemnum), New Vector2(tradeX, tradeY))
                    
                    If TradeTheirOffer(i).value > 1 Then
                        currency = CLng( TradeTheirOffer(i).value.ToString)
                        DrawFonte(ConvertCurrency(currency), dfColor, tradeX - 1, tradeY + 21, 0, GameWindow, False, 1)
                    End If
                    
                End If
            End If
            If TargetTradeStatus Then RenderTexture(Tex_White, tradeX, tradeY, 0, 0, 32, 32, 32, 32, ColorRGBA(128, 128, 128, 100), GameWindow)
        Next
    End Sub
    
    
    ''' <summary>
    ''' Shows a tooltip for the hovered offer cell only while the trade window is visible and
    ''' focused and a trade is running. The local grid is checked first. The tooltip is placed 16
    ''' pixels right of and below the cursor, then divided by the zoom into unzoomed units.
    ''' </summary>
    Public Sub DrawTradeItemDesc()
        Dim tradeX As Integer, tradeY As Integer
        Dim tradeNUM As Byte
        
        If Not GUIWindow(UIEnum.TRADE).Visible Or ClickOnGui <> UIEnum.TRADE Or Not InTrade Then Exit Sub
        
        tradeX = (GlobalX + 16) / ScreenZoom
        tradeY = (GlobalY + 16) / ScreenZoom
        
        tradeNUM = IsTradeItem(GlobalX, GlobalY, True)
        If tradeNUM > 0 Then
            DrawItemDescription(GetInvItemNum(CUShort(TradeYourOffer(tradeNUM).num)), tradeX, tradeY, 0, TradeYourOffer(tradeNUM).slot, TradeYourOffer(tradeNUM).StatToUpgrade())
        Else
            tradeNUM = IsTradeItem(GlobalX, GlobalY, False)
            If tradeNUM > 0 Then DrawItemDescription(TradeTheirOffer(tradeNUM).num, tradeX, tradeY, 0, TradeTheirOffer(tradeNUM).slot, TradeTheirOffer(tradeNUM).StatToUpgrade())
        End If
    End Sub
    ''' <summary>
    ''' Picks a fee tier from the amount and returns Percentage(Amount, Percent), also handing the
    ''' percentage back through Percent for display. Under 5000 is 0%, 5000-19999 is 1%, 20000-49999
    ''' is 2%, 50000-99999 is 3%, and 100000 or more is 4%. For example, 25000 sets Percent to 2.
    ''' </summary>
    Public Function GetTradeFee(ByVal Amount As Long, ByRef Percent As Byte) As Integer
        If Amount >= 5000 And Amount < 20000 Then
            Percent = 1
        ElseIf Amount >= 20000 And Amount < 50000 Then
            Percent = 2
        ElseIf Amount >= 50000 And Amount < 100000 Then
            Percent = 3
        ElseIf Amount >= 100000 Then
            Percent = 4
        Else
            Percent = 0
        End If
    
        GetTradeFee = Percentage(Amount, Percent)
    End Function
    Public Sub ClearTrade()
        Dim i As Integer
        
        MyTradeStatus = False
        TargetTradeStatus = False
        ' Each entry is reset and given a fresh six-element stat array (indices 0 to 5), so later
        ' code can index stat.
        For i = 0 To MaxTrade
            TradeYourOffer(i) = Nothing
            ReDim TradeYourOffer(i).stat(5)
            
            TradeTheirOffer(i) = Nothing
            ReDim TradeTheirOffer(i).stat(5)
        Next
        
        For i = 0 To 1
            tradeYourSkull(i) = 0
            tradeTheirSkull(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Returns the index of the occupied offer cell under the cursor on the chosen side, or 0 if
    ''' there is none. Cell corners are rebuilt in zoomed screen space with the same 36/38 pitch
    ''' used for drawing. The X and Y parameters are overwritten with each corner, and the hit test
    ''' itself uses GlobalX and GlobalY.
    ''' </summary>
    Private Function IsTradeItem(ByVal X As Single, ByVal Y As Single, ByVal Yours As Boolean) As Long
        Dim i As Integer
        Dim tradeNUM As Integer
        Dim TradeX As Integer, TradeY As Integer
        
        For i = 1 To MaxTrade
            If Yours Then
                tradeNUM = TradeYourOffer(i).num
            Else
                tradeNUM = TradeTheirOffer(i).num
            End If

            If tradeNUM > 0 And tradeNUM <= 2000 Then
                With GUIWindow(UIEnum.TRADE)
                    TradeX = IIf(Yours, TradeLeft, TradeTargetLeft)
                    ' Both sides share the same top edge, so either branch gives TradeTop.
                    TradeY = IIf(Yours, TradeTop, TradeTop)
                    X = GetUIPos(UIEnum.TRADE).X + TradeX * ScreenZoom + ((TradeOffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod TradeColumns)
                    Y = GetUIPos(UIEnum.TRADE).Y + TradeY * ScreenZoom + ((TradeOffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ TradeColumns)
                End With
                
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then
                    Return i
                End If
            End If
        Next
        
        IsTradeItem = 0
    End Function
    ''' <summary>
    ''' handle 1 is mouse-down, where the window's own handler may consume the press. handle 2 is
    ''' mouse-up, where a left release is matched against the window's buttons.
    ''' </summary>
    Public Sub Input_Trade(myButton As Byte, handle As Byte)
        Dim Tradeclick As Integer
        Dim click As Boolean
        
        If Not InTrade Then Exit Sub
        
        Select Case handle
            Case 1
                If HandleMouseDownByWindow(UIEnum.TRADE) Then Exit Sub
                Select Case myButton
                    Case 1
                        
                    Case 2
                        
                End Select
            Case 2
                If myButton = 1 Then
                    ' Make sure we actually clicked on something
                    For i As Integer = 1 To 50
                        Tradeclick = HandleMouseUpByWindow(UIEnum.TRADE, i, click)
                        Select Case Tradeclick
                            Case GUIWindow(UIEnum.TRADE).button(1)
                                AcceptTrade()
                            Case GUIWindow(UIEnum.TRADE).button(2)
                                DeclineTrade()
                        End Select
                        If click Then Exit For
                    Next
                    
                End If
        End Select
    End Sub
    
End Module

' Draws the in-game HUD and world overlays onto GameWindow through RenderTexture: the HP, MP and
' experience bars, the party bar, the mouse cursor, chat bubbles, target and hover markers, fog
' with day/night darkening, item pickup animations and weather particles. DrawGUIBars draws the
' bar window and calls drawBarByVital once per bar. DrawChatBubble works out where a bubble sits
' and hands the drawing to DrawBubbleChot. DrawTarget and DrawHover turn map pixel coordinates
' into screen coordinates with ConvertMapX/ConvertMapY and clip the source rectangle at the top
' and left edges. All routines read shared globals such as Player(MyIndex), Map, PlayerExperience,
' TNL and the texture arrays, and a few write shared timers and bar-width fields.
Imports System.Threading

Imports Core = DSO_Client.Core
Imports Memory = DSO_Client.Memory
Imports SFML.Audio
Imports SFML.Graphics
Imports SFML.Window
Imports Client.clsWater
Imports System.Runtime.InteropServices
Imports Client.CWindows

Partial Module modGraphics

    ''' <summary>
    ''' Writes the BarWidth_Gui*_Max fields as targets but sizes the drawn texture from
    ''' BarWidth_GuiHP, BarWidth_GuiMP and BarWidth_GuiEXP. The bar therefore shows whatever those
    ''' current-width fields hold when it is drawn. Any Vital other than HP or MP takes the
    ''' experience branch.
    ''' </summary>
    Public Sub drawBarByVital(Vital As Vitals, Pos As Vector2, Width As Integer, Color As Color)
        Dim animatedValue As Integer
        Dim tmpText As String
        Dim GScale As Double
        Dim GMax As Double
        Dim tmpPos1 As New Vector2(0, 0)
        Dim tmpPos2 As New Vector2(0, 0)
        'Original Tmp Position : 24;28
        Try
            With Player(MyIndex)
                If Vital = Vitals.HP Or Vital = Vitals.MP Then
                    ' The bar texture index is the vital's enum value offset by 7.
                    animatedValue = 7 + Vital
                    ' Both values are divided by Width, so GScale/GMax reduces to vital/max. For
                    ' example, 30 of 60 HP with Width 75 gives 0.4/0.8 = 0.5, and 0.5*75 = 37.5
                    ' pixels.
                    GScale = GetPlayerVital(MyIndex, Vital) / Width
                    GMax = GetPlayerMaxVital(MyIndex, Vital) / Width
                    ' If the vital or its maximum is zero, the ratio is skipped to avoid dividing
                    ' by zero, and the whole texture size is used instead.
                    If GScale > 0 And GMax > 0 Then
                        If Vital = Vitals.HP Then
                            BarWidth_GuiHP_Max = ((GScale / GMax) * Width)
                        Else
                            BarWidth_GuiMP_Max = ((GScale / GMax) * Width)
                        End If
                        tmpPos2 = New Vector2(Tex_Bars(animatedValue).Size.X, IIf(Vital = Vitals.HP, Width - BarWidth_GuiHP, Width - BarWidth_GuiMP))
                    Else
                        tmpPos2 = New Vector2(Tex_Bars(animatedValue).Size.X, Tex_Bars(animatedValue).Size.Y)
                    End If

                    ' The caller's colour is replaced by dark grey, and only its alpha carries
                    ' over.
                    Color = ColorRGBA(25, 25, 25, Color.A)


                    ' When flag 12 of the current map's Moral entry is set, the MP label is
                    ' blanked and the HP label still shows its number.
                    If Moral(Map.Moral).bool(12) Then
                        tmpText = GetPlayerVital(MyIndex, Vital)
                        If Vital = Vitals.MP Then
                            tmpText = ""
                        End If
                    Else
                        tmpText = GetPlayerVital(MyIndex, Vital)
                    End If

                    ' The HP and MP labels use anchors 4 pixels apart and the same vertical
                    ' offset.
                    tmpPos1 = IIf(Vital = Vitals.HP, New Vector2(Pos.X + 24, Pos.Y + 28), New Vector2(Pos.X + 20, Pos.Y + 28))
                Else
                    Try
                        ' At MAX_LEVELS the bar switches to texture 16 and the label shows
                        ' masteryLevel instead of the level.
                        If Player(MyIndex).GetLevel() = MAX_LEVELS Then
                            animatedValue = 16
                            tmpText = $"{GetText(682, Nothing)}{Player(MyIndex).masteryLevel}"
                        Else
                            animatedValue = 10
                            tmpText = $"{GetText(59, Nothing)}{Player(MyIndex).GetLevel()}"
                        End If
                        If PlayerExperience <> TNL Then
                            ' The Width divisions cancel, leaving PlayerExperience/TNL*Width. For
                            ' example, 50 of 200 experience on a 347-pixel bar gives 86.75.
                            BarWidth_GuiEXP_Max = (CDbl((PlayerExperience / Width) / CDbl(TNL / Width)) * Width)
                        Else
                            ' When experience equals TNL, the current width is set straight to
                            ' full, not the target.
                            BarWidth_GuiEXP = Width
                        End If
                        tmpPos2 = New Vector2(BarWidth_GuiEXP, Tex_Bars(animatedValue).Size.Y)
                        ' Options.UI.ExpBarPercent chooses between a percentage suffix and a raw
                        ' "experience/TNL" suffix.
                        tmpText = $"{tmpText} - {IIf(Options.UI.ExpBarPercent, $"{GetPlayerExpPercentage()}%", $"{PlayerExperience}/{TNL}")}"
                    Catch Exp As Exception
                        ' On any failure in this block the label falls back to the raw experience
                        ' numbers.
                        tmpText = $"Error({PlayerExperience}/{TNL})"
                    End Try

                    tmpPos1 = New Vector2(Pos.X + 176, Pos.Y - 5)
                End If
                ' Alpha is forced to 255 here, so only the RGB of Color reaches the texture.
                RenderTexture(Tex_Bars(animatedValue), Pos.X, Pos.Y, 0, 0, tmpPos2.X, tmpPos2.Y, tmpPos2.X, tmpPos2.Y, ColorRGBA(Color.R, Color.G, Color.B, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawFonte(tmpText, dfColor, AlignCenter(tmpText, tmpPos1.X, 1), tmpPos1.Y, 0, GameWindow, False, 1, 0, 0, 1.0F)
            End With
        Catch Exp As Exception
        End Try
    End Sub

    Public Function GetPlayerExpPercentage() As Decimal
        ' The /100 factors cancel, giving experience/TNL*100. CInt rounds this to the nearest
        ' integer (ties to even), then the Percentage result is truncated. For example, 50 of 200
        ' gives 25.
        Return Math.Truncate(Percentage(CInt((PlayerExperience / 100) / CDbl(TNL / 100) * 100), 100))
    End Function

    ''' <summary>
    ''' Returns the drawn width to the caller through the ByRef animatedValue. animatedMaxValue is
    ''' written only when the bar is full.
    ''' </summary>
    Public Sub DrawUI_Bar(textureNum As Integer, Value As Integer, maxValue As Integer, Pos As Vector2, Color As Color, Width As Integer, Optional ByRef animatedValue As Long = 0, Optional ByRef animatedMaxValue As Long = 0)
        If Value < maxValue Then
            ' For example, Value 3, maxValue 4 and Width 100 give 0.75*100 = 75 pixels. Math.Round
            ' uses banker's rounding.
            animatedValue = Math.Round(CDbl(Value / Width) / CDbl(maxValue / Width) * Width)
        Else
            ' A Value at or above maxValue clamps the bar to full Width rather than overflowing
            ' it.
            animatedValue = Width
            animatedMaxValue = Width
        End If

        RenderTexture(Tex_Bars(textureNum), Pos.X, Pos.Y, 0, 0, animatedValue, Tex_Bars(textureNum).Size.Y, animatedValue, Tex_Bars(textureNum).Size.Y, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    Public Sub DrawGUIBars(X As Integer, Y As Integer, isTrigger As Boolean)
        Dim Passed As Integer
        Dim Length As Integer
        Dim Text As String
        Dim windowAlpha As Color
        Dim barsAlpha As Color
        ' In trigger mode the window and bars are drawn translucent.
        If isTrigger Then
            windowAlpha = ColorRGBA(255, 255, 255, 80)
            barsAlpha = ColorRGBA(25, 25, 25, 100)
        Else
            windowAlpha = dfColor
            barsAlpha = ColorRGBA(25, 25, 25, 255) ' Alpha doesn't exist, don't need BarsAlpha.
        End If

        RenderTexture(Tex_UI(GUIWindow(UIEnum.GUI_BARS).pic).graphic.texture, X, Y, 0, 0, 351, 105, 351, 105, windowAlpha, GameWindow, 0, False, False, 0, False, Flip.Normal)

        RenderTexture(Tex_Bars(10), X + 2, Y + 95, 0, 0, Tex_Bars(10).Size.X, Tex_Bars(10).Size.Y, Tex_Bars(10).Size.X, Tex_Bars(10).Size.Y, ColorRGBA(75, 75, 75, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
        drawBarByVital(Vitals.HP, New Vector2(X + 107 + 30, Y + 15), 75, windowAlpha)
        drawBarByVital(Vitals.MP, New Vector2(X + 142 + 34, Y + 15), 75, windowAlpha)
        ' Passing 0 as the vital sends drawBarByVital into its experience branch.
        drawBarByVital(0, New Vector2(X + 2, Y + 95), 347, windowAlpha)

        ' The party bar and its labels are drawn only when the party has a leader.
        If Party.Leader > 0 Then
            ' Experience needed for the next party level is Level*200.
            Text = $"{Party.Experience}/{Party.Level * 200}"
            Length = 200
            If Party.Level < 30 Then
                If Party.Experience > 0 Then
                    ' The Length factors cancel, giving Experience/(Level*200)*200. For example,
                    ' level 5 with 500 experience gives 500/1000*200 = 100 of 200 pixels.
                    Passed = (((Party.Experience / (Length)) / ((Party.Level * 200) / (Length))) * (Length))
                Else
                    Passed = 0
                End If
            Else
                ' From level 30 up the party bar is always shown full.
                Passed = Length
            End If
            ' Y is passed ByVal, so moving the party bar up 10 pixels does not affect the caller.
            Y -= 10
            ' A black full-length background is drawn first, then the filled part is drawn over
            ' it.
            RenderTexture(Tex_Bars(10), X + 41, Y, 0, 0, Length, Tex_Bars(10).Size.Y, Tex_Bars(10).Size.X, Tex_Bars(10).Size.Y, ColorRGBA(0, 0, 0, windowAlpha.A), GameWindow, 0, False, False, 0, False, Flip.Normal)
            RenderTexture(Tex_Bars(10), X + 41, Y, 0, 0, Passed, Tex_Bars(10).Size.Y, Passed, Tex_Bars(10).Size.Y, windowAlpha, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawFonte(Text, dfColor, AlignCenter(Text, X + 144, 8), Y - 11, 0, GameWindow, False, 8, 0, 0, 1.0F)

            Text = $"{GetEnumName(Party.type, GetType(PartyType))} Party Lv.{Party.Level}"
            DrawFonte(Text, dfColor, X + AlignCenter(Text, 140, 1), Y - 17, 0, GameWindow, False, 5, 0, 0, 1.0F)
        End If
    End Sub

    Public Sub DrawCursor()
        If Not Options.WindowsCursor Then
            If Not questInvestigation Then
                If ToggleUI Then
                    ' The cursor texture holds two 32-pixel frames side by side. Source x 0 is
                    ' used while the mouse is down, and 32 otherwise.
                    RenderTexture(Tex_UI(223).graphic.texture, GlobalX, GlobalY, IIf(mouseState2 = InputTypes.MouseDown, 0, 32), 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            End If
        End If

        ' We draw the investigation brush "longcursor" at a lower zoom
        If questInvestigation Then
            ' A view scaled by GameZoom is set so the brush is placed in zoomed map space. The
            ' view must be reset afterwards, or every later draw would inherit the zoom.
            GameWindow.SetView(New View(New FloatRect(0, 0, CSng(ScreenWidth / GameZoom), CSng(ScreenHeight / GameZoom))))
            ' Subtracting 32 centres the 96x96 brush on the hovered 32-pixel tile, which ends up
            ' as its middle cell.
            RenderTexture(Tex_Misc(34), ConvertMapX(CurX * 32) - 32, ConvertMapY(CurY * 32) - 32, 0, 0, 96, 96, 96, 96, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            GameWindow.SetView(New View(New FloatRect(0, 0, ScreenWidth, ScreenHeight)))
        End If
    End Sub

    ''' <summary>
    ''' As an extension method, any System.Drawing.Color can call .ToSFMLColor(), and all four
    ''' channels are copied.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToSFMLColor(ToConvert As System.Drawing.Color) As SFML.Graphics.Color
        Return New SFML.Graphics.Color(ToConvert.R, ToConvert.G, ToConvert.B, ToConvert.A)
    End Function

    ''' <summary>
    ''' Builds the bubble from pieces of Tex_UI(4): two 9-pixel side caps, a top edge and bottom
    ''' edge stretched to the text width, a body stretched from one source pixel, and a tail centred
    ''' under the text. Position is the top-left of the text area.
    ''' </summary>
    Public Sub DrawBubbleChot(Text As String, Position As Vector2, Color As Color)
        Dim width As Integer, headerHeight As Integer
        Dim theX As Integer = Position.X - 1
        Dim theY As Integer = Position.Y
        width = GetTextWidth(Text, 13, 1)
        headerHeight = 12

        RenderTexture(Tex_UI(4).graphic.texture, theX - 9, theY - 4, 0, 0, 9, 33, 9, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(4).graphic.texture, theX, theY - 4, 10, 0, width, 5, 5, 5, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(4).graphic.texture, theX + width, theY - 4, 119, 0, 9, 33, 9, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        RenderTexture(Tex_UI(4).graphic.texture, theX, theY, 9, 5, width, headerHeight + 8, 1, 1, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(4).graphic.texture, theX, theY + headerHeight + 5, 10, 20, width, 5, 15, 5, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        RenderTexture(Tex_UI(4).graphic.texture, theX + (width / 2) - 5, theY + headerHeight + 4, 58, 19, 11, 11, 11, 11, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        DrawText(1, Text, New Vector2(theX, theY), Color, GameWindow, 0, 0, 13)
    End Sub

    ''' <summary>
    ''' Each frame the bubble is validated, placed over its target, drawn, and cleared once its
    ''' duration has passed.
    ''' </summary>
    Public Sub DrawChatBubble(index As Integer)
        Dim x As Long, y As Long
        Dim textX As Long
        Dim tX As Integer
        Dim tY As Integer, spriteNum As Integer

        With chatBubble(index)
            If .TargetType = 1 Then
                ' The stored name must still match the player at that slot, so a slot taken over
                ' by someone else drops the bubble. A target on another map also drops it.
                If Not Player(.Target).GetName = .tName Then
                    ClearChatBubble(index, False)
                    Exit Sub
                Else
                    If Not Player(.Target).GetMap() = Player(MyIndex).GetMap() Then
                        ClearChatBubble(index, False)
                        Exit Sub
                    End If
                End If

                spriteNum = Player(.Target).GetSprite
                tX = GetPlayerX(.Target)
                tY = GetPlayerY(.Target)
                ' Make sure they aren't off screen or sprite is invalid
                If spriteNum = 0 Then
                    Exit Sub
                End If

                ' Adding 16 reaches the middle of the 32-pixel tile. Half the text width is then
                ' subtracted so the bubble is centred over the head.
                x = ConvertMapX(tX * 32) + Player(.Target).GetOffset.X + 16
                textX = ConvertMapX(tX * 32) + Player(.Target).GetOffset.X + 16
                ' center over head
                x = x - (GetTextWidth(.Msg, 13, 1) / 2)
                y = ConvertMapY(tY * 32) + Player(.Target).GetOffset.Y - 64 + 12
            ' Type 4 bubbles sit at a stored tile position. Their height offset uses a quarter of
            ' the first NPC texture's height.
            ElseIf .TargetType = 4 Then
                spriteNum = 1

                tX = .pos.X
                tY = .pos.Y

                x = ConvertMapX(tX * 32) + 16
                textX = ConvertMapX(tX * 32) + 16

                ' center over head
                x = x - (GetTextWidth(.Msg, 13, 1) / 2)
                y = ConvertMapY(tY * 32) - (Tex_Npc(spriteNum).Size.Y / 4) + 12
            End If

            DrawBubbleChot(.Msg, New Vector2(x, y), .Colour)

            ' Timer is in milliseconds and duration in seconds. An expired bubble is still drawn
            ' this frame, then cleared.
            If .Timer + (.duration * 1000) < GetTickCount() Then
                ClearChatBubble(index, False)
            End If
        End With

    End Sub

    ''' <summary>
    ''' The marker is 66 pixels wide, so x is moved left by 17 to centre it on a 32-pixel tile.
    ''' </summary>
    Public Sub DrawTarget(x As Long, y As Long, Optional WithoutConvert As Boolean = False)

        If GraphicFiles(MyTexture.Target).Max = 0 Then Exit Sub

        Dim W As Long
        Dim H As Long
        Dim rec As newRECT

        W = 66
        H = 32

        rec.top = 0
        rec.bottom = H
        rec.left = 0
        rec.right = W

        x = x - ((W - 32) / 2)

        ' This check runs on the unconverted input, before any screen conversion.
        If x < -32 OrElse y < -32 Then Exit Sub

        If InGame And Not WithoutConvert Then
            x = ConvertMapX(x)
            y = ConvertMapY(y)
        End If

        ' A marker partly above or left of the screen is clipped by moving the source origin
        ' inward by the overhang and pinning the position to 0.
        If y < 0 Then
            rec.top = rec.top - y
            y = 0
        End If

        If x < 0 Then
            rec.left = rec.left - x
            x = 0
        End If

        ' Curtarget alternates between 0 and 1 every 200 ms. Targettmr and Curtarget are shared,
        ' so each call in a frame advances the same animation.
        If Targettmr < GetTickCount() Then
            If Curtarget = 1 Then
                Curtarget = 0
            Else
                Curtarget = Curtarget + 1
            End If
            Targettmr = GetTickCount() + 200
        End If

        Select Case Curtarget
        Case 0
            ' Frame 0 draws 4 pixels taller than the source and frame 1 draws at source size, so
            ' alternating makes the marker pulse.
            RenderTexture(Tex_Target(1), x, y - 16, rec.left, rec.top, rec.right - rec.left, (rec.bottom - rec.top) + 4, rec.right - rec.left, rec.bottom - rec.top,
                              dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        Case 1
            RenderTexture(Tex_Target(1), x, y - 16, rec.left, rec.top, rec.right - rec.left, rec.bottom - rec.top, rec.right - rec.left, rec.bottom - rec.top,
                             dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End Select
    End Sub

    ''' <summary>
    ''' Uses the second 66-pixel cell of the target texture, at source x 66 to 132.
    ''' </summary>
    Public Sub DrawHover(tType As Long, Target As Long, x As Long, y As Long)
        Dim tempRec As newRECT

        Try

            If GraphicFiles(MyTexture.Target).Max = 0 Then Exit Sub

            ' The NPC draw check applies only to hover targets numbered 50 or below.
            If tType = 2 And Target <= 50 Then
                If Not CanDrawNpc(MapNpc(Target).Num) Then
                    Exit Sub
                End If
            End If

            Dim W = 66
            Dim H = 32

            tempRec.top = 0
            tempRec.bottom = H
            tempRec.left = W
            tempRec.right = tempRec.left + W

            x = x - ((W - 32) / 2)
            ' The position is shifted by half the marker height before conversion, then lifted
            ' again per target type after clipping.
            y = y - H / 2

            x = ConvertMapX(x)
            y = ConvertMapY(y)

            If y < 0 Then
                tempRec.top = tempRec.top - y
                y = 0
            End If

            If x < 0 Then
                tempRec.left = tempRec.left - x
                x = 0
            End If

            Select Case tType
            Case 1
                ' y is a Long, so this fractional lift is rounded on assignment. For example, 100
                ' becomes 57.
                y -= 42.666666666666664
            Case 2
                y -= 64
            End Select
            RenderTexture(Tex_Target(1), x - 3, y - 4, tempRec.left, tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top, tempRec.right - tempRec.left, tempRec.bottom - tempRec.top,
                              dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' fogAlpha is inverted for blending: 0 draws the fog opaque and 255 makes it invisible.
    ''' </summary>
    Public Sub DrawFog(fogType As Byte, fogAlpha As Byte, sunLight As Boolean)
        Dim filltmr2 As Integer
        Dim width As Integer
        Dim height As Integer
        Dim blendAlpha As Color
        Dim I As Integer
        Dim X As Integer
        Dim Y As Integer

        Try
            I = fogType

            ' Fog index 0, or any index beyond the loaded fog count, draws nothing.
            If I <= 0 OrElse I > GraphicFiles(MyTexture.Fog).Max Then
                Exit Sub
            End If

            ' blend?
            blendAlpha = ColorRGBA(255, 255, 255, 255 - fogAlpha)

            ' Calc fog
            X = 0
            If sunLight Then
                Select Case DayTime
                Case True
                    ' During the day a positive NightAmount gives |NightAmount-255|. For example,
                    ' 200 gives a black overlay with alpha 55.
                    If NightAmount > 0 Then
                        filltmr2 = NightAmount - 255
                        If filltmr2 < 0 Then
                            filltmr2 = filltmr2 * -1
                        End If
                    Else
                        filltmr2 = 255
                    End If
                Case False
                    ' At night, maps with DayNight 2 get a fully opaque overlay. Otherwise the
                    ' alpha is 255-NightAmount.
                    If Map.DayNight = 2 Then
                        filltmr2 = 255
                    Else
                        filltmr2 = 255 - NightAmount
                    End If
                End Select

                If filltmr2 > 0 Then
                    RenderTexture(Tex_UI(UI_BLACK).graphic.texture, 0, 0, 0, 0, ScreenWidth, ScreenHeight, Tex_UI(UI_BLACK).graphic.texture.Size.X, Tex_UI(UI_BLACK).graphic.texture.Size.Y, ColorRGBA(255, 255, 255, filltmr2), GameWindow, 0,
                                  False, False, 0, False, Flip.Normal)
                End If
            End If

            If Map.MaxX < MAX_MAPX Then
                ' Maps smaller than the maximum start tiling at a negative tile so the fog still
                ' covers the edge. For example, 16 missing columns give 16*32/256+1 = 3, so tiling
                ' starts at -3.
                width = -(((MAX_MAPX - Map.MaxX) * 32) / 256 + 1)
            Else
                width = 0
            End If

            If Map.MaxY < MAX_MAPY Then
                height = -(((MAX_MAPY - Map.MaxY) * 32) / 256 + 1)
            Else
                height = 0
            End If

            ' Loaded is set before the loader thread starts, so each fog texture is requested
            ' once. Until the texture arrives, frames draw no fog.
            If Not Tex_Fogs(I).loaded Then
                Tex_Fogs(I).loaded = True
                Dim thread As New Threading.Thread(AddressOf LoadTexture)
                StartThread(thread, New Tuple(Of MyTexture, UShort, String)(MyTexture.Fog, CUShort(I), "fogs\"))
            Else
                If IsNothing(Tex_Fogs(I).texture) Then Exit Sub
                ' Tiles are 256x256 and are shifted by fogOffsetX and fogOffsetY. Each tile is
                ' drawn at the computed position, from the negative start to just past the map's
                ' far edge.
                For X = width To Map.MaxX * 32 / 256 + 1
                    For Y = height To Map.MaxY * 32 / 256 + 1
                        RenderTexture(Tex_Fogs(I).texture, ConvertMapX((X * 256) + fogOffsetX), ConvertMapY((Y * 256) + fogOffsetY), 0, 0, 256, 256, 256, 256, blendAlpha, GameWindow, 0,
                                      False, False, 0, False, Flip.Normal)
                    Next
                Next
            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Function GetItemIcon(itemId As UShort, Value As Integer) As Integer
        ' Item 1 picks its icon from the stack amount. For example, a Value of 20 falls in the 15
        ' to 49 band and gets 205. From 250 up it uses the item's own picture.
        If itemId = 1 Then
            If Value < 5 Then
                GetItemIcon = 203
            ElseIf (Value >= 5) And (Value < 15) Then
                GetItemIcon = 204
            ElseIf (Value >= 15) And (Value < 50) Then
                GetItemIcon = 205
            ElseIf Value >= 50 And Value < 250 Then
                GetItemIcon = 206
            Else
                GetItemIcon = Item(itemId).Pic
            End If
        Else
            GetItemIcon = Item(itemId).Pic
        End If

        ' Any icon outside 1 to the loaded item texture count is returned as 0.
        If GetItemIcon < 1 Or GetItemIcon > GraphicFiles(MyTexture.item).Max Then GetItemIcon = 0
        Return GetItemIcon
    End Function

    Public Sub DrawPickUpAnimation(Index As Integer)
        Dim tempPos As Vector2
        Dim alpha As Byte
        Dim thickness As Short

        Try
            With Player(Index).Temp.PickUp
                If IsNothing(.Item.Num) Or IsNothing(.Pos) Then Exit Sub
                If NotValid(Item(.Item.Num).Pic, GraphicFiles(MyTexture.item).Max) Then Exit Sub
                ' A Timer of 0 means no pickup animation is running.
                If .Timer = 0 Then Exit Sub
                Select Case .Timer
                ' The Byte alpha keeps its default 0 in this first band, so the icon is drawn
                ' fully transparent.
                Case < 20
                    tempPos = New Vector2(.Pos.X - 8, .Pos.Y)
                    thickness = 5
                ' Each 40-tick band after the first moves the icon further up and raises
                ' thickness, while alpha falls from 255 to 20.
                Case 20 To 39
                    tempPos = New Vector2(.Pos.X - 10, .Pos.Y)
                    thickness = 5
                    alpha = 255
                Case 40 To 79
                    tempPos = New Vector2(.Pos.X - 14, .Pos.Y - 3)
                    thickness = 10
                    alpha = 200
                Case 80 To 119
                    tempPos = New Vector2(.Pos.X - 18, .Pos.Y - 6)
                    thickness = 20
                    alpha = 180
                Case 120 To 159
                    tempPos = New Vector2(.Pos.X - 22, .Pos.Y - 9)
                    thickness = 30
                    alpha = 160
                Case 160 To 199
                    tempPos = New Vector2(.Pos.X - 26, .Pos.Y - 12)
                    thickness = 40
                    alpha = 140
                Case 200 To 239
                    tempPos = New Vector2(.Pos.X - 26, .Pos.Y - 15)
                    thickness = 50
                    alpha = 120
                Case 240 To 279
                    tempPos = New Vector2(.Pos.X - 22, .Pos.Y - 18)
                    thickness = 60
                    alpha = 100
                Case 280 To 319
                    tempPos = New Vector2(.Pos.X - 18, .Pos.Y - 21)
                    thickness = 70
                    alpha = 80
                Case 320 To 359
                    tempPos = New Vector2(.Pos.X - 14, .Pos.Y - 24)
                    thickness = 80
                    alpha = 60
                Case 360 To 399
                    tempPos = New Vector2(.Pos.X - 8, .Pos.Y - 24)
                    thickness = 90
                    alpha = 20
                End Select

                If Not IsNothing(tempPos) Then
                    ' The same +8/-5 adjustment applies to every band.
                    tempPos = New Vector2(tempPos.X + 8, tempPos.Y - 5)
                    DrawItemIcon(.Item.Num, New Vector2(tempPos.X, tempPos.Y), ColorRGBA(255, 255, 255, alpha), 0, Nothing, thickness, Flip.Normal, False)
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub DrawWeather()
        Dim count = 255
        Dim I As Long

        ' Weather is skipped when ServerOption.Clone is set, when the player's map has no weather
        ' type, and at night unless the map's DayNight is 2.
        If ServerOption.Clone Then Exit Sub
        If Not (MapAnimation(Player(MyIndex).GetMap()).WeatherType > 0) Then Exit Sub
        If Not (Map.DayNight = 2) Then If Not DayTime Then Exit Sub

        ' Walks a fixed 255-slot particle pool and draws only the slots in use that have a sprite.
        For I = 1 To count
            With WeatherParticle(I)
                If WeatherParticle(I).InUse = 0 Then Continue For

                If .Sprite > 0 Then
                    ' Each 20x20 source sprite is scaled to the particle's size and drawn with its
                    ' own alpha and rotation at its converted map position.
                    RenderTexture(Tex_UI(.Sprite).graphic.texture, ConvertMapX(.X), ConvertMapY(.Y), 0, 0, .size, .size, 20, 20, ColorRGBA(255, 255, 255, .alpha), GameWindow,
                                  .rotation,
                                  False, False, 0, False, Flip.Normal)
                End If


            End With
        Next I
    End Sub
End Module

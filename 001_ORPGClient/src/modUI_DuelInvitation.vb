''' <summary>
''' Draws the duel window each frame for the local player and the current rival, both read from the
''' shared Player array through modGlobals.MyIndex and modGlobals.playerRival. Nothing is drawn
''' unless a rival is set and both players are on the same map. The backdrop goes down first, then
''' one class portrait per side, then names, levels and a damage range per player, so the text sits
''' above the images. When ImRival is set, buttons 62 and 63 are drawn; otherwise a waiting message
''' and button 64 are drawn.
''' </summary>
Module modUI_DuelInvitation
    Public Sub DrawPVP()
        Dim i As Integer
        Dim pIndex As Integer
        Dim MaxAt As Long
        Dim MinAt As Long
        Dim [Class] As Long
        Dim x = ORPGClient.modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).X
        Dim y = ORPGClient.modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).Y
        Dim w = ORPGClient.modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).Width
        Dim h = ORPGClient.modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).Height
        Dim x11 As Long

        If Not (modGlobals.playerRival > 0) Then
            Exit Sub
        End If

        If Not (ORPGClient.modTypes.Player(modGlobals.playerRival).GetMap() = ORPGClient.modTypes.Player(modGlobals.MyIndex).GetMap()) Then
            Exit Sub
        End If

        ' The backdrop sits 150 pixels above the window's stored Y, and the portraits and text
        ' below are placed from the same raised origin.
        RenderTexture(Tex_UI(117).graphic.texture, x, y - 150, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)


        ' Slot 1 is the local player at the window's left edge and slot 2 is the rival 335 pixels
        ' to the right. Classes 1 to 6 each have their own portrait texture, size and offset; a
        ' class of 0 or above 6 draws no portrait.
        For i = 1 To 2
            If i = 1 Then
                [Class] = ORPGClient.modTypes.Player(modGlobals.MyIndex).GetClass()
                x11 = x
            ElseIf i = 2 Then
                [Class] = ORPGClient.modTypes.Player(modGlobals.playerRival).GetClass()
                x11 = x + 335
            End If

            If [Class] > 0 Then

                Select Case [Class]
                    Case 1
                        RenderTexture(Tex_UI(25).graphic.texture, x11 - 215, y - 165, 0, 0, 404, 404, 404, 404, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Case 2
                        RenderTexture(Tex_UI(27).graphic.texture, x11 - 200, y - 170, 0, 0, 418, 418, 418, 418, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Case 3
                        RenderTexture(Tex_UI(26).graphic.texture, x11 - 200, y - 185, 0, 0, 413, 413, 413, 413, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Case 4
                        RenderTexture(Tex_UI(28).graphic.texture, x11 - 215, y - 170, 0, 0, 400, 400, 400, 400, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Case 5
                        RenderTexture(Tex_UI(29).graphic.texture, x11 - 215, y - 170, 0, 0, 436, 436, 436, 436, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Case 6
                        RenderTexture(Tex_UI(30).graphic.texture, x11 - 215, y - 170, 0, 0, 413, 413, 413, 413, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                End Select

            End If

        Next

        ' x and y are shifted here, so the text offsets below are measured from the moved origin.
        ' The waiting message further down also uses these shifted values.
        y += 65
        x += 5

        Dim str As String

        str = Trim(Player(MyIndex).GetName) & "  VS  " & Trim(ORPGClient.modTypes.Player(modGlobals.playerRival).GetName)
        DrawFonte(str, dfColor, x + 70, y - 80, Len(str), GameWindow, False, 1, 0, 0, 1.0F)

        str = "LV." & CStr(Player(MyIndex).GetLevel) & "  -   LV." & CStr(Player(playerRival).GetLevel())
        DrawFonte(str, dfColor, x + 105, y - 60, Len(str), GameWindow, False, 1, 0, 0, 1.0F)

        For i = 1 To 2
            If i = 1 Then
                pIndex = MyIndex
            ElseIf i = 2 Then
                pIndex = modGlobals.playerRival
            End If


            ' The range shows two percentages of one base stat. The first number is 1.5% of it
            ' (30%, then 5% of that), and the second is 10%, or 8% for class 3. Each division
            ' gives a Double that is rounded to a whole number when stored in the Long. For
            ' example, a base of 200 gives 60, then 3, and 20, shown as "3-20".
            Select Case Player(pIndex).GetClass()
                Case 1
                    MinAt = GetPlayerDamage(pIndex)
                    MaxAt = (MinAt * 30) / 100
                    MaxAt = (MaxAt * 5) / 100 'Knight
                    MinAt = (MinAt * 10) / 100
                Case 2
                    MinAt = GetPlayerDamage(pIndex)
                    MaxAt = (MinAt * 30) / 100
                    MaxAt = (MaxAt * 5) / 100 'Stalker
                    MinAt = (MinAt * 10) / 100
                Case 3
                    MinAt = GetPlayerMagic(pIndex)
                    MaxAt = (MinAt * 30) / 100
                    MaxAt = (MaxAt * 5) / 100 'Mage
                    MinAt = (MinAt * 8) / 100
                Case 4
                    MaxAt = (GetPlayerRange(pIndex, 1, 0) * 30) / 100 'Archer
                    MaxAt = (MaxAt * 5) / 100
                    MinAt = GetPlayerRange(pIndex, 1, 0)
                    MinAt = (MinAt * 10) / 100
                ' Classes outside 1 to 4 get zeros, so they always take the fallback below.
                Case Else
                    str = "0"
                    MaxAt = 0
                    MinAt = 0
            End Select

            ' A zero or negative result shows the fixed "1-6" instead. For example, a base of 30
            ' gives 9, and 5% of 9 rounds to 0.
            If MaxAt <= 0 Or MinAt <= 0 Then
                MaxAt = 1
                MinAt = 6
            End If

            str = MaxAt & "-" & MinAt
            ' Slot 1 lands 120 pixels right of the shifted x and slot 2 lands at 160.
            DrawFonte(str, dfColor, x + 80 + (i * 40), y - 40, Len(str), GameWindow, False, 1, 0, 0, 1.0F)

        Next

        ' Each button has three looks. State 2 uses the pressed texture, and a cursor inside the
        ' inclusive bounds from GlobalX and GlobalY uses the hover texture; otherwise the normal
        ' one is used. Each position is the window origin plus the button's stored offset.
        If modGlobals.ImRival Then
            For i = 62 To 63
                x = modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).X + modTypes.Buttons(i).X
                y = modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).Y + modTypes.Buttons(i).Y
                w = modTypes.Buttons(i).Width
                h = modTypes.Buttons(i).Height
                If modTypes.Buttons(i).state = 2 Then
                    RenderTexture(Tex_Buttons_C(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                ElseIf modGlobals.GlobalX >= x And modGlobals.GlobalX <= x + modTypes.Buttons(i).Width And modGlobals.GlobalY >= y And modGlobals.GlobalY <= y + modTypes.Buttons(i).Height Then
                    RenderTexture(Tex_Buttons_H(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                Else
                    RenderTexture(Tex_Buttons(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                End If
            Next
        Else
            ' Button 64's X is overwritten with 80 on every frame. Its Y ignores the button's own
            ' offset, so it sits on the window's top edge.
            DrawFonte("Esperando al rival...", dfColor, x, y, Len("Esperando al rival..."), GameWindow, False, 1, 0, 0, 1.0F)
            i = 64
            modTypes.Buttons(64).X = 80
            x = modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).X + modTypes.Buttons(i).X
            y = modTypes.GUIWindow(modEnumerations.UIEnum.GUI_PVP).Y
            w = modTypes.Buttons(i).Width
            h = modTypes.Buttons(i).Height
            If modTypes.Buttons(i).state = 2 Then
                RenderTexture(Tex_Buttons_C(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
            ElseIf modGlobals.GlobalX >= x And modGlobals.GlobalX <= x + modTypes.Buttons(i).Width And modGlobals.GlobalY >= y And modGlobals.GlobalY <= y + modTypes.Buttons(i).Height Then
                RenderTexture(Tex_Buttons_H(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
            Else
                RenderTexture(Tex_Buttons(modTypes.Buttons(i).PicNum), x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
            End If
        End If
    End Sub

End Module

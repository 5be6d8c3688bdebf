''' <summary>
''' Draws the three-slot character selection screen from window 47 and handles its create, play,
''' delete, slot and back buttons. Slot i reads CharData(i) for i from 1 to 3; a slot counts as used
''' when its Level is above zero or, for create and play, when its trimmed name is non-blank.
''' SelectedChar holds the chosen slot and is shared by the highlight, the buttons and the
''' double-action path. Clicks use the same arm-then-release pattern as the other menus, and
''' mouseHandle 3 on a slot button selects and plays it without arming.
''' </summary>
Module modUI_Characters
    Public Sub DrawUI_Characters(X As Integer, Y As Integer, Size As Vector2)
        Try
            SetGameView(True, ScreenZoom)

            '----- SET PIC IMG
            Dim a As Integer = X
            Dim b As Integer = Y

            ' The screen is drawn only while AtenuarType is 0 and MontoAtenuar is below 250;
            ' otherwise nothing is drawn, though the view is still reset.
            If AtenuarType = 0 And MontoAtenuar < 250 Then
                '----- DRAW CHAR FRAME
                For i As Integer = 1 To 3
                    If Not CharData(i).Level > 0 Then
                        ' Slot frames are spaced 117 pixels apart: slot 1 at a + 17, slot 2 at a +
                        ' 134, slot 3 at a + 251.
                        RenderTexture(Tex_PlayerBackground(1), a - 100 + i * 117, b + 66, 1, 1, 94, 118, 94, 118, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        Continue For
                    End If

                    RenderTexture(Tex_PlayerBackground(1), a - 100 + i * 117, b + 66, 1, 1, 94, 118, 94, 118, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                Next

                '----- DRAW CHAR TEXTBOX
                RenderTexture(Tex_White, a + 15, b + 145, 0, 0, 340, 40, 340, 40, ColorRGBA(0, 0, 0, 100), GameWindow, 0, False, False, 0, False, Flip.Normal)

                RenderTexture(Tex_UI(GUIWindow(47).pic).graphic.texture, a, b, 1, 1, 368, 237, 368, 237, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                '----- DRAW TITLE
                DrawUITitle(UIEnum.UI_MENU_CHAR, New Vector2(X, Y - 1), Lang.Custom, Nothing, 4)

                '----- DRAW CHARACTER AND NAME
                DrawCharacters(a, b)

                '------ CHECK IF CLASSESID IS NOT NOTHING
                For i As Integer = 1 To 3
                    With CharData(i)
                        If .Level > 0 Then
                            ' Class and level use a 116-pixel step (slot 2 at a + 137), while
                            ' names are centred on a 118-pixel step (slot 2 around a + 185).
                            DrawText(1, GetClassName(.Classes), New Vector2(a - 95 + i * 116, b + 145), SFML.Graphics.Color.White, GameWindow, 0, 0, 13)
                            DrawText(1, $"{GetText(59)}{ .Level}", New Vector2(a - 95 + i * 116, b + 157), SFML.Graphics.Color.White, GameWindow, 0, 0, 13)
                            DrawFonte(.Name, dfColor, AlignCenter(.Name, a - 51 + i * 118, 5), b + 46, 0, GameWindow, False, 5, 0, 0, 1.0F)
                        End If
                    End With
                Next

                ' The selection marker appears only when the chosen slot holds a character.
                If CharData(SelectedChar).Level > 0 Then
                    DrawTarget(a - 68 + SelectedChar * 117, b + 68, False)
                End If

                '----- DRAW BUTTON
                DrawButtonByWindow(47, 50, 255)
            End If
        Catch ex As Exception

        End Try
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub Input_MenuCharacters(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case 1
                If mouseButton = 1 Then
                    Buttons(buttonNum).state = 2
                End If
            Case 2
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = 1 Then
                        Select Case buttonNum
                            Case 41
                                ' if new character
                                If SelectedChar Then
                                    ' Creation is offered only for a slot whose trimmed name is
                                    ' blank.
                                    If Len(Trim(CharData(SelectedChar).Name)) = 0 Then
                                        MenuState(4)
                                    End If
                                End If
                            Case 42
                                ' use character, yo
                                If SelectedChar Then

                                    ' see if chars been made
                                    If Len(Trim(CharData(SelectedChar).Name)) > 0 Then

                                        ' log them on!
                                        MenuState(7)
                                    End If
                                End If

                            Case 43
                                'Del Char
                                If SelectedChar Then
                                    If CharData(SelectedChar).Level > 0 Then
                                        If Len(Trim(CharData(SelectedChar).Name)) > 0 Or CharData(SelectedChar).Name = "" Then
                                            ' This only flags a pending deletion, clears
                                            ' delCharDialog and shows a notice with the name; no
                                            ' delete request is sent from this method.
                                            IsDelChar = True
                                            delCharDialog = ""
                                            CreateGameNotify(GetText(543, {CharData(SelectedChar).Name}), False)
                                        End If
                                    End If
                                End If
                            Case 186 To 188
                                'Charack
                                SelectedChar = buttonNum - 185
                            Case 77
                                'Back
                                If MenuGUIs = 10 Then
                                    Send_LoginBack()
                                End If
                        End Select
                    End If
                End If

            Case 3
                Select Case buttonNum
                    Case 186 To 188
                        'Charack
                        '- Play
                        SelectedChar = buttonNum - 185

                        ' Guards the CharData index below so that it stays within slots 1 to 3.
                        If SelectedChar <= 0 Or SelectedChar > 3 Then Exit Sub

                        ' see if chars been made
                        If Len(Trim(CharData(SelectedChar).Name)) > 0 Then

                            ' log them on!
                            MenuState(7)
                        End If
                End Select
        End Select
    End Sub
End Module

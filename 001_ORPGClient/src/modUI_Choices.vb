''' <summary>
''' Draws the choice dialog in GUI window 21 and turns clicks on its answer buttons into a sent
''' choice. DrawUI_Choices reads the shared Choice record each frame: it draws the background, a
''' faceset, the dialog text, an optional code field and one label per answer, and animates the
''' label at ChoiceKeySelect. Input_Dialog records the clicked answer slot in Choice.myChoice before
''' calling Send_Choice.
''' </summary>
Module modUI_Choices

    Public Sub DrawUI_Choices(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim faceset As TextureBox
        Dim SpriteEnum As Integer
        Dim TimerDraw As Long

        ' With neither dialog text nor a face sprite there is no active choice, so the window is
        ' hidden and nothing is drawn.
        If Choice.choiceDialog = "" And Choice.Sprite = 0 Then
            If GUIWindow(21).Visible = True Then
                GUIWindow(21).Visible = False
            End If
            Exit Sub
        End If

        With GUIWindow(21)
            ' The X and Y arguments are overwritten here; the position always comes from the
            ' DIALOG layout slot, divided by ScreenZoom when the window zooms.
            X = GetUIPos(UIEnum.DIALOG, False).x
            Y = GetUIPos(UIEnum.DIALOG, False).y
            If .Zoom = True Then
                X = CInt(X / ScreenZoom)
                Y = CInt(Y / ScreenZoom)
            End If
            RenderTexture(Tex_UI(.Pic).graphic.texture, X, Y, 0, 0, .Width, .Height, .Width, .Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End With

        ' Face sprite priority: an explicit Choice.Sprite; then a positive choiceText, with
        ' choiceSelText picking the sprite; then a negative one by its absolute value, so -4 reads
        ' QuestTalk(4) sprite 1; zero falls back to QuestTalk(choiceSelText).
        If Choice.Sprite > 0 Then
            faceset.Sprite = Choice.Sprite
        ElseIf Choice.choiceText > 0 Then
            ' Above 255 the whole draw stops here, so the text, code field and answers are skipped
            ' for this frame.
            If Choice.choiceText > 255 Then Exit Sub
            faceset.Sprite = QuestTalk(Choice.choiceText).Lang(1).Sprite(Choice.choiceSelText)
        ElseIf Choice.choiceText < 0 Then
            faceset.Sprite = QuestTalk(Choice.choiceText * -1).Lang(1).Sprite(1)
        Else
            faceset.Sprite = QuestTalk(Choice.choiceSelText).Lang(1).Sprite(1)
        End If

        If faceset.Sprite > 0 And faceset.Sprite <= GraphicFiles(MyTexture.Faceset).Max Then
            DrawFaceset(faceset.Sprite, New Vector2(X + 405, Y - 40), GameWindow, Nothing)
        End If


        Dim dialog As String = Choice.choiceDialog
        DrawFonte(dialog, dfColor, X + 16, Y + 10, 0, GameWindow, False, 11, 22, 340, 1.0F)

        If Choice.Code = True Then
            ' A black 282x20 rectangle under a 280x18 one offset by one pixel leaves a one-pixel
            ' border around the code field.
            RenderTexture(Tex_White, X + 13, Y + 100, 0, 0, 282, 20, 282, 20, ColorRGBA(0, 0, 0, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
            RenderTexture(Tex_White, X + 14, Y + 101, 0, 0, 280, 18, 280, 18, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawFonte(textCode & menuShowLine, dfColor, X + 19, Y + 99, 0, GameWindow, False, 5, 0, 0, 1.0F)
        End If

        DrawButtonByWindow(21, Choice.Max, 255)

        If Not IsNothing(Choice.ChoiceArray) Then

            ' The Do runs at most once; it only gives the Try a block to leave with Exit Do.
            Do
                Try

                    For i As Integer = 1 To Choice.Max
                        If Not (Choice.Max > 0) Then Exit Sub

                        If IsNothing(Choice.ChoiceArray(i)) Then Exit Sub

                        ' Labels step 124 pixels apart: answer 1 is centred at X+75 and answer 2
                        ' at X+199.
                        Dim strX As Integer = AlignCenter(Choice.ChoiceArray(i), X - 49 + (i * 124), 6)
                        Dim strY As Integer = Y + 38


                        ' Buttons 36, 64, 73 and 74 belong to answers 1 to 4; while one is in
                        ' state 2 its label drops 2 pixels, and labels past 4 never shift.
                        Select Case i
                            Case 1
                                If Buttons(36).state = 2 Then
                                    strY = strY + 2
                                End If

                            Case 2
                                If Buttons(64).state = 2 Then
                                    strY = strY + 2
                                End If

                            Case 3
                                If Buttons(73).state = 2 Then
                                    strY = strY + 2
                                End If

                            Case 4
                                If Buttons(74).state = 2 Then
                                    strY = strY + 2
                                End If
                        End Select
                        DrawFonte(Choice.ChoiceArray(i), SFML.Graphics.Color.White, strX, strY + 131, 0, GameWindow, False, 6, 0, 0, 1.0F)
                        If ChoiceKeySelect = i Then
                            ' Timer(20) cycles the highlight through frames 1, 2, 3 in 200-unit
                            ' steps, then 1 until 700, where frame 3 shows and the timer resets.
                            ' Frame n is read at x = 58*n, so the strip's first 58 pixels are
                            ' never used.
                            TimerDraw = Timer(20)
                            If TimerDraw < 200 Then
                                SpriteEnum = 1
                            ElseIf TimerDraw < 400 And TimerDraw >= 200 Then
                                SpriteEnum = 2
                            ElseIf TimerDraw < 600 And TimerDraw >= 400 Then
                                SpriteEnum = 3
                            ElseIf TimerDraw < 700 Then
                                SpriteEnum = 1
                            Else
                                SpriteEnum = 3
                                Timer(20) = 0
                            End If
                            RenderAnimation(Tex_MapAnim(21), strX - 7, Y + 131 - 13 + 14, 58 * SpriteEnum, 0, 58, 41, 58, 41, dfColor, 0, 0, False, False, 0)
                        End If

                    Next
                Catch ex As NullReferenceException
                    ' A NullReferenceException ends this pass; the answers are drawn again on
                    ' the next frame.
                    Exit Do
                End Try
                Exit Do
            Loop
        End If


    End Sub


    Sub Input_Dialog(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim ClearUI As Boolean = False
        Dim i As Integer
        Dim buttonEnum As UShort

        Select Case Handle
            Case 1 'down
                HandleMouseDownByWindow(21, Choice.Max, buttonEnum)
            Case 2 'up

                ' Each slot is tested on release; a hit on any answer button stores the slot
                ' number i, not the button id, as the choice.
                For i = 1 To Choice.Max
                    buttonEnum = HandleMouseUpByWindow(21, i, ClearUI)

                    Select Case buttonEnum
                        Case 36, 64, 73, 74
                            Choice.myChoice = i
                            Send_Choice()
                    End Select

                    ' ClearUI, set by the release handler, stops later slots from being tested.
                    If ClearUI = True Then
                        Exit Sub
                    End If
                Next
        End Select
    End Sub


End Module

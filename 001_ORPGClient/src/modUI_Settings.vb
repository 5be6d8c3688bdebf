''' <summary>
''' Draws the settings menu from TempOptions and edits TempOptions through its buttons. Button 160
''' calls SaveTempOptions and 161 calls ResetTempOptions, and each then returns to menu GUI 9.
''' Fullscreen is tied to the resolution: button 153 turns it on only when the selected resolution
''' equals the desktop size, and stepping to another size turns it off.
''' </summary>
Module modUI_Settings

    Public Sub DrawUI_Settings(x As Integer, y As Integer, size As Vector2)
        Dim myText As String

        Try
            ' The view from GetScreenView(SETTINGS) is set here and reset after the Try block, so
            ' an exception does not leave it active.
            SetGameView(True, GetScreenView(UIEnum.SETTINGS))
            x = x
            y = y

            Dim picIndex As Integer = GUIWindow(27).pic
            ' The backdrop is drawn at its texture's full size.
            RenderTexture(Tex_UI(picIndex).graphic.texture, x, y, 0, 0, Tex_UI(picIndex).graphic.texture.Size.X, Tex_UI(picIndex).graphic.texture.Size.Y, Tex_UI(picIndex).graphic.texture.Size.X, Tex_UI(picIndex).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawUITitle(UIEnum.SETTINGS, New Vector2(x, y - 1), Lang.Custom, Nothing, 4)

            ' Language
            DrawFonte(GetText(212, Nothing), ColorRGBA(90, 20, 77, 255), x + 48, y + 40, 0, GameWindow, False, 3, 0, 0, 1)
            ' Language names are literal strings in fixed positions, not looked up with GetText.
            For i = 0 To 1
                DrawFonte(IIf(i = 0, "Español", "English"), ColorRGBA(90, 20, 77, 255), x + 43 + (i * 70), y + 65, 0, GameWindow, False, 3, 0, 0, 1)
            Next

            ' Resolution
            DrawFonte(GetText(213, Nothing), ColorRGBA(90, 20, 77, 255), x + 48, y + 90, 0, GameWindow, False, 3, 0, 0, 1)
            ' Shows the width and height for the TempOptions.Resolution index as "WxH".
            myText = SetScreenResolution(TempOptions.Resolution).x & "x" & SetScreenResolution(TempOptions.Resolution).y
            DrawFonte(myText, ColorRGBA(90, 20, 77, 255), AlignCenter(myText, x + 92, 3), y + 115, 0, GameWindow, False, 3, 0, 0, 1)
            ' Resolution Fullscreen
            DrawFonte(GetText(98, Nothing), ColorRGBA(90, 20, 77, 255), x + 196, y + 90, 0, GameWindow, False, 3, 0, 0, 1)
            For i = 0 To 1
                ' Fullscreen choices reuse texts 334 and 335, the same pair as the cursor choices.
                DrawFonte(GetText(334 + i, Nothing), ColorRGBA(90, 20, 77, 255), x + 192 + (i * 56), y + 115, 0, GameWindow, False, 3, 0, 0, 1)
            Next

            ' Cursor
            DrawFonte(GetText(332, Nothing), ColorRGBA(90, 20, 77, 255), x + 48, y + 140, 0, GameWindow, False, 3, 0, 0, 1)

            For i = 0 To 1
                DrawFonte(GetText(334 + i, Nothing), ColorRGBA(90, 20, 77, 255), x + 43 + (i * 56), y + 165, 0, GameWindow, False, 3, 0, 0, 1)
            Next

            ' Current Show
            DrawFonte(GetText(333, Nothing), ColorRGBA(90, 20, 77, 255), x + 196, y + 140, 0, GameWindow, False, 3, 0, 0, 1)
            For i = 0 To 1
                DrawFonte(GetText(336 + i, Nothing), ColorRGBA(90, 20, 77, 255), x + 192 + (i * 57), y + 165, 0, GameWindow, False, 3, 0, 0, 1)
            Next

            DrawButtonByWindow(27, 50, 255)

            ' When the chosen resolution differs from the desktop size, a 120-alpha black strip
            ' covers the fullscreen choices, matching button 153, which refuses fullscreen in that
            ' case.
            If myDesktopSize.Width <> SetScreenResolution(TempOptions.Resolution).x Or myDesktopSize.Height <> SetScreenResolution(TempOptions.Resolution).y Then
                RenderTexture(Tex_White, x + 170, y + 114, 0, 0, 138, 20, 138, 20, ColorRGBA(0, 0, 0, 120), GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        Catch ex As Exception
        End Try

        SetGameView(False, GetScreenView(UIEnum.SETTINGS))
    End Sub

    Public Sub Input_MenuSettings(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case InputTypes.MouseDown
                If mouseButton = MOUSE.Left Then
                    ' State 2 marks the press, and MouseUp applies the action only to a button
                    ' still in that state.
                    Buttons(buttonNum).state = 2
                Else
                End If
            Case InputTypes.MouseUp
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = MOUSE.Left Then
                        Select Case buttonNum
                            Case 149 : TempOptions.Language = "ES"
                            Case 150 : TempOptions.Language = "EN"
                            Case 151
                                ' The resolution index is capped at 8: from 8, pressing 151 leaves
                                ' it at 8.
                                If TempOptions.Resolution + 1 <= 8 Then TempOptions.Resolution += 1
                                ' After the step, fullscreen is switched off if the new size
                                ' differs from the desktop size in width or height.
                                If myDesktopSize.Width <> SetScreenResolution(TempOptions.Resolution).x Or myDesktopSize.Height <> SetScreenResolution(TempOptions.Resolution).y Then TempOptions.Fullscreen = False
                            Case 152
                                ' The lower bound is 0, so these buttons keep the index within 0
                                ' to 8.
                                If TempOptions.Resolution > 0 Then TempOptions.Resolution -= 1
                                If myDesktopSize.Width <> SetScreenResolution(TempOptions.Resolution).x Or myDesktopSize.Height <> SetScreenResolution(TempOptions.Resolution).y Then TempOptions.Fullscreen = False
                            Case 153
                                ' Fullscreen is set only when width and height both match the
                                ' desktop; otherwise the click leaves it unchanged.
                                If myDesktopSize.Width = SetScreenResolution(TempOptions.Resolution).x Then
                                    If myDesktopSize.Height = SetScreenResolution(TempOptions.Resolution).y Then TempOptions.Fullscreen = True
                                End If
                            Case 290 : TempOptions.Fullscreen = False
                            Case 160
                                SaveTempOptions()
                                MenuGUIs = 9
                            Case 161
                                ResetTempOptions()
                                MenuGUIs = 9
                            Case 157 : MenuState(RenderState.Credits)
                            Case 200
                                TempOptions.WindowsCursor = True
                            Case 201
                                TempOptions.WindowsCursor = False
                            Case 202
                                ' CaptureQuality stores a file extension string, upper case with a
                                ' leading dot.
                                TempOptions.CaptureQuality = ".PNG"
                            Case 203
                                TempOptions.CaptureQuality = ".JPG"
                        End Select
                    End If
                End If
        End Select
    End Sub

End Module

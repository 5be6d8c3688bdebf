''' <summary>
''' Shows the account-recovery form, which has an email field, a captcha field and the captcha code,
''' and reacts to its buttons. The draw routine reads GetUserStr and getuserSelBox, and the input
''' routine sets getuserSelBox when a field is clicked, so the caret moves to that field. The Play
''' button passes control to MenuState with the SendGetUsername request.
''' </summary>
Module modUI_GetUsername
    '--------------------------------------------------------------------
    Public Sub DrawUI_GetUsername(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim tWidth As Integer, tHeight As Integer, i As Integer, msg As String, legend As String

        Try
            SetGameView(True, ScreenZoom)

            tWidth = X
            tHeight = Y
            Dim guiIndex = GUIWindow(GUIWINDOW_GETNAME).pic

            With Tex_UI(guiIndex).graphic.texture
                RenderTexture(Tex_UI(guiIndex).graphic.texture, tWidth, tHeight, 0, 0, .Size.x, .Size.y, .Size.x, .Size.y, dfColor, GameWindow)
            End With

            DrawUITitle(UIEnum.GETUSERNAME, New Vector2(tWidth, tHeight - 1), Lang.Custom)

            ' Index 0 of GetUserStr is skipped. Entry i is drawn next to window button i + 1, so
            ' field 1 is the email and any later field uses the captcha label.
            For i = 1 To GetUserStr.Length - 1
                If i = 1 Then
                    msg = GetText(MsgType.Msg_AccountEmail)
                    legend = GetUserStr(i)
                Else
                    msg = GetText(MsgType.Msg_CaptchaText)
                    legend = GetUserStr(i)
                End If

                With GUIWindow(GUIWINDOW_GETNAME)
                    ' The captcha label sits 49 pixels above its field, while the email label sits
                    ' 20 pixels above.
                    DrawFonte($"{msg}:", dfColor, tWidth + 26, (tHeight + Buttons(.button(i + 1)).Y) - IIf(i = 2, 49, 20), , GameWindow, , 6)
                End With

                DrawFonte($"{legend}{IIf(getuserSelBox = i, menuShowLine, "")}", dfColor, CInt(tWidth + Buttons(GUIWindow(GUIWINDOW_GETNAME).button(1 + i)).X + 6), (tHeight + Buttons(GUIWindow(GUIWINDOW_GETNAME).button(1 + i)).Y) - IIf(i = 2, 0, 1), , GameWindow)
            Next

            ' A code is generated only when Captcha is empty, so the same code stays on screen
            ' from frame to frame until something else changes it.
            If String.IsNullOrEmpty(Captcha) Then Captcha = $"DSO{rand(100, 999)}"
            DrawFonte(Captcha.ToUpper, getColor.Yellow, AlignCenter(Captcha.ToUpper, tWidth + 174, 2) + 2, tHeight + 94, , GameWindow, , 2)

            DrawButtonByWindow(GUIWINDOW_GETNAME)

        Catch ex As Exception

        End Try

        ' The view is reset after the Try, even when drawing fails silently.
        SetGameView(False, ScreenZoom)
    End Sub

    '--------------------------------------------------------------------
    Public Sub Input_MenuGetUsername(ByVal buttonNum As Integer, ByVal mouseButton As Byte, ByVal mouseHandle As Byte)
        Select Case mouseHandle

            Case =ButtonInputState.Down
                If mouseButton = MOUSE.Left Then 'Mouse Left
                    Buttons(buttonNum).state = ButtonInputState.Pressed
                Else

                End If

            Case =ButtonInputState.Up
                If Buttons(buttonNum).state = ButtonInputState.Pressed Then
                    If mouseButton = MOUSE.Left Then 'Mouse Left

                        Select Case buttonNum
                            Case BUTTON_GETUSERVOLTAR
                                MenuGUIs = InterfaceWindow.UI_MainMenu

                            Case BUTTON_GETUSERWRITING1 To BUTTON_GETUSERWRITING2
                                ' The two input buttons map to fields 1 and 2, matching the
                                ' indices used by the draw loop.
                                getuserSelBox = buttonNum - BUTTON_GETUSERWRITING1 + 1
                            Case BUTTON_GETUSERPLAY
                                MenuState(MenuStateType.SendGetUsername)

                        End Select

                    Else

                    End If

                End If

        End Select
    End Sub

    '--------------------------------------------------------------------
End Module

''' <summary>
''' Draws a change-password form from window 34 and validates and sends it when the confirm button
''' is released. AccountStr indices 1 to 5 are the form's rows: row i's text box is button(i + 2) of
''' window 34, rows 2 to 4 are masked with asterisks, and row 5 is checked against Captcha.
''' accountSelBox selects the row that shows the cursor, and both drawing and input rely on it. A
''' new captcha is generated after every confirm attempt, whether it fails or succeeds.
''' </summary>
Module modUI_ChangePassword
    Public Sub DrawUI_ChangePassword(X As Integer, Y As Integer, Size As Vector2)
        Try
            SetGameView(True, ScreenZoom)

            '----- SET PIC IMG
            Dim tempVar As Integer = X
            Dim tempVar2 As Integer = Y
            Dim tmpPic As Integer = GUIWindow(34).pic
            RenderTexture(Tex_UI(tmpPic).graphic.texture, tempVar, tempVar2, 0, 0, Tex_UI(tmpPic).graphic.texture.Size.X, Tex_UI(tmpPic).graphic.texture.Size.Y, Tex_UI(tmpPic).graphic.texture.Size.X, Tex_UI(tmpPic).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            '----- DRAW TITLE
            DrawUITitle(UIEnum.CHANGEPASSWORD, New Vector2(X, Y - 1), Lang.Custom, Nothing, 4)

            '----- DRAW Account Texts 
            Dim a, b As String

            ' Index 0 of AccountStr is never used; any rows beyond 5 would all get the Case Else
            ' label.
            For i As Integer = 1 To AccountStr.Length - 1
                Select Case i
                    Case 1
                        'Account
                        a = GetText(258)
                        b = AccountStr(i)
                    Case 2
                        a = GetText(417)
                        b = ReplaceChar(AccountStr(i), "*")
                    Case 3
                        'Pass
                        a = GetText(260)
                        b = ReplaceChar(AccountStr(i), "*")
                    Case 4
                        'Conf Pass
                        a = GetText(261)
                        b = ReplaceChar(AccountStr(i), "*")
                    Case Else
                        a = GetText(262)
                        b = AccountStr(i)
                End Select

                ' Row 5's label sits 49 pixels above its box, while the other labels sit 20 pixels
                ' above.
                DrawFonte($"{a}:", dfColor, tempVar + 26, tempVar2 + Buttons(GUIWindow(34).button(i + 2)).y - IIf(i = 5, 49, 20), 0, GameWindow, False, 6, 0, 0, 1.0F)
                ' The cursor marker menuShowLine is appended only to the row matching
                ' accountSelBox.
                DrawFonte($"{b}{IIf(accountSelBox = i, menuShowLine, "")}", dfColor, tempVar + Buttons(GUIWindow(34).button(2 + i)).X + 6, tempVar2 + Buttons(GUIWindow(34).button(2 + i)).y - IIf(i = 5, 0, 1), 0, GameWindow, False, 1, 0, 0, 1.0F)
            Next

            ' The captcha is created lazily on first draw as "DSO" plus the number from rand(100,
            ' 999), e.g. DSO512.
            If String.IsNullOrEmpty(Captcha) Then
                Captcha = $"DSO{rand(100, 999)}"
            End If

            ' Drawn uppercase and centred around X + 174, which matches the uppercase form used in
            ' the confirm check.
            DrawFonte(Captcha.ToUpper, getColor.Yellow, AlignCenter(Captcha.ToUpper(), tempVar + 174, 2) + 2, tempVar2 + 205, 0, GameWindow, False, 2, 0, 0, 1.0F)

            '----- DRAW BUTTON
            DrawButtonByWindow(34, 50, 255)
        Catch ex As Exception : End Try
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub Input_MenuChangePassword(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case 1
                If mouseButton = 1 Then
                    Buttons(buttonNum).state = 2
                End If
            Case 2
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = 1 Then
                        Select Case buttonNum
                            ' State 17 maps to window 69 in clsMenuUI.GetNum, the window
                            ' DrawUI_Account draws.
                            Case 239
                                'Back
                                MenuGUIs = 17
                            Case 240
                                'Confirm

                                For i As Integer = 1 To UBound(AccountStr)
                                    ' Any empty row aborts the attempt with a notice and a fresh
                                    ' captcha, so the user must retype the captcha row.
                                    If String.IsNullOrEmpty(AccountStr(i)) = True Then
                                        CreateGameNotify(GetText(559), False)
                                        Captcha = CreateCaptcha()
                                        Return
                                    End If
                                Next

                                ' The captcha row must equal the uppercased captcha exactly.
                                If AccountStr(5) <> Captcha.ToUpper() Then
                                    CreateGameNotify(GetText(560), False)
                                    Captcha = CreateCaptcha()
                                    Exit Sub
                                End If

                                ' The new password and its confirmation must match before anything
                                ' is sent.
                                If AccountStr(3) <> AccountStr(4) Then
                                    CreateGameNotify(GetText(561), False)
                                    Captcha = CreateCaptcha()
                                    Exit Sub
                                End If

                                ' Only rows 1 to 3 go to the server; the confirmation and captcha
                                ' are checked locally only.
                                Send_ChangePassword(AccountStr(1), AccountStr(2), AccountStr(3))
                                Captcha = CreateCaptcha()
                            Case 241 To 245
                                'Textboxes 
                                accountSelBox = buttonNum - 240
                        End Select
                    End If
                End If
        End Select
    End Sub
End Module

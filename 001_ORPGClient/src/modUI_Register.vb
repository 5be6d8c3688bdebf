''' <summary>
''' Draws the account registration form and handles its buttons: text fields, captcha,
''' terms-of-service checkbox and link. Clicking a field button sets registerSelBox, and the draw
''' routine uses it to append menuShowLine to that field alone.
''' </summary>
Module modUI_Register
    Private Const URL_TERMSANDCOND As String = "https://www.game.example/legal/terms-of-service.html"

    Public Sub DrawUI_Register(X As Integer, Y As Integer, Size As Vector2)
        Dim myText As String
        Dim RegisterLine(6) As String

        Try
            ' The zoomed view set here is reset after the Try block, so it is restored even if
            ' drawing throws.
            SetGameView(True, ScreenZoom)
            X = X
            Y = Y

            RenderTexture(Tex_UI(89).graphic.texture, X, Y, 0, 0, GUIWindow(48).Width, GUIWindow(48).Height, GUIWindow(48).Width, GUIWindow(48).Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawUITitle(UIEnum.REGISTER, New Vector2(X, Y - 7), Lang.Custom, Nothing, 4)

            ' Only the field matching registerSelBox gets menuShowLine; the others stay Nothing
            ' and add no text.
            For i = 1 To 6
                If i = registerSelBox Then
                    RegisterLine(i) = menuShowLine
                End If
            Next

            For i = 1 To RegisterStr.Length - 1
                ' Fields 3 and 4 are drawn through ReplaceChar with "*" rather than as typed.
                If i = 3 OrElse i = 4 Then
                    myText = ReplaceChar(RegisterStr(i), "*") & RegisterLine(i)
                Else
                    myText = RegisterStr(i) & RegisterLine(i)
                End If

                ' Field i takes label text 257 + i and button 180 + i: field 2 uses text 259 over
                ' button 182, and field 5's label sits 49 pixels up instead of 20.
                DrawFonte(GetText(257 + i, Nothing) & ":", dfColor, X + 26, CInt(Y + Buttons(180 + i).Y - IIf(i = 5, 49, 20)), 0, GameWindow, False, 6, 0, 0, 1)
                DrawFonte(myText, dfColor, CInt(X + Buttons(180 + i).X + 6), CInt(Y + Buttons(180 + i).Y - IIf(i = 5, 0, 1)), 0, GameWindow, False, 1, 0, 0, 1)
            Next
            ' Generated only while Captcha is Nothing, so it stays fixed across frames.
            If Captcha Is Nothing Then Captcha = "DSOB" & rand(10, 99)
            DrawFonte(Captcha.ToUpper(), getColor.Yellow, AlignCenter(Captcha.ToUpper(), X + 174, 2) + 2, Y + 205, 0, GameWindow, False, 2, 0, 0, 1)
            DrawFonte(GetText(427, Nothing), ColorRGBA(90, 20, 77, 255), X + 49, Y + 262, 0, GameWindow, False, 3, 12, 225, 1)
            DrawFonte(GetText(664, Nothing), modUI_Menu.TermsOfServiceColor, X + IIf(GetClientLanguage() = MyLanguage.ES, 49, 73), Y + 274, 0, GameWindow, False, 3, 0, 0, 1)
            If TermsOfServiceBool Then RenderTexture(Tex_UI(12).graphic.texture, X + Buttons(246).X, Y + Buttons(246).Y, 0, 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawButtonByWindow(48, 50, 255)
        Catch ex As Exception
        End Try

        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub Input_MenuRegister(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case InputTypes.MouseDown
                If mouseButton = MOUSE.Left Then
                    ' State 2 marks the press, and MouseUp below acts only on a button still in
                    ' that state, so a click must begin on the same button.
                    Buttons(buttonNum).state = 2
                Else
                End If
            Case InputTypes.MouseUp
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = MOUSE.Left Then
                        Select Case buttonNum
                            Case 86 : BackToMenu()
                            Case 89
                                ' Registration proceeds only if CanRegister allows it; otherwise
                                ' the click does nothing.
                                If modUI_Menu.CanRegister() Then
                                    MenuState(0)
                                End If
                            Case 181 To 185
                                ' Buttons 181 to 185 select fields 1 to 5.
                                registerSelBox = buttonNum - 180
                            Case 246 : TermsOfServiceBool = Not TermsOfServiceBool
                            Case 247 : modUI_Url.GoToURL(URL_TERMSANDCOND)
                        End Select
                    End If
                End If
        End Select
    End Sub

End Module

''' <summary>
''' Draws the password reset form of GUI window 70, with two input fields plus a captcha, and
''' handles its buttons; restartpwSelBox decides which field shows menuShowLine.
''' </summary>
Module modUI_ResetPassword

    Public Sub DrawUI_ResetPassword(X As Integer, Y As Integer, Size As Vector2)
        Dim sDraw As String, sDraw2 As String

        Try
            SetGameView(True, ScreenZoom)
            X = X
            Y = Y

            ' The drawn area comes from the texture's size, not from the window's size.
            Dim ImageIndex As Integer = GUIWindow(70).pic
            RenderTexture(Tex_UI(ImageIndex).graphic.texture, X, Y, 0, 0, Tex_UI(ImageIndex).graphic.texture.Size.X, Tex_UI(ImageIndex).graphic.texture.Size.Y, Tex_UI(ImageIndex).graphic.texture.Size.X, Tex_UI(ImageIndex).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawUITitle(UIEnum.RESETPASSWORD, New Vector2(X, Y - 1), Lang.Custom, Nothing, 4)

            For i = 1 To ResetPassStr.Length - 1
                ' Field 1 is labelled with text 259 and field 2 with text 262; positions come from
                ' the window's buttons 2 and 3.
                If i = 1 Then
                    sDraw = GetText(259, Nothing)
                    sDraw2 = ResetPassStr(i)
                Else
                    sDraw = GetText(262, Nothing)
                    sDraw2 = ResetPassStr(i)
                End If

                DrawFonte(sDraw & ":", dfColor, X + 26, CInt(Y + Buttons(GUIWindow(70).button(i + 1)).Y - IIf(i = 2, 49, 20)), 0, GameWindow, False, 6, 0, 0, 1)
                DrawFonte(sDraw2 & IIf(restartpwSelBox = i, menuShowLine, ""), dfColor, CInt(X + Buttons(GUIWindow(70).button(1 + i)).X + 6), CInt(Y + Buttons(GUIWindow(70).button(1 + i)).Y - IIf(i = 2, 0, 1)), 0, GameWindow, False, 1, 0, 0, 1)
            Next
            ' Filled only when null or empty, so the value persists between frames.
            If String.IsNullOrEmpty(Captcha) Then Captcha = "DSO" & rand(100, 999)
            DrawFonte(Captcha.ToUpper(), getColor.Yellow, AlignCenter(Captcha.ToUpper(), X + 174, 2) + 2, Y + 94, 0, GameWindow, False, 2, 0, 0, 1)
            DrawButtonByWindow(70, 50, 255)

        Catch ex As Exception
        End Try

        ' Restores the view after the Try block even when drawing fails.
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub Input_MenuResetPassword(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case InputTypes.MouseDown
                If mouseButton = MOUSE.Left Then
                    ' State 2 records the press, so MouseUp acts only when the press started on
                    ' this button.
                    Buttons(buttonNum).state = 2
                Else
                End If
            Case InputTypes.MouseUp
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = MOUSE.Left Then
                        Select Case buttonNum
                            Case 358 : MenuGUIs = 17
                            ' Buttons 362 and 363 select fields 1 and 2.
                            Case 362 To 363 : restartpwSelBox = buttonNum - 361
                            Case 364 : MenuState(18)
                        End Select
                    End If
                End If
        End Select
    End Sub

End Module

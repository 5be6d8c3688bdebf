''' <summary>
''' Draws the account menu from window 69's picture, title and buttons, and turns clicks on its four
''' buttons into menu state changes. Input works in two steps: mouseHandle 1 with the left button
''' arms a button by setting its state to 2, and mouseHandle 2 acts only on an armed button.
''' </summary>
Module modUI_Account
    Public Sub DrawUI_Account(X As Integer, Y As Integer, Size As Vector2)
        ' Drawing errors are swallowed here, so the view reset after the Try block still runs.
        Try
            SetGameView(True, ScreenZoom)

            '----- SET PIC IMG
            Dim tempVar As Integer = X
            Dim tempVar2 As Integer = Y
            Dim tmpPic As UShort = GUIWindow(69).pic
            ' The whole texture is drawn unscaled at X, Y, with source and destination sizes both
            ' taken from the texture's own size.
            RenderTexture(Tex_UI(tmpPic).graphic.texture, tempVar, tempVar2, 0, 0, Tex_UI(tmpPic).graphic.texture.Size.X, Tex_UI(tmpPic).graphic.texture.Size.Y, Tex_UI(tmpPic).graphic.texture.Size.X, Tex_UI(tmpPic).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            '----- DRAW TITLE
            DrawUITitle(UIEnum.ACCOUNT, New Vector2(X, Y - 1), Lang.Custom, Nothing, 4)

            '----- DRAW BUTTON
            DrawButtonByWindow(69, 50, 255)
        Catch ex As Exception

        End Try
        ' Restores the view switched on at the start, even when drawing threw.
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub Input_MenuAccount(buttonNum As Integer, mouseButton As Byte, mouseHandle As Byte)
        Select Case mouseHandle
            Case 1
                If mouseButton = 1 Then
                    Buttons(buttonNum).state = 2
                End If
            Case 2
                ' A release counts only on a button that was armed by the earlier press.
                If Buttons(buttonNum).state = 2 Then
                    If mouseButton = 1 Then
                        Select Case buttonNum
                            Case 354
                                'Change Password
                                MenuGUIs = 15
                                ' accountSelBox 1 puts the text cursor on the first row, because
                                ' DrawUI_ChangePassword draws the cursor on the row whose index
                                ' equals accountSelBox.
                                accountSelBox = 1
                            Case 355
                                'Get User
                                MenuGUIs = 19
                                getuserSelBox = 1
                            Case 356
                                'Restart PW
                                MenuGUIs = 18
                                restartpwSelBox = 1
                            Case 357
                                'Back
                                MenuGUIs = 9
                        End Select
                    End If
                End If
        End Select
    End Sub
End Module

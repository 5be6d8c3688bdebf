''' <summary>
''' Draws the login window and handles its buttons. The email and password text, the idOn focus flag
''' and Options.SaveID are shared between the two routines. Clicking a text field sets idOn, and the
''' draw routine then places the caret in that field. Login, register and forgot-password go through
''' MenuState or set up the registration state, and register and forgot-password first require a
''' live connection.
''' </summary>
Module modUI_Login
    Public Sub DrawUI_Login(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)

        Try
            SetGameView(True, ScreenZoom)

            If AtenuarType = 0 And MontoAtenuar < 250 Then ' Only get real figures while not fading [OUT]

                Dim dx As Integer, dy As Integer, limit As String

                With GUIWindow(GUIWINDOW_LOGIN)
                    If .Zoom Then
                    End If

                    ' The Size argument is replaced by the window's own width and height, so the
                    ' value the caller passed is not used for drawing.
                    Size = New Vector2(.Width, .Height)
                    dx = X
                    dy = Y

                    RenderTexture(Tex_UI(GUIWindow(GUIWINDOW_LOGIN).pic).graphic.texture, dx, dy, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)

                    DrawUITitle(UIEnum.UI_MENU_LOGIN, New Vector2(dx, dy), Lang.Custom)

                    DrawFonte(GetText(MsgType.Msg_Email), dfColor, dx + 23, dy + 37, , GameWindow, , 6)
                    ' When idOn is True the caret follows the email text, and otherwise it follows
                    ' the password text, so only one field shows it at a time.
                    limit = $"{idDialogue}{IIf(idOn, menuShowLine, "")}"
                    DrawFonte(limit, dfColor, dx + 26, dy + 57, , GameWindow)
                    DrawFonte(GetText(MsgType.Msg_Password), dfColor, dx + 23, dy + 78, , GameWindow, , 6)
                    ' The password is drawn masked with "*" through ReplaceChar, while the
                    ' unmasked text stays in passCorrect.
                    limit = $"{ReplaceChar(passCorrect, "*")}{IIf(idOn, "", menuShowLine)}"
                    DrawFonte(limit, dfColor, dx + 26, dy + 100, , GameWindow)

                    DrawButtonByWindow(GUIWINDOW_LOGIN)

                    DrawFonte(GetText(MsgType.Msg_SaveUsername), dfColor, dx + 223, dy + 36, , GameWindow, , 6)
                    ' The check mark is drawn at the save-username button's own position, so it
                    ' moves if that button moves.
                    If Options.SaveID Then
                        RenderTexture(Tex_UI(GUIWINDOW_ZOOM_CHECKED).graphic.texture, dx + Buttons(BUTTON_LOGIN_SAVEUSER).X, dy + Buttons(BUTTON_LOGIN_SAVEUSER).Y, 0, 0, 16, 16, 16, 16, dfColor, GameWindow)
                    End If

                End With


            End If
        Catch ex As Exception
            ' Unlike the other menu screens, drawing errors here are written to the trace output
            ' instead of being ignored.
            System.Diagnostics.Trace.WriteLine(ex.ToString())

        End Try

        SetGameView(False, ScreenZoom)

    End Sub

    '--------------------------------------------------------------------
    Public Sub Input_MenuLogin(ByVal buttonNum As Integer, ByVal mouseButton As Byte, ByVal mouseHandle As Byte)
        Select Case mouseHandle

            Case =ButtonInputState.Down
                If mouseButton = MOUSE.Left Then 'Mouse Left
                    Buttons(buttonNum).state = ButtonInputState.Pressed
                Else

                End If

            Case =ButtonInputState.Up
                ' The action runs only on a left-button release over a button that was marked
                ' Pressed by an earlier mouse-down.
                If Buttons(buttonNum).state = ButtonInputState.Pressed Then
                    If mouseButton = MOUSE.Left Then 'Mouse Left

                        Select Case buttonNum
                            Case BUTTON_LOGIN_LOGIN
                                ' Moving to class select depends on IsUserLegal accepting the
                                ' current email and password text.
                                If IsUserLegal(idDialogue, passCorrect) Then
                                    MenuState(MenuStateType.ClassSelect)
                                End If

                            Case BUTTON_LOGIN_REGISTER
                                ' Registration resets the form before showing it: terms unticked,
                                ' focus on field 1, five fields cleared and a new captcha. Without
                                ' a connection, the internet check runs instead.
                                If IsConnected() Then
                                    InitUI(UIEnum.REGISTER)
                                    MenuGUIs = InterfaceWindow.UI_CreateAccount
                                    TermsOfServiceBool = False
                                    registerSelBox = 1
                                    For i = 1 To 5
                                        RegisterStr(i) = vbNullString
                                    Next
                                    Captcha = CreateCaptcha()
                                Else
                                    CheckInternetConnection(True)
                                End If
                            Case BUTTON_LOGIN_FORGOT
                                If IsConnected() Then
                                    MenuState(MenuStateType.GetUserName)
                                Else
                                    CheckInternetConnection(True)
                                End If

                            Case BUTTON_LOGIN_ACCCONFIG
                                MenuState(MenuStateType.GameInit)

                            Case BUTTON_LOGIN_OPTIONS
                                MenuState(MenuStateType.Options)

                            Case BUTTON_LOGIN_WRITING1
                                idOn = True

                            Case BUTTON_LOGIN_WRITING2
                                idOn = False
                            Case BUTTON_LOGIN_SAVEUSER
                                ' Turning the option off also clears the saved username.
                                Options.SaveID = Not Options.SaveID
                                If Not Options.SaveID Then Options.Username = vbNullString

                            Case BUTTON_LOGIN_EXIT
                                DestroyGame()

                        End Select

                    Else

                    End If

                End If

        End Select
    End Sub

    '--------------------------------------------------------------------
End Module

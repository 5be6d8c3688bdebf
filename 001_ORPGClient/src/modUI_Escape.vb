''' <summary>
''' Draws the escape menu and dispatches its button clicks. DrawUI_Escape places the window at its
''' UI position, divided by ScreenZoom when the window is zoomed, and draws the background, title
''' and exit button. Input_EscapeMenu maps buttons 1 to 5 to Help, Options, Keyboard, logging out
''' and shutting the game down.
''' </summary>
Module modUI_Escape


    Public Sub DrawUI_Escape()

        ' Drawing errors are swallowed, but the closing SetGameView call sits after the Try block,
        ' so the view set here is reset even when drawing throws.
        Try
            SetGameView(True, GetScreenView(UIEnum.EscapeMenu))


            Dim tempX As Integer
            Dim tempY As Integer
            Dim tempSizeX As Integer
            Dim tempSizeY As Integer

            With GUIWindow(UIEnum.ESCAPEMENU)
                If .Zoom Then
                    tempX = GetUIPos(UIEnum.EscapeMenu).X / ScreenZoom
                    tempY = GetUIPos(UIEnum.EscapeMenu).Y / ScreenZoom
                Else
                    tempX = GetUIPos(UIEnum.EscapeMenu).X
                    tempY = GetUIPos(UIEnum.EscapeMenu).Y
                End If
                tempSizeX = GUIWindow(UIEnum.ESCAPEMENU).Width
                tempSizeY = GUIWindow(UIEnum.ESCAPEMENU).Height

                RenderTexture(Tex_UI(GUIWindow(UIEnum.ESCAPEMENU).pic).graphic.texture, tempX, tempY, 0, 0, tempSizeX, tempSizeY, tempSizeX, tempSizeY, dfColor, GameWindow)



                DrawUITitle(UIEnum.EscapeMenu, New Vector2(tempX, tempY), Lang.Custom)

                ' The exit button is drawn only when CanDrawButton allows button 0.
                If (CanDrawButton(UIEnum.EscapeMenu, 0)) Then
                    DrawButtonByWindow(UIEnum.ESCAPEMENU, EscapeMenuButton.Exit)
                End If
            End With

        Catch ex As Exception
        End Try

        SetGameView(False, GetScreenView(UIEnum.EscapeMenu))
    End Sub

    Sub Input_EscapeMenu(myButton As Byte, Handle As Byte)
        Dim Swap As Boolean

        Select Case Handle
            ' Mouse-down and double-click pass only the exit button to HandleMouseDownByWindow.
            Case InputTypes.MouseDown, InputTypes.DoubleClick
                HandleMouseDownByWindow(UIEnum.ESCAPEMENU, EscapeMenuButton.Exit)
            Case InputTypes.MouseUp
                If myButton = MOUSE.Left Then
                    ' Up to 50 buttons are checked, and a Swap set by HandleMouseUpByWindow ends
                    ' the scan.
                    For i As Integer = 1 To 50
                        Select Case HandleMouseUpByWindow(UIEnum.ESCAPEMENU, i, Swap)
                            ' Buttons 1 to 4 first run GUIAction on the escape menu with both
                            ' flags True, then open the chosen window or log out.
                            Case GUIWindow(UIEnum.EscapeMenu).button(1)
                                GUIAction(UIEnum.EscapeMenu, True, True)
                                GUIAction(UIEnum.Help)
                            Case GUIWindow(UIEnum.EscapeMenu).button(2)
                                GUIAction(UIEnum.EscapeMenu, True, True)
                                GUIAction(UIEnum.Options)
                            Case GUIWindow(UIEnum.EscapeMenu).button(3)
                                GUIAction(UIEnum.EscapeMenu, True, True)
                                GUIAction(UIEnum.Keyboard)
                            Case GUIWindow(UIEnum.EscapeMenu).button(4)
                                GUIAction(UIEnum.EscapeMenu, True, True)
                                ' Log-out is sent only while in game, whereas button 5 calls
                                ' DestroyGame without that check.
                                If InGame Then
                                    Send_LogOut()
                                End If
                            Case GUIWindow(UIEnum.EscapeMenu).button(5)
                                DestroyGame()
                        End Select

                        If Swap Then
                            Exit For
                        End If
                    Next

                ElseIf myButton = MOUSE.Right Then

                End If
        End Select

    End Sub


End Module

''' <summary>
''' Draws the background panel of GUI window 63 and routes its mouse input; the drawing takes a
''' language-dependent slice of the BackgroundBox texture.
''' </summary>
Module modUI_Background
    Public BackgroundBox As Integer

    Public Sub DrawUI_Background(X As Integer, Y As Integer, Size As Vector2)
        ' Exits unless BackgroundBox is valid against GraphicFiles(16).Max.
        If NotValid(BackgroundBox, GraphicFiles(16).Max) Then Exit Sub

        ' The X and Y arguments are overwritten, so the panel always sits at window 63's screen
        ' position.
        X = getScreenPositionX(63, 0, False)
        Y = getScreenPositionY(63, 0, False)

        With GUIWindow(63)
            If .Zoom Then
                X /= ScreenZoom
                Y /= ScreenZoom
            End If
        End With

        RenderTexture(Tex_UI(GUIWindow(63).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        DrawUITitle(UIEnum.BACKGROUND, New Vector2(X, Y), Lang.Custom, Nothing, 4)
        ' Source x is the client language value times 467: language 1 starts at 467.
        RenderTexture(Tex_UI(BackgroundBox).graphic.texture, X + 15, Y + 44, CInt(GetClientLanguage()) * 467, 0, 467, 390, 467, 390, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    Public Sub Input_Background(myButton As Byte, Handle As Byte)
        Select Case Handle
            Case &H1
                ' Mouse down goes first to HandleMouseDownByWindow, and handling stops when it
                ' returns True.
                If HandleMouseDownByWindow(UIEnum.BACKGROUND, 50) Then Exit Sub

                Select Case myButton
                    Case &H1

                    Case &H2

                End Select
            Case &H2
                If Input_CloseButton(UIEnum.BACKGROUND, True) Then Exit Sub

                Select Case myButton
                    Case &H1
                        For i = 1 To 50

                        Next

                    Case &H2

                End Select
        End Select
    End Sub

End Module

' Draws the dungeon window and sends the player's dungeon choice. The draw routine renders the
' background and title, then three content banners with level labels at fixed offsets. The input
' routine takes no action on presses. On left release, the first three window buttons send
' minigame requests 8, 9 and 10 with the current selectedMinigameType, and each closes the window
' after sending.
Option Explicit On
Option Strict On

Module modUI_Dungeon

    Public Sub drawUI_Dungeon(ByVal x As Integer, y As Integer, Size As Vector2)
        Dim topLeftPosition As Vector2 = New Vector2(x, y)

        RenderTexture(Tex_UI(GUIWindow(UIEnum.DUNGEON).pic).graphic.texture, topLeftPosition.x, topLeftPosition.y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)
        ' The title is drawn one pixel above the window top.
        DrawUITitle(UIEnum.DUNGEON, New Vector2(topLeftPosition.x, topLeftPosition.y - 1))

        ' The banners are 134 pixels apart, and each level label sits on row y + 70, three pixels
        ' below its banner.
        modUI_ContentGuide.draw_ContentBanner(31, "Toys' Factory", New Vector2(topLeftPosition.x + 8, topLeftPosition.y + 67))
        DrawFonte("Lv.36-56", dfColor, topLeftPosition.x + 77, topLeftPosition.y + 70, render:=GameWindow, centered:=5)

        modUI_ContentGuide.draw_ContentBanner(30, "Nef Khara", New Vector2(topLeftPosition.x + 142, topLeftPosition.y + 67))
        DrawFonte("Lv.56-66", dfColor, topLeftPosition.x + 212, topLeftPosition.y + 70, render:=GameWindow, centered:=5)

        modUI_ContentGuide.draw_ContentBanner(32, "World Boss!", New Vector2(topLeftPosition.x + 276, topLeftPosition.y + 67))
        DrawFonte("Lv.60+", dfColor, topLeftPosition.x + 360, topLeftPosition.y + 70, render:=GameWindow, centered:=5)

    End Sub

    Public Sub inputUI_Dungeon(ByVal myButton As Byte, handle As Byte)
        Dim buttonPressed As Boolean
        Select Case handle
            Case modEnumerations.InputTypes.MouseDown
                Dim getWindowUseItem As UShort
                ' A press that no window element handles reaches this switch, where neither left
                ' nor right click acts.
                If Not HandleMouseDownByWindow(UIEnum.DUNGEON, MAX_LIST, getWindowUseItem) Then
                    Select Case myButton
                        Case 1 'Left Click
                            If handle = modEnumerations.InputTypes.MouseDown Then
                                ' Nothing
                            End If
                        Case 2 'Right Click
                            'not used
                    End Select
                End If
            Case modEnumerations.InputTypes.MouseUp
                If myButton = 1 Then
                    ' A close-button hit returns before any request is sent.
                    If Input_CloseButton(UIEnum.DUNGEON) Then Return

                    For i As Integer = 1 To MAX_LIST
                        Dim buttonID As UShort = HandleMouseUpByWindow(UIEnum.DUNGEON, i, buttonPressed)

                        If buttonID = CUShort(GUIWindow(UIEnum.DUNGEON).button(1)) Then
                            ' Each button sends its own request id together with
                            ' selectedMinigameType and then closes the window.
                            Send_SelectMinigames(8, selectedMinigameType)
                            CloseUI(UIEnum.DUNGEON)
                        ElseIf buttonID = CUShort(GUIWindow(UIEnum.DUNGEON).button(2)) Then
                            Send_SelectMinigames(9, selectedMinigameType)
                            CloseUI(UIEnum.DUNGEON)
                        ElseIf buttonID = CUShort(GUIWindow(UIEnum.DUNGEON).button(3)) Then
                            Send_SelectMinigames(10, selectedMinigameType)
                            CloseUI(UIEnum.DUNGEON)
                        End If
                        ' The scan stops at the first index that reports a button hit.
                        If buttonPressed Then Exit For
                    Next
                ElseIf myButton = 2 Then

                End If

        End Select
    End Sub
End Module

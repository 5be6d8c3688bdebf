' Draws the world-blessing banner and an owner detail window, and handles clicks on both, all from
' the shared WorldBless record. The banner is drawn only while WorldBless.active is set. Clicking
' the banner while it is active reloads the holy_rain_bar texture and calls GUIAction on the owner
' window. That window's first button sends an honor update naming WorldBless.owner.
Option Explicit On

Module modUI_HolyRain

    Public Sub DrawUI_HolyRain()
        If Not WorldBless.active Then Exit Sub

        Try
            ' The game view is switched on for drawing and switched back after the Try block, so
            ' it is restored even when an exception ends the drawing partway through.
            SetGameView(True, ScreenZoom)

            Dim iX As Integer = getScreenPositionX(UIEnum.HOLYRAIN, 0, False)
            ' The banner is placed below the window returned by getClassHabUI(0), offset by that
            ' window's height.
            Dim iY As Integer = GUIWindow(getClassHabUI(0)).Height + getScreenPositionY(UIEnum.HOLYRAIN, 0, False)
            Dim Size As Vector2 = New Vector2(GUIWindow(UIEnum.HOLYRAIN).Width, GUIWindow(UIEnum.HOLYRAIN).Height)

            ' Only a 380 px wide strip of the texture, starting 180 px in, is drawn, and it is
            ' shifted 90 px left of the computed position.
            RenderTexture(Tex_UI(GUIWindow(UIEnum.HOLYRAIN).pic).graphic.texture, iX - 90, iY - 5, 180, 0, 380, Size.Y, 380, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            Dim bTitle As String

            ' Each known buff type builds "<value>x " followed by text 688 filled with that buff's
            ' name; value 2 with BUFF_EXP gives "2x " plus text 688 filled with text 708. Any
            ' other type falls back to "<value>x EXP".
            Select Case WorldBless.type
                Case BuffType.BUFF_DAMAGE
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(528, Nothing)}))
                Case BuffType.BUFF_MP_REGEN
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(529, Nothing)}))
                Case BuffType.BUFF_HP_REGEN
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(530, Nothing)}))
                Case BuffType.BUFF_SP_REGEN
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(531, Nothing)}))
                Case BuffType.BUFF_MAGIC_FIND
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(707, Nothing)}))
                Case BuffType.BUFF_EXP
                    bTitle = String.Format("{0}x {1}", WorldBless.value, GetText(688, {GetText(708, Nothing)}))
                Case Else
                    bTitle = String.Format("{0}x EXP", WorldBless.value)
            End Select
            DrawFonte(bTitle, dfColor, iX + 59, iY, 0, GameWindow, False, 2, 0, 0, 1)

            ' Only Spanish clients get "Por"; every other language shows "By".
            DrawFonte(String.Format("{0} {1}", IIf(GetClientLanguage() = MyLanguage.ES, "Por", "By"), WorldBless.owner), dfColor, iX + 59, iY + 17, 0, GameWindow, False, 2, 0, 0, 1)

            DrawCharacterPaperdoll(WorldBless.sprite, WorldBless.hair, WorldBless.hairtint, WorldBless.paperdoll, New Vector2(iX - 3, iY - 15), Tool.none, False, 1, WorldBless.classes)

            Dim f As String = formatMinutes(WorldBless.time)
            DrawFonte(f, dfColor, iX + 5, iY + 24, 0, GameWindow, False, 8, 0, 0, 1)
        Catch ex As Exception

        End Try
        SetGameView(False, ScreenZoom)
    End Sub

    Public Sub DrawUI_HolyRainOwner(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        RenderTexture(Tex_UI(GUIWindow(UIEnum.HOLYRAINOWNER).pic).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        DrawUITitle(UIEnum.HOLYRAINOWNER, New Vector2(X, Y), Lang.Custom, Nothing, 4)

        DrawCharacterPaperdoll(WorldBless.sprite, WorldBless.hair, WorldBless.hairtint, WorldBless.paperdoll, New Vector2(X + 10, Y + 30), Tool.none, False, 1, WorldBless.classes)

        DrawFonte(WorldBless.owner, dfColor, X + 72, Y + 45, 0, GameWindow, False, 5, 0, 0, 1)
        ' This panel always labels the multiplier as EXP, whatever WorldBless.type is.
        DrawFonte(String.Format("{0}x EXP", WorldBless.value), dfColor, X + 72, Y + 59, 0, GameWindow, False, 5, 0, 0, 1)
    End Sub

    Public Sub Input_HolyRain(myButton As Byte, Handle As Byte)
        Try
            Select Case Handle
                Case 1
                    HandleMouseDownByWindow(UIEnum.HOLYRAIN, 50, 0)
                Case 2
                    If myButton = MOUSE.Left Then
                        If WorldBless.active Then
                            ' The texture's default flag is set before it is reloaded. GUIAction
                            ' is then applied to the owner window, not to the banner itself.
                            Tex_UI(UITexture.holy_rain_bar).[default] = True
                            loadUITexture(UITexture.holy_rain_bar)
                            GUIAction(UIEnum.HOLYRAINOWNER, False, False)
                        End If
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub Input_HolyRainOwner(myButton As Byte, Handle As Byte)
        Dim bclick As Boolean
        Dim button As Integer
        Try
            Select Case Handle
                Case 1
                    HandleMouseDownByWindow(UIEnum.HOLYRAINOWNER, 50, 0)
                Case 2
                    If myButton = MOUSE.Left Then
                        If Input_CloseButton(UIEnum.HOLYRAINOWNER, True) Then Exit Sub
                        ' Scans button indexes 1 to 50 until HandleMouseUpByWindow reports a
                        ' handled click.
                        For i = 1 To 50
                            button = HandleMouseUpByWindow(UIEnum.HOLYRAINOWNER, i, bclick)

                            If button = GUIWindow(UIEnum.HOLYRAINOWNER).button(1) Then
                                ' The owner is identified only by the name stored in WorldBless.
                                Send_UpdatePlayerHonor(0, True, WorldBless.owner)
                            End If

                            ' got what we need with button, exit
                            If bclick = True Then Exit For
                        Next
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module

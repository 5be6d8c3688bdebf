''' <summary>
''' Draws the in-game menu window (GUIWindow 39) and turns clicks on its buttons into GUI actions
''' such as opening the inventory, spells or options. Drawing happens between a SetGameView(True)
''' and SetGameView(False) pair, and the whole window fades while the player's on-screen position
''' lies under it. Clicks take one of two paths. Input_GameMenu relies on the window helpers for
''' mouse down and up. GameMenu_MouseUp hit-tests GlobalX/GlobalY against each button itself, then
''' always calls ResetClickedButtons. SetRECT builds RECT values from integers or from a position
''' and size pair.
''' </summary>
Module modUI_GameMenu

    Public Function SetRECT(x As Integer, y As Integer, width As Integer, height As Integer) As RECT
        SetRECT.x = x
        SetRECT.y = y
        SetRECT.width = width
        SetRECT.height = height
    End Function

    ''' <summary>
    ''' When either vector is Nothing this returns Nothing, which for the RECT structure is a value
    ''' with all four fields zero.
    ''' </summary>
    Public Function SetRECT(Position As Vector2, Size As Vector2) As RECT
        If IsNothing(Position) Or IsNothing(Size) Then Return Nothing
        SetRECT.x = Position.x
        SetRECT.y = Position.y
        SetRECT.width = Size.x
        SetRECT.height = Size.y
    End Function

    Public Structure RECT
        Dim x As Int32
        Dim y As Int32
        Dim width As Int32
        Dim height As Int32
    End Structure

    Public Sub DrawUI_GameMenu()

        'Demo mode does not have menu
        If ServerOption.Demo Then Exit Sub
        If Not GUIWindow(39).Visible Then Exit Sub

        Try
            ' The matching SetGameView(False) sits after the Try block, so the view is restored
            ' even when drawing throws and the exception is swallowed.
            SetGameView(True, GetScreenView(UIEnum.GUI_GAMEMENU))

            With GUIWindow(39)
                Dim X, Y As Integer
                Dim tX, tY As Integer
                Dim W, H As Integer
                Dim new_W, new_H As Double

                ' With Zoom set, the stored UI position is divided by ScreenZoom, so x 400 at zoom
                ' 2 draws at 200. The overlap test below still uses the undivided position.
                If .Zoom Then
                    X = GetUIPos(UIEnum.GUI_GAMEMENU).x / ScreenZoom
                    Y = GetUIPos(UIEnum.GUI_GAMEMENU).y / ScreenZoom
                Else
                    X = GetUIPos(UIEnum.GUI_GAMEMENU).x
                    Y = GetUIPos(UIEnum.GUI_GAMEMENU).y
                End If

                'Get the size of the sprite
                W = Tex_UI(19).Graphic.texture.Size.X
                H = Tex_UI(19).Graphic.texture.Size.Y
                ' The zoomed size is used only for the overlap test; the texture and buttons are
                ' drawn at the unscaled W×H, and that size is read from UI texture 19 whatever
                ' GUIWindow(39).pic holds.
                new_W = W * ScreenZoom
                new_H = H * ScreenZoom

                ' This is the player's pixel position inside the view: the tile offset from the
                ' view's top-left tile, times 32×GameZoom, minus the camera offset. For example,
                ' tile 12, view left 10, zoom 1 and camera 5 give 2×32−5 = 59.
                tX = GetPlayerX(MyIndex) * (32 * GameZoom) - TileView.Left * (32 * GameZoom) - CType(Camera.Left, Integer)
                tY = GetPlayerY(MyIndex) * (32 * GameZoom) - TileView.Top * (32 * GameZoom) - CType(Camera.Top, Integer)
                ' Alpha is fully opaque unless the player's point lies inside the menu box, in
                ' which case the background and every button drop to 50.
                Dim a As Integer = 255
                If IsTriggerBox(New Vector2(tX, tY), New Vector2(GetUIPos(UIEnum.GUI_GAMEMENU).x, GetUIPos(UIEnum.GUI_GAMEMENU).y), New Vector2(new_W, new_H)) Then
                    a = 50
                End If

                RenderTexture(Tex_UI(GUIWindow(39).pic).Graphic.texture, X, Y, 0, 0, W, H, W, H, ColorRGBA(255, 255, 255, a), GameWindow, 0, False)

                DrawButtonByWindow(39, 50, a)

            End With
        Catch ex As Exception
        End Try

        SetGameView(False, GetScreenView(UIEnum.GUI_GAMEMENU))

    End Sub

    ''' <summary>
    ''' Handle 1 passes the press to the window helper; Handle 2 with button 1 walks slots 1..50
    ''' until the helper sets Break. Nothing happens while InCashShop is set.
    ''' </summary>
    Public Sub Input_GameMenu(myButton As Byte, Handle As Byte)

        If InCashShop Then Exit Sub

        Dim Break As Boolean

        Select Case Handle

            Case 1

                HandleMouseDownByWindow(39, 50)

            Case 2

                If myButton = 1 Then
                    For i = 1 To 50
                        Select Case HandleMouseUpByWindow(39, i, Break)
                            ' Select Case takes the first matching Case, so the window's button(1)
                            ' id is checked before the literal ids 1..6, and button(8) last.
                            Case GUIWindow(39).button(1)
                                GUIAction(UIEnum.INVENTORY)
                            Case 1
                                GUIAction(UIEnum.SPELLS)
                            Case 2
                                GUIAction(UIEnum.CHARACTER)
                            Case 3
                                ' The cash shop is only requested when window 26 is hidden, and
                                ' worn items are reset right after the request.
                                If Not GUIWindow(26).Visible Then
                                    SendCashShopUI(True)
                                    ResetPlayerWear()
                                End If
                            Case 4
                                GUIAction(UIEnum.PARTY)
                            Case 5
                                GUIAction(UIEnum.QUESTBOOK)
                            Case 6
                                GUIAction(UIEnum.OPTIONS)
                            Case GUIWindow(39).button(8)
                                GUIAction(UIEnum.CASHINVENTORY)
                        End Select

                        If Break Then Exit For

                    Next

                End If

        End Select

    End Sub

    Sub GameMenu_MouseUp()
        Dim buttonNum As Int64, mx As Int64, my As Int64

        For i As Int64 = 1 To 50
            With GUIWindow(39)
                ' Only slots with a nonzero id and a picture number within GraphicFiles(13).Max
                ' are hit-tested.
                If .Button(i) > 0 And Buttons(.Button(i)).PicNum <= GraphicFiles(13).Max Then 'If its got a picture
                    buttonNum = .Button(i)
                    'If you find clipping problems with element that you want to click. just adjust the values
                    mx = GetButtonPosition(UIEnum.GUI_GAMEMENU, buttonNum).x
                    my = GetButtonPosition(UIEnum.GUI_GAMEMENU, buttonNum).y
                    ' Bounds are inclusive on both sides, so a 40-pixel-wide button at mx 100
                    ' accepts GlobalX from 100 to 140.
                    If GlobalX >= mx And GlobalX <= mx + Buttons(buttonNum).Width And _
                       GlobalY >= my And GlobalY <= my + Buttons(buttonNum).Height Then
                        ' Only a button already in state 2 acts. Id 66 opens the inventory here,
                        ' where Input_GameMenu compares with button(1) instead.
                        If Buttons(buttonNum).state = 2 Then
                            Select Case buttonNum

                                Case 66
                                    GUIAction(UIEnum.INVENTORY)

                                Case 1
                                    GUIAction(UIEnum.SPELLS)

                                Case 2
                                    GUIAction(UIEnum.CHARACTER)

                                Case 3
                                    If Not GUIWindow(26).Visible Then
                                        SendCashShopUI(True)
                                        ResetPlayerWear()
                                    End If

                                Case 4
                                    GUIAction(UIEnum.PARTY)

                                Case 5
                                    GUIAction(UIEnum.QUESTBOOK)

                                Case 6
                                    GUIAction(UIEnum.OPTIONS)

                                Case .Button(8)
                                    GUIAction(UIEnum.CASHINVENTORY)

                            End Select

                            ' The sound plays for any hit state-2 button, even one whose id
                            ' matches no Case.
                            PlaySound("ui_3.wav")

                        End If
                    End If
                End If
            End With
        Next
        ResetClickedButtons()
    End Sub

End Module

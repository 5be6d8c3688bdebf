''' <summary>
''' Draws the event ranking window and handles its mouse input. DrawUI_Events picks one of two
''' layouts from the shared EventRankingType flag. True draws a standard table of eight entries from
''' Events.Players. False draws an Olympics view of five finalists, which also reads this module's
''' EventOlympics counts by the same index. Input_Event passes a press to the window's drag
''' handling, and on release it checks the close button before scanning the window's controls.
''' </summary>
Module modUI_EventRanking
    ''' <summary>
    ''' Selects the layout in DrawUI_Events: True for the standard ranking, False for the Olympics
    ''' view.
    ''' </summary>
    Public EventRankingType As Boolean
    ''' <summary>
    ''' Medal counts read by index 1 to 5 in the Olympics view; element 0 is not read here.
    ''' </summary>
    Public EventOlympics(5) As UInt16

    ''' <summary>
    ''' X and Y are the window's top-left corner, and Size is both the drawn area and the source
    ''' rectangle taken from the window texture.
    ''' </summary>
    Public Sub DrawUI_Events(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim x2 As Integer, Y2 As Integer
        Select Case EventRankingType
            Case True
                x2 = X
                Y2 = Y
                RenderTexture(Tex_UI(GUIWindow(UIEnum.EVENTS).pic).graphic.texture, x2, Y2, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)

                DrawFonte(Events.Name(GetClientLanguage), ColorRGBA(228, 168, 108, 255), AlignCenter(Events.Name(GetClientLanguage), x2 + (Size.x / 2)) + 11, Y2 + 33, 0, GameWindow, False)

                ' Each row sits 35 pixels below the previous one, so row i's first text line is at
                ' Y2 + 46 + 35*i (row 1 at Y2 + 81). The two column headers are redrawn at the
                ' same spot on every pass.
                For i = 1 To 8

                    With Events.Players(i)
                        DrawFonte(GetText(81), ColorRGBA(90, 20, 77, 255), AlignCenter(GetText(81), x2 + 109, 3), Y2 + 58, 0, GameWindow, False)
                        DrawFonte(GetText(441, "s"), ColorRGBA(90, 20, 77, 255), AlignCenter(GetText(441, "s"), x2 + 238, 3), Y2 + 58, 0, GameWindow, False)
                        Dim l1 As String = ""
                        Dim l2 As String = ""
                        Dim Space As Integer

                        If .name <> "" Or .name <> vbNullString Then
                            l1 = Trim$(.name)
                            ' A name containing "&" is split over two lines: the text after the
                            ' ampersand goes on top and the text ending two characters before it
                            ' goes below. For "Ana & Leo", InStr gives 5, so l1 becomes "Leo" and
                            ' Remove(3, 6) leaves "Ana" for l2.
                            If l1.Contains("&") Then
                                Space = InStr(l1, "&")
                                l1 = Trim$(l1.Remove(0, Space))
                                l2 = Trim$(.name.Remove(Space - 2, .name.Length - (Space - 2)))
                            Else
                                l1 = Trim$(.name)
                            End If
                        Else
                            ' An empty slot shows "Vacio" on both lines.
                            l1 = "Vacio"
                            l2 = "Vacio"
                        End If

                        DrawFonte(l1, ColorRGBA(90, 20, 77, 255), x2 + 30, Y2 + 46 + (i * 35), 0, GameWindow, False)
                        DrawFonte(l2, ColorRGBA(90, 20, 77, 255), x2 + 30, Y2 + 46 + (i * 35) + 14, 0, GameWindow, False)

                        Dim Classe As Integer
                        Dim ClassLen As Integer
                        Dim Temp As Integer

                        ' A multi-digit class value is drawn as stacked icons 16 pixels apart,
                        ' each digit plus 2 indexing Tex_Misc. For 13, pass 1 reads digit "3" and
                        ' uses Tex_Misc(5), and pass 2 reads "1" and uses Tex_Misc(3). X was
                        ' copied into x2 earlier, so reusing it as the counter does not move the
                        ' drawing.
                        If .classes.ToString().Length > 1 Then
                            ClassLen = .classes.ToString().Length
                            For X = 1 To ClassLen
                                Temp = IIf(X = 2, Mid(.classes.ToString(), 1, 1), Mid(.classes.ToString(), 2, 1)) + 2
                                RenderTexture(Tex_Misc(Temp), x2 + 17, Y2 + 37 + (i * 35) + (X * 16), 0, 0, 15, 15, 15, 15, dfColor, GameWindow, 0, True)
                            Next
                        Else
                            ' A single-digit class is offset by 2 into Tex_Misc, so class 4 uses
                            ' Tex_Misc(6).
                            Classe = .classes + 2
                            RenderTexture(Tex_Misc(Classe), x2 + 10, Y2 + 37 + (i * 35) + 16, 0, 0, 15, 15, 15, 15, dfColor, GameWindow)
                        End If

                        DrawFonte(.score.ToString, ColorRGBA(90, 20, 77, 255), x2 + AlignCenter(.score.ToString, 242), Y2 + 52 + (i * 35), 0, GameWindow, False)

                    End With
                Next i
            Case Else
                x2 = X
                Y2 = Y
                ' The texture is drawn in two strips. The top Size.y - 150 rows go at the window's
                ' top, and the bottom 100 source rows go 164 pixels down, which shortens the
                ' window for the five-row layout.
                RenderTexture(Tex_UI(GUIWindow(UIEnum.EVENTS).pic).graphic.texture, x2, Y2, 0, 0, Size.x, Size.y - 150, Size.x, Size.y - 150, dfColor, GameWindow)
                RenderTexture(Tex_UI(GUIWindow(UIEnum.EVENTS).pic).graphic.texture, x2, Y2 + 164, 0, Size.y - 100, Size.x, 100, Size.x, 100, dfColor, GameWindow)

                DrawFonte("Dragonia Olympics", ColorRGBA(228, 168, 108, 255), AlignCenter("Dragonia Olympics", x2 + (Size.x / 2)) + 11, Y2 + 33, 0, GameWindow, False)

                For i = 1 To 5
                    With Events.Players(i)
                        ' Header labels are chosen by client language: Spanish when it is ES,
                        ' English otherwise.
                        Dim Text As String = If(GetClientLanguage() = MyLanguage.ES, "Finalistas", "Finalists")
                        DrawFonte(Text, ColorRGBA(90, 20, 77, 255), AlignCenter(Text, x2 + 109, 3), Y2 + 58, 0, GameWindow, False)
                        Text = If(GetClientLanguage() = MyLanguage.ES, "Medallas", "Medals")
                        DrawFonte(Text, ColorRGBA(90, 20, 77, 255), AlignCenter(Text, x2 + 238, 3), Y2 + 58, 0, GameWindow, False)

                        Dim l1 As String
                        Dim l2 As String

                        If Not String.IsNullOrEmpty(.name) Then
                            l1 = .name
                            ' The second line shows the count stored for this slot in
                            ' EventOlympics, so slot i pairs with EventOlympics(i).
                            l2 = $"{If(GetClientLanguage() = MyLanguage.ES, "Mis Medallas", "My Medals")}: {EventOlympics(i)}"
                        Else
                            l1 = "???"
                            l2 = "???"
                        End If

                        DrawFonte(l1, ColorRGBA(90, 20, 77, 255), x2 + 44, Y2 + 46 + (i * 35), 0, GameWindow, False)
                        DrawFonte(l2, ColorRGBA(90, 20, 77, 255), x2 + 44, Y2 + 46 + (i * 35) + 14, 0, GameWindow, False)

                        Dim Item As UInt16

                        ' Each finalist position draws a fixed item icon at the right of its row.
                        Select Case i
                            Case 1
                                Item = 1572
                            Case 2
                                Item = 1573
                            Case 3
                                Item = 1569
                            Case 4
                                Item = 1571
                            Case 5
                                Item = 1570
                        End Select

                        DrawItemIcon(Item, New Vector2(x2 + 204, Y2 + 35 + (i * 35) + 10), dfColor, 0)

                        ' Unlike the standard layout, a class of zero or less draws no icon here.
                        If (.classes > 0) Then
                            Dim Cls As Integer = .classes + 2
                            RenderTexture(Tex_Misc(Cls), x2 + 8, Y2 + 47 + (i * 35), 0, 0, 30, 30, 15, 15, dfColor, GameWindow)
                        End If

                        DrawFonte(.score.ToString, ColorRGBA(90, 20, 77, 255), x2 + AlignCenter(.score.ToString, 253), Y2 + 52 + (i * 35), 0, GameWindow, False)

                    End With
                Next i
        End Select


    End Sub

    ''' <summary>
    ''' Handle 1 is a press, which goes to the window's drag handling. Handle 2 is a release, where
    ''' the close button is checked before the controls are scanned.
    ''' </summary>
    Public Sub Input_Event(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim inWindow As Boolean = False
        Select Case Handle
            Case 1
                HandleMouseDownByWindow(UIEnum.EVENTS, EnumGuiWindowControl.Form, 0)
            Case 2
                If Input_CloseButton(UIEnum.EVENTS) = True Then Exit Sub
                If myButton = 1 Then
                    ' Checks control slots 1 to 50 of window 11 and stops at the first slot for
                    ' which inWindow comes back True.
                    For i = 1 To 50
                        Dim index As Integer = HandleMouseUpByWindow(11, i, inWindow)

                        If index = GUIWindow(UIEnum.EVENTS).button(EnumGuiWindowButton.RankingBtn) Then

                        End If

                        If inWindow = True Then Exit Sub
                    Next i
                ElseIf myButton = 2 Then

                End If
        End Select


    End Sub


End Module

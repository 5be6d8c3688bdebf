''' <summary>
''' Draws the achievements window and turns mouse input on it into page changes, award selection and
''' favorite requests. Awards are paged twelve at a time in two columns; DrawUI_Achievements and
''' IsAwardSlot derive the same index range from AwardPage, so the drawn slots and the clickable
''' slots stay on the same awards. Input_Achievement changes AwardPage and SelectedAwardSlot, which
''' the next draw reads to choose the page and whether to show the detail panel. Favorites are read
''' from PlayerFavAwards, and additions or removals are only sent with Send_FavAwards.
''' </summary>
Module modUI_Achievements

    ''' <summary>
    ''' One flag per award index; the declaration gives slots 0 to 255, and the loops here only use
    ''' indices from 1 to 255.
    ''' </summary>
    Public PlayerFavAwards(255) As Boolean
    ''' <summary>
    ''' Shown in the footer as a count out of a fixed 255.
    ''' </summary>
    Public PlayerMaxAwards As Integer = 0

#Region "Graphics"
    ''' <summary>
    ''' One-based page number; Input_Achievement keeps it between 1 and MaxAwardPage.
    ''' </summary>
    Public AwardPage As Byte = 1
    Public Const MaxAwardPage As Integer = 18
    Public Const AwardPerPage As Byte = 12
    Public Const AwardTop As Byte = 54
    Public Const AwardLeft As Byte = 26
    ''' <summary>
    ''' The two offset constants are only passed to GetIconPosition for hit testing; drawing spaces
    ''' slots with its own literal steps of 275 and 60.
    ''' </summary>
    Public Const AwardOffsetY As Byte = 29
    Public Const AwardOffsetX As Byte = 242
    Public Const AwardColumns As Byte = 2


    ''' <summary>
    ''' Award index whose detail panel is shown; 0 means none is selected.
    ''' </summary>
    Public SelectedAwardSlot As Integer

    ''' <summary>
    ''' Draws the window background and title, then each award on the current page: name,
    ''' description, favorite marker, icon state and progress text. After that it draws the footer
    ''' and, when an award is selected, the detail panel to the right of the window texture.
    ''' </summary>
    Public Sub DrawUI_Achievements(X As Integer, Y As Integer, Size As Vector2)

        Dim TempX As Integer
        Dim TempY As Integer
        Dim tmpPic As Integer
        Dim RenderState As Boolean = True
        Dim Start As Integer
        Dim Icon As Integer
        Dim i As Integer
        Dim cSize As Integer
        Dim cProgress As Integer
        Dim mValue As Double
        Dim aon As Integer
        Dim Text As String
        Dim tmpText As String
        Dim arequired As String
        Dim acolaveras As String
        Dim posBox As Vector2
        Dim tmpBox As Vector2
        Dim tempValue1 As Integer
        Dim DateSplit(0) As String
        Dim EnumIndex As Integer

        With GUIWindow(UIEnum.ACHIEVEMENTS)
            tmpPic = .pic
            tmpBox = New Vector2(X, Y)
            Size = New Vector2(Size.X, Size.Y)

            RenderTexture(Tex_UI(tmpPic).graphic.texture, tmpBox.X, tmpBox.Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            DrawUITitle(UIEnum.ACHIEVEMENTS, tmpBox, Lang.Custom, Nothing, 4)
            If AwardPage > 1 Then
                ' First index on the page: page 2 gives (2-1)*12+1 = 13, and the loop ends at 12*2
                ' = 24.
                EnumIndex = ((AwardPage - 1) * AwardPerPage) + 1
            Else
                EnumIndex = 1
            End If
            For i = EnumIndex To CByte(AwardPerPage * AwardPage)
                ' Keeps i within the 0 to 255 bounds of the award arrays.
                If i > 255 Then Exit For
                Icon = Awards(i).Level(1).Icon
                ' Slots whose first-level icon is 0 or past the loaded award graphics are skipped
                ' entirely, with no name or text.
                If Icon > 0 And Icon <= GraphicFiles(MyTexture.Award).Max Then
                    ' Slot position on the page: on page 2, i = 15 gives offset 15-12-1 = 2, so
                    ' row 2\2 = 1 and column 2 Mod 2 = 0. TempY is therefore 60 below the top row
                    ' and TempX is at the left column.
                    TempY = tmpBox.Y + AwardTop + 60 * ((i - (EnumIndex - 1) - 1) \ AwardColumns)
                    TempX = tmpBox.X + AwardLeft + 275 * ((i - (EnumIndex - 1) - 1) Mod AwardColumns)

                    ' The " #index" suffix is only added when NotAdmin() is False and debug mode
                    ' is on.
                    DrawFonte($"{GetAwardName(i)}{IIf(NotAdmin() = False And Options.Debug = True, $" #{i}", Nothing)}", ColorRGBA(90, 20, 77, 255), TempX + 54, TempY - 11, FontType.light_normal, GameWindow, False, 3, 0, 0, 1.0F)
                    DrawFonte(GetAwardDesc(Awards(i).Desc), ColorRGBA(0, 0, 0, 255), TempX + 54, TempY + 6, FontType.light_normal, GameWindow, False, 3, 10, 120, 1.0F)
                    ' The favorite marker is drawn in the default color for favorites and in black
                    ' otherwise.
                    RenderTexture(Tex_Misc(Icons.Menu), TempX + 219, TempY - 9, 51, 0, 14, 14, 17, 17, CType(IIf(PlayerFavAwards(i), dfColor, ColorRGBA(0, 0, 0, 255)), SFML.Graphics.Color), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ' Counts as finished only when the player is on the last level and the count
                    ' exactly equals that level's requirement.
                    If PlayerAwards(i).Level = Awards(i).LevelCount And PlayerAwards(i).Count = Awards(i).Level(Awards(i).LevelCount).Required Then
                        RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        RenderTexture(Tex_Misc(Icons.Menu), TempX + 24, TempY - 6, 36, 0, 13, 17, 13, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        DateSplit = Split(PlayerAwards(i).GetDate, "/")
                        ' The date is drawn one "/" part per line, 10 pixels apart, and only when
                        ' it has at least two parts.
                        If UBound(DateSplit) > 0 Then
                            For Index = 0 To UBound(DateSplit)
                                DrawFonte(DateSplit(Index), ColorRGBA(0, 0, 0, 255), TempX + 207, TempY + 6 + (Index * 10), FontType.light_normal, GameWindow, False, 3, 0, 0, 1.0F)
                            Next
                        End If

                        ' Hovering a finished award tints the icon red with an overlay if it is
                        ' already a favorite, or yellow with a different overlay if not.
                        posBox = GetIconPosition(GetUIPos(UIEnum.ACHIEVEMENTS, False), i, New Vector2(AwardLeft * ScreenZoom, AwardTop * ScreenZoom), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), New Vector2(AwardOffsetX * ScreenZoom, AwardOffsetY * ScreenZoom), AwardColumns, EnumIndex)
                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), posBox, New Vector2(32 * ScreenZoom, 32 * ScreenZoom), False) Then
                            If PlayerFavAwards(i) Then
                                RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 150), GameWindow, 0, False, False, 0, False, Flip.Normal)
                                RenderTexture(Tex_UI(UITexture.PROFILE).graphic.texture, TempX + 8, TempY + 8, 16, 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Else
                                RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, 32, 32, 32, ColorRGBA(244, 239, 0, 150), GameWindow, 0, False, False, 0, False, Flip.Normal)
                                RenderTexture(Tex_Misc(Icons.Menu), TempX + 8, TempY + 8, 187, 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                        End If

                    Else
                        If Awards(i).Blocked Then
                            RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_UI(UITexture.ACHIEVEMENTS_BLOCKED).graphic.texture, TempX, TempY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        Else
                            ' An unfinished award is first drawn fully tinted red; a partial copy
                            ' in the default color is then drawn over it to show progress.
                            RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 0, 0, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            If PlayerAwards(i).Count > 0 Then
                                cSize = 0
                                ' cSize stays 0 when the count already meets the first-level
                                ' requirement, and the bar is then full at 32.
                                If Awards(i).Level(1).Required > PlayerAwards(i).Count Then cSize += Awards(i).Level(1).Required
                                If cSize = 0 Then
                                    cProgress = 32
                                Else
                                    mValue = PlayerAwards(i).Count
                                    ' The divisions by 32 cancel out, leaving Count/Required*32; a
                                    ' count of 5 against 20 gives 8 pixels drawn in the default
                                    ' color.
                                    cProgress = (((mValue / 32) / (cSize / 32)) * 32)
                                End If

                                RenderTexture(Tex_Awards(Icon), TempX, TempY, 0, 0, 32, cProgress, 32, cProgress, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                                ' Picks the level badge source for levels 1 to 3; for any other
                                ' level tempValue1 keeps its value from an earlier slot, or 0.
                                Select Case PlayerAwards(i).Level
                                    Case 1
                                        tempValue1 = 2
                                    Case 2
                                        tempValue1 = 19
                                    Case 3
                                        tempValue1 = 36
                                End Select
                                RenderTexture(Tex_Misc(Icons.Menu), TempX + 24, TempY - 6, tempValue1, 0, 13, 17, 13, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                        End If
                    End If
                    If Awards(i).Blocked = False Then
                        If PlayerAwards(i).Level > 0 Then
                            ' A level beyond LevelCount shows the last requirement over itself,
                            ' for example "50/50".
                            If PlayerAwards(i).Level > Awards(i).LevelCount Then
                                Text = $"{Awards(i).Level(Awards(i).LevelCount).Required}/{Awards(i).Level(Awards(i).LevelCount).Required}"
                            Else
                                Text = $"{PlayerAwards(i).Count}/{Awards(i).Level(PlayerAwards(i).Level).Required}"
                            End If
                        Else
                            ' Level is 0 here, so the requirement comes from Level(1).
                            Text = $"0/{Awards(i).Level(1).Required}"
                        End If
                        DrawFonte(Text, dfColor, AlignCenter(Text, TempX + 19, 8), TempY + 20, FontType.light_normal, GameWindow, False, 8, 0, 0, 1.0F)
                    End If
                End If
            Next

            ' Footer: the page number, the award total out of 255, and the player's achievement
            ' points.
            DrawFonte(AwardPage.ToString, dfColor, tmpBox.X + 282, tmpBox.Y + 408, FontType.light_normal, GameWindow, False, 1, 0, 0, 1.0F)
            DrawFonte($"{PlayerMaxAwards}/255", ColorRGBA(90, 20, 77, 255), AlignCenter($"{PlayerMaxAwards}/255", tmpBox.X + 56, 3), tmpBox.Y + 408, FontType.light_normal, GameWindow, False, 3, 0, 0, 1.0F)
            DrawFonte($"AP: {Player(MyIndex).GetAchievementPoints()}", ColorRGBA(90, 20, 77, 255), AlignCenter($"AP: {Player(MyIndex).GetAchievementPoints()}", tmpBox.X + 124, 3), tmpBox.Y + 408, FontType.light_normal, GameWindow, False, 3, 0, 0, 1.0F)

            If SelectedAwardSlot > 0 Then
                ' Level 0 is shown as level 1, so the panel always has an icon, requirement, AP
                ' and calaveras to read.
                Start = PlayerAwards(SelectedAwardSlot).Level
                If Start = 0 Then Start = 1
                RenderTexture(Tex_UI(UITexture.ACHIEVEMENTS_INFO).graphic.texture, tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 2, tmpBox.Y + 10, 0, 0, Tex_UI(UITexture.ACHIEVEMENTS_INFO).graphic.texture.Size.X, Tex_UI(UITexture.ACHIEVEMENTS_INFO).graphic.texture.Size.Y, Tex_UI(UITexture.ACHIEVEMENTS_INFO).graphic.texture.Size.X, Tex_UI(UITexture.ACHIEVEMENTS_INFO).graphic.texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                RenderTexture(Tex_Awards(Awards(SelectedAwardSlot).Level(Start).Icon), tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 11, tmpBox.Y + 37, 0, 0, 64, 64, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawText(1, Awards(SelectedAwardSlot).Name, New Vector2(tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 8, tmpBox.Y + 12), dfColor, GameWindow, 0, 0, 13)
                If PlayerAwards(SelectedAwardSlot).Level > 0 Then
                    Text = PlayerAwards(SelectedAwardSlot).Count & "/" & Awards(SelectedAwardSlot).Level(Start).Required
                Else
                    Text = "0/" & Awards(SelectedAwardSlot).Level(Start).Required
                End If
                DrawFonte(Text, dfColor, tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + AlignCenter(Text, 44, 1), tmpBox.Y + 90, FontType.light_normal, GameWindow, False, 1, 0, 0, 1.0F)

                If PlayerAwards(SelectedAwardSlot).Count > 0 Then
                    ' "Obtenido" needs the count to equal the requirement of the shown level
                    ' exactly; any other started count shows "Lv." with the stored level.
                    If PlayerAwards(SelectedAwardSlot).Count = Awards(SelectedAwardSlot).Level(Start).Required Then
                        Text = "Obtenido"
                    Else
                        Text = "Lv. " & PlayerAwards(SelectedAwardSlot).Level
                    End If
                Else
                    Text = "Unstarted"
                End If
                DrawText(1, Text, New Vector2(tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 80, tmpBox.Y + 35), dfColor, GameWindow, 0, 0, 13)

                Dim dateT As String = PlayerAwards(SelectedAwardSlot).GetDate

                ' In VB, = Nothing on a String is also true for an empty string, so both show "Sin
                ' fecha".
                If dateT = Nothing Then
                    tmpText = "Sin fecha"
                Else
                    tmpText = PlayerAwards(SelectedAwardSlot).GetDate
                End If
                DrawText(1, tmpText, New Vector2(tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 80, tmpBox.Y + 47), dfColor, GameWindow, 0, 0, 13)

                aon = Awards(SelectedAwardSlot).Level(Start).AP
                arequired = $"({aon.ToString()})"
                acolaveras = "(" & Awards(SelectedAwardSlot).Level(Start).Calaveras.ToString & ")"
                DrawText(1, $"AP: {arequired}", New Vector2(tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 80, tmpBox.Y + 59), dfColor, GameWindow, 0, 0, 13)
                DrawText(1, acolaveras & " calaveras", New Vector2(tmpBox.X + Tex_UI(tmpPic).graphic.texture.Size.X + 80, tmpBox.Y + 71), dfColor, GameWindow, 0, 0, 13)

                Text = Awards(SelectedAwardSlot).Desc
                DrawText(1, Text, New Vector2(tmpBox.X + 250, tmpBox.Y + 107), dfColor, GameWindow, 0, 0, 13)
            End If
        End With
    End Sub

    ''' <summary>
    ''' In "ES" mode, returns ESName unless it is empty or the literal "Vacio."; every other case
    ''' falls back to Name.
    ''' </summary>
    Public Function GetAwardName(Num As Integer) As String
        Select Case Options.Lang
            Case "ES"
                If Awards(Num).ESName <> "" AndAlso Awards(Num).ESName <> "Vacio." Then Return Awards(Num).ESName
        End Select
        Return Awards(Num).Name
    End Function

    Public Function GetAwardDesc(Text As String) As String
        ' Text with no "|" is returned as is. Otherwise the parts are split on "|" and the part at
        ' the MyLanguage index for the current language is used, so "A|B" yields the part at that
        ' index.
        If InStr(Text, "|") > 0 Then
            Text = Text.Split("|")(IIf(Options.Lang = "ES", MyLanguage.ES, MyLanguage.EN))
        End If
        Return Text
    End Function

    ''' <summary>
    ''' Uses the same page range as the draw routine and tests GlobalX/GlobalY against a box 32 wide
    ''' and 48 tall, scaled by ScreenZoom. It returns the first named award that is hit, and 0 when
    ''' none is hit.
    ''' </summary>
    Public Function IsAwardSlot(X As Integer, Y As Integer) As Integer
        Dim i As Integer
        Dim EnumIndex As Integer
        Dim tempRect As Vector2
        IsAwardSlot = 0

        If AwardPage > 1 Then
            EnumIndex = ((AwardPage - 1) * AwardPerPage) + 1
        Else
            EnumIndex = 1
        End If
        For i = EnumIndex To CByte(AwardPerPage * AwardPage)
            If i > 255 Then Exit For
            If Awards(i).Name <> "" Then
                tempRect = GetIconPosition(GetUIPos(UIEnum.ACHIEVEMENTS, False), i, New Vector2(AwardLeft * ScreenZoom, AwardTop * ScreenZoom), New Vector2(32 * ScreenZoom, 32 * ScreenZoom), New Vector2(AwardOffsetX * ScreenZoom, AwardOffsetY * ScreenZoom), AwardColumns, EnumIndex)
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), tempRect, New Vector2(32 * ScreenZoom, 48 * ScreenZoom), False) Then
                    Return i
                End If
            End If
        Next

        ' Nothing converts to 0 for an Integer result, which callers read as "no slot".
        Return Nothing
    End Function

    ''' <summary>
    ''' Handle values 1 and 3 share the mouse-down path, and 2 is the mouse-up path. Button 1 on
    ''' press selects awards and requests favorite changes; button 1 on release closes the window or
    ''' turns the page.
    ''' </summary>
    Public Sub Input_Achievement(myButton As Byte, Handle As Byte)
        Dim i As Integer
        Dim tmp As Integer
        Dim freeSlot As Integer
        Dim lastItem As Boolean = False
        Dim favSlot(6) As Integer
        Dim newFav As Byte

        Select Case Handle
            Case 1, 3
                ' If the window's own mouse-down handling reports true, the routine stops before
                ' any award logic.
                If HandleMouseDownByWindow(UIEnum.ACHIEVEMENTS, 50, 0) Then Exit Sub

                'favorites
                For Aw = 1 To 255
                    ' Collects up to seven favorite indices in ascending order into favSlot;
                    ' unused entries stay 0 and mark free places.
                    If PlayerFavAwards(Aw) Then
                        favSlot(newFav) = Aw
                        newFav = newFav + 1
                    End If
                    If newFav > UBound(favSlot) Then Exit For
                Next
                'favorites end
                Select Case myButton
                    Case 1

                        'objective slot clicked
                        tmp = IsAwardSlot(GlobalX, GlobalY)
                        ' Clicking the selected award again deselects it, and clicking empty space
                        ' sets the selection to 0.
                        If SelectedAwardSlot = tmp Then
                            SelectedAwardSlot = 0
                        Else
                            SelectedAwardSlot = tmp
                        End If
                        ' Every click on an award also tries to toggle its favorite state.
                        ' Favorites get a removal request, and others go through the add checks
                        ' below.
                        If tmp > 0 Then
                            If PlayerFavAwards(tmp) Then
                                'favoritos
                                'LET'S DELETE 
                                If tmp > 0 Then
                                    For I = 0 To UBound(favSlot)
                                        ' A removal is only sent if the award is among the first
                                        ' seven favorites collected above.
                                        If favSlot(I) = tmp Then
                                            Send_FavAwards(False, tmp)
                                            Exit For
                                        End If
                                    Next
                                End If

                            Else

                                'favoritos
                                'LET'S ADD
                                freeSlot = -1

                                For I = 0 To UBound(favSlot)
                                    ' Rejects an award already in the list with message 206;
                                    ' otherwise remembers the first empty favorite place.
                                    If favSlot(I) = tmp Then
                                        CreateLogMsg(GetText(206, Nothing), getColor.Red)
                                        Exit Sub
                                    End If
                                    If favSlot(I) = 0 Then
                                        If freeSlot = -1 Then freeSlot = I
                                    End If
                                Next

                                With PlayerAwards(tmp)
                                    If freeSlot > -1 Then
                                        ' Adding needs a free place and a fully finished award: on
                                        ' the last level with a count at least the final
                                        ' requirement. Otherwise message 207 or 208 is logged.
                                        If Awards(tmp).LevelCount = .Level AndAlso .Count >= Awards(tmp).Level(Awards(tmp).LevelCount).Required Then
                                            ' Only the request is sent; PlayerFavAwards itself is
                                            ' not changed here.
                                            Send_FavAwards(True, tmp)
                                        Else
                                            CreateLogMsg(GetText(207, GetAchievementName(tmp)), getColor.Red)
                                        End If
                                    Else
                                        CreateLogMsg(GetText(208, Nothing), getColor.Red)
                                    End If
                                End With
                            End If
                        End If
                End Select

            Case 2
                Select Case myButton
                    Case 1
                        If Input_CloseButton(UIEnum.ACHIEVEMENTS, True) Then Exit Sub
                        ' Goes through window buttons 1 to 50 until HandleMouseUpByWindow sets
                        ' lastItem. Button(1) steps back one page but not below 1, and Button(2)
                        ' steps forward but not past MaxAwardPage.
                        For i = 1 To 50
                            Dim tmpValue = HandleMouseUpByWindow(UIEnum.ACHIEVEMENTS, i, lastItem)
                            If tmpValue = GUIWindow(UIEnum.ACHIEVEMENTS).Button(1) Then
                                If AwardPage > 1 Then
                                    AwardPage -= 1
                                End If
                            ElseIf tmpValue = GUIWindow(UIEnum.ACHIEVEMENTS).Button(2) Then
                                If AwardPage < MaxAwardPage Then
                                    AwardPage += 1
                                End If
                            End If
                            If lastItem Then Exit For
                        Next
                    Case 2
                End Select
        End Select
    End Sub

#End Region

End Module

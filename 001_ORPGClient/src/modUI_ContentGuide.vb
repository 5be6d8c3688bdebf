''' <summary>
''' Draws and handles input for a content-guide window: a scrollable row of seven level-gated header
''' entries, a scrollable column of up to nine category banners for the selected entry, and a detail
''' pane for the selected category. The pane shows its name, description, optional minimap with NPC
''' and target marker, and reward icons. The four public scroll and selection fields are shared
''' state: Input_ContentGuide changes them on mouse-up and DrawUI_ContentGuide reads them on every
''' frame to decide which entries are visible and where they sit. Choosing a new header resets the
''' category selection and scroll to 0, so the category indices the draw code uses start from the
''' first category.
''' </summary>
Module modUI_ContentGuide

    ''' <summary>
    ''' Number of header slots shown at once; the draw loop's visibility test and the down-scroll
    ''' limit both depend on it.
    ''' </summary>
    Private MAX_CONTENTGUIDE_LIST As Byte = 5
    ''' <summary>
    ''' Number of category banners shown at once; each visible banner is 93 pixels below the
    ''' previous one.
    ''' </summary>
    Private MAX_CONTENTGUIDECATEGORY_LIST As Byte = 3
    ''' <summary>
    ''' Index of the first visible header entry; down-scroll only allows it to grow while it plus
    ''' MAX_CONTENTGUIDE_LIST stays at most 6, so it never goes above 2.
    ''' </summary>
    Public ContentGuideScroll As Integer
    Public ContentGuideSelectedIndex As Integer
    Public ContentGuideCategorySelectedIndex As Integer
    Public ContentGuideCategoryScroll As Integer
    ''' <summary>
    ''' Renders the whole window at (X, Y) from the current scroll and selection state; it reads
    ''' that state and never changes it.
    ''' </summary>
    Public Sub DrawUI_ContentGuide(X As Integer, Y As Integer, Size As Vector2)
        Dim i As Integer

        'interface
        RenderTexture(Tex_UI(GUIWindow(UIEnum.CONTENTGUIDE).pic).graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfColor, GameWindow)

        DrawUITitle(UIEnum.CONTENTGUIDE, New Vector2(X, Y), Lang.Custom)

        'header
        With ContentGuide(ContentGuideSelectedIndex)

            Dim X2 As Integer = X + 47
            Dim Y2 As Integer = Y + 408

            ' Seven fixed header entries, 0–6, each drawn with a hard-coded spell icon rather than
            ' data from ContentGuide.
            For i = 0 To 6

                Dim Spell = 0

                If i = 0 Then
                    Spell = 44 'auto bat
                ElseIf i >= 1 AndAlso i <= 3 Then
                    Spell = 129 + (i - 1) 'auto transmu
                ElseIf i = 4 Then
                    Spell = 136 'login reward
                ElseIf i = 5 Then
                    Spell = 164 'ORA guild
                ElseIf i = 6 Then
                    Spell = 165 'ORA guild
                Else
                    Spell = 0
                End If

                Dim page = i + 1

                ' Shows entry i only when ContentGuideScroll <= i <= ContentGuideScroll + 4; with
                ' scroll 2, entries 2–6 fill slots 0–4, 82 pixels apart.
                If page > ContentGuideScroll And page < ContentGuideScroll + MAX_CONTENTGUIDE_LIST + 1 Then

                    DrawSpellIcon(Spell, New Vector2(X2 + ((i - ContentGuideScroll) * 82), Y2), dfColor)
                    DrawFonte(ContentGuide(i).Name, ColorRGBA(90, 20, 77, 255), AlignCenter(ContentGuide(i).Name, X2 + 18 + ((i - ContentGuideScroll) * 82), 3), Y2 + 33, 0, GameWindow)

                    Dim barWidth As Integer = 50
                    Dim addXP As Integer
                    'next level bar
                    If i + 1 < MAX_CONTENTGUIDE_LIST + ContentGuideScroll Then
                        ' Entry i's bar covers levels 10*i up to 10*(i+1): full (50) at or above
                        ' the top, empty below the bottom, otherwise partial.
                        If Player(MyIndex).GetLevel() < 10 * (page) Then
                            If Player(MyIndex).GetLevel() >= 10 * (page - 1) Then
                                ' tNL is (level mod 10)/50, so addXP works out to (level mod
                                ' 10)*5; at level 23 on entry 2, tNL = 0.06 and addXP =
                                ' 0.06/0.2*50 = 15.
                                Dim tNL As Double = ((Player(MyIndex).GetLevel() - Int(Player(MyIndex).GetLevel() * 0.1) * 10) / barWidth)
                                addXP = tNL / (10 / barWidth) * barWidth
                            Else
                                addXP = 0
                            End If
                        Else
                            addXP = barWidth
                        End If
                        'procent xp
                        If addXP > 0 Then
                            RenderTexture(Tex_White, X2 + 32 + ((i - ContentGuideScroll) * 82), Y2 + 15, 0, 0, addXP, 2, addXP, 2, ColorRGBA(255, 255, 50, 255), GameWindow)
                            ' A partial bar also prints the player's level at the bar's end.
                            If addXP < barWidth Then
                                DrawFonte(Player(MyIndex).GetLevel().ToString, dfColor, AlignCenter(Player(MyIndex).GetLevel().ToString, X2 + 26 + addXP + ((i - ContentGuideScroll) * 82), 8), Y2 + 15, 0, GameWindow,, 8)
                            End If
                        End If
                    End If
                End If
            Next

            For i = 0 To 8
                Dim Category = i
                ' Shows category c only when ContentGuideCategoryScroll <= c <=
                ' ContentGuideCategoryScroll + 2; banners line up vertically with the
                ' GuideCategory0 button's x.
                If Category + 1 > ContentGuideCategoryScroll And Category + 1 < ContentGuideCategoryScroll + MAX_CONTENTGUIDECATEGORY_LIST + 1 Then
                    draw_ContentBanner(.Category(Category).image, GetTranslatedText(.Category(Category).Name), New Vector2(X + Buttons(GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideCategory0)).x, Y + 63 + ((Category - ContentGuideCategoryScroll) * 93)))
                End If
            Next

            'desc
            With .Category(ContentGuideCategorySelectedIndex)

                DrawText(1, GetTranslatedText(.Name), New Vector2(X + 163, Y + 40), ColorRGBA(0, 0, 0, 255), GameWindow, , , 22)

                Dim descrpitionTranslated = ReplaceTags(GetTranslatedText(.Desc), Nothing)
                DrawFonte(descrpitionTranslated, ColorRGBA(0, 0, 0, 255), X + 167, Y + 68, 0, GameWindow,, , 15, 228)

                'minimap / target
                Dim Xm As Integer = X + 214
                Dim Ym As Integer = Y + 237

                ' A map value of 0 means no minimap; the 174×114 colored box sits 2 pixels outside
                ' the minimap as a frame.
                If .Map > 0 Then
                    RenderTexture(Tex_White, Xm - 2, Ym - 2, 0, 0, 174, 114, 174, 114, ColorRGBA(90, 20, 77, 255), GameWindow)
                    Call DrawMapMiniature(.Map, Xm, Ym)
                End If

                'target
                If .npc > 0 Then
                    ' MapPosition is treated as pixel offsets inside the minimap, and the 64×64
                    ' NPC sprite is shifted by 32 so that it is centered on that point.
                    RenderTexture(Tex_Npc(Npc(.npc).Int(MyNpcInt.Sprite)), Xm - 32 + (.MapPosition.x), Ym - 32 + (.MapPosition.y), 0, 0, 64, 64, 64, 64, dfColor, GameWindow)
                End If

                'local target
                If .MapPosition.x <> 0 Then
                    DrawTarget(Xm - 41 + (.MapPosition.x), Ym + (.MapPosition.y))
                End If
            End With

            For i = 0 To 15

                ' Rewards are read in order until the first one NotValid rejects; Exit Sub is safe
                ' here only because reward icons are the last thing drawn.
                If NotValid(ContentGuide(ContentGuideSelectedIndex).Category(ContentGuideCategorySelectedIndex).Reward(i), 2000) Then Exit Sub

                DrawItemIcon(ContentGuide(ContentGuideSelectedIndex).Category(ContentGuideCategorySelectedIndex).Reward(i), New Vector2(X + 175 + (i * 36), Y + 361), dfColor)

            Next

        End With
    End Sub

    ''' <summary>
    ''' Draws one 131×90 banner cell from the help-image atlas with its caption centered near the
    ''' bottom; a sprite of 0 draws nothing.
    ''' </summary>
    Public Sub draw_ContentBanner(sprite As UShort, desc As String, position As Vector2)

        If sprite <= 0 Then Exit Sub

        ' The sprite number is 1-based in a 5-column atlas: x is the row and y the column, so
        ' sprite 7 gives row 1, column 1 and source (131, 90).
        Dim x As Integer = (sprite - 1) \ 5
        Dim y As Integer = (sprite - 1) Mod 5

        RenderTexture(Tex_UI(UITexture.Help_Image).graphic.texture, position.x, position.y, 131 * y, 90 * x, 131, 90, 131, 90, dfColor, GameWindow)

        DrawFonte(desc, ColorRGBA(90, 20, 77, 255), AlignCenter(desc, position.x + 55 + 13, 3), position.y + 70, 0, GameWindow,, , 0, 0)
    End Sub

    ''' <summary>
    ''' Mouse-down is passed to the window's generic handler and otherwise ignored; all guide
    ''' actions happen on left mouse-up.
    ''' </summary>
    Sub Input_ContentGuide(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim UIType As Integer
        Dim index As UShort
        Dim i As Integer
        Dim loopi As Boolean

        Select Case Handle
            Case CInt(ModEnumerations.WindowsEventType.STATUS_ON_MOUSEDOWN)

                UIType = UIEnum.CONTENTGUIDE

                If Not HandleMouseDownByWindow(UIType, 50, index) Then
                    Select Case myButton
                        Case 1
                        Case 2

                    End Select
                End If


            Case CInt(ModEnumerations.WindowsEventType.STATUS_ON_MOUSEUP)


                ' The close button is checked first, so a click on it changes no other state.
                If Input_CloseButton(ModEnumerations.UIEnum.CONTENTGUIDE, True) Then Exit Sub

                If myButton = 1 Then 'left mouse button

                    ' Tries button slots 1–50 and stops when HandleMouseUpByWindow sets loopi.
                    For i = 1 To 50
                        index = HandleMouseUpByWindow(UIEnum.CONTENTGUIDE, i, loopi)

                        Select Case index
                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.UpContentGuide)

                                If ContentGuideScroll > 0 Then
                                    ContentGuideScroll -= 1
                                End If

                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.DownContentGuide)
                                ' Scrolls down only while scroll ≤ 1 and the entry that would
                                ' appear in the new last slot (index scroll + 5) has a name.
                                If ContentGuideScroll + MAX_CONTENTGUIDE_LIST <= 6 Then
                                    If Not String.IsNullOrEmpty(ContentGuide(MAX_CONTENTGUIDE_LIST - 1 + ContentGuideScroll + 1).Name) Then
                                        ContentGuideScroll += 1
                                    End If
                                End If

                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideHeader0) To GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideHeader4)

                                ' The clicked slot plus the scroll gives the entry index; an entry
                                ' whose first category has no name is ignored, and Exit Sub also
                                ' ends the button loop.
                                If String.IsNullOrEmpty(ContentGuide(index - GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideHeader0) + ContentGuideScroll).Category(0).Name) Then Exit Sub
                                ' Entry n unlocks at level 10*n; with scroll 1 and the third
                                ' header slot clicked, the entry is 3 and needs level 30.
                                If Not Player(MyIndex).GetLevel() < (index - GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideHeader0) + ContentGuideScroll) * 10 Then

                                    ContentGuideSelectedIndex = index - GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideHeader0) + ContentGuideScroll
                                    ContentGuideCategorySelectedIndex = 0
                                    ContentGuideCategoryScroll = 0
                                End If
                            ' Category clicks map slot plus category scroll to a category index
                            ' and select it only if that category has a name.
                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideCategory0) To GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideCategory2)

                                If String.IsNullOrEmpty(ContentGuide(ContentGuideSelectedIndex).Category(index - GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideCategory0) + ContentGuideCategoryScroll).Name) Then Exit Sub
                                ContentGuideCategorySelectedIndex = index - GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.GuideCategory0) + ContentGuideCategoryScroll
                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.UpContentGuideCategory)
                                If ContentGuideCategoryScroll > 0 Then
                                    ContentGuideCategoryScroll -= 1
                                End If
                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.DownContentGuideCategory)

                                ' Scrolls down only while the category scroll is ≤ 5 and category
                                ' scroll + 3 has a name, so at most categories 6–8 are in view.
                                If ContentGuideCategoryScroll + MAX_CONTENTGUIDECATEGORY_LIST <= 8 Then
                                    If Not String.IsNullOrEmpty(ContentGuide(ContentGuideSelectedIndex).Category(MAX_CONTENTGUIDECATEGORY_LIST - 1 + ContentGuideCategoryScroll + 1).Name) Then
                                        ContentGuideCategoryScroll += 1
                                    End If
                                End If

                            Case GUIWindow(UIEnum.CONTENTGUIDE).button(GuideButtons.ContentGuideHelp)

                                GUIAction(ModEnumerations.UIEnum.HELP)

                        End Select
                        If loopi Then Exit For
                    Next
                End If

        End Select
    End Sub
End Module

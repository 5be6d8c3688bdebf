''' <summary>
''' Draws the tutorial help bubble and prepares its image. CreateTutorial picks and loads the
''' entry's image and then sets the shared tutorialIndex. DrawHelpBubble reads that index on each
''' call, fills key-binding placeholders, wraps the text and sizes every element from the wrapped
''' line count. DrawBox builds a frame of any size from 5-pixel slices of one UI texture.
''' </summary>
Module modUI_Tutorial

    Sub DrawHelpBubble()
        Try

            ' Indices 0 to MaxHelpItems inclusive are drawn. Both exits come before the view
            ' switch, so no view is left changed.
            If tutorialIndex < 0 Or tutorialIndex > MaxHelpItems Then Exit Sub
            If GUIWindow(40).Visible = True Then Exit Sub

            ' The matching SetGameView(False) sits after the Try, so it runs on a normal end, on
            ' Exit Try and after a caught exception.
            SetGameView(True, GetScreenView(UIEnum.TUTORIAL))


            Dim sText As String
            Dim lines As Integer
            Dim X, Y As Integer
            Dim sprite As Integer

            sprite = Help(tutorialIndex).Image

            X = GetUIPos(UIEnum.TUTORIAL, False).x / ScreenZoom
            Y = GetUIPos(UIEnum.TUTORIAL, False).y / ScreenZoom


            sText = Help(tutorialIndex).Text(GetClientLanguage())


            ' Listed entries hold placeholders that are filled, in the given order, with current
            ' key names; entry 0 gets four movement keys plus ControlGet in upper case.
            Select Case tutorialIndex
                Case 0 'welcome
                    sText = ReplaceText(sText, {CStr(GetKeyName(HotbarKeys.Up)), CStr(GetKeyName(HotbarKeys.Left)), CStr(GetKeyName(HotbarKeys.Down)), CStr(GetKeyName(HotbarKeys.Right)), GetKeyName(HotbarKeys.ControlGet).ToString().ToUpper})
                Case 15 'attack
                    sText = ReplaceText(sText, {CStr(GetKeyName(HotbarKeys.Action)), CStr(GetKeyName(HotbarKeys.ControlGet))})
                Case 16 To 17
                    sText = ReplaceText(sText, {CStr(GetKeyName(HotbarKeys.Action))})
                Case 21 'emote
                    sText = ReplaceText(sText, {CStr(GetKeyName(HotbarKeys.Emoji))})
                Case 3 'bag
                    sText = ReplaceText(sText, {CStr(GetKeyName(HotbarKeys.Tab)), CStr(GetKeyName(HotbarKeys.UI17))})
            End Select

            sText = ReplaceTags(sText, Nothing)

            If String.IsNullOrEmpty(sText) Then Exit Try

            Dim i As Integer
            lines = sText.Length / 42


            ' After WrapText, i serves as a line count: a non-negative value gains one and a 3
            ' becomes 4. Every layout offset below adds 17 pixels per line.
            WrapText(sText, 5, 325, i)
            If i >= 0 Then
                i += 1
            End If

            If i = 3 Then
                i = i + 1
            End If

            If sprite > 0 Then
                RenderTexture(Tex_UI(139).graphic.texture, X + 75, Y + 48 + 17 * i, 0, 0, Tex_UI(139).graphic.texture.Size.X, Tex_UI(139).graphic.texture.Size.Y, Tex_UI(139).graphic.texture.Size.X, Tex_UI(139).graphic.texture.Size.Y, getColor.Original, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' Entries 7 and 27 show a class-specific spell icon twice; a class outside 1 to 4
                ' leaves spellTutorial at 0.
                If tutorialIndex = 7 Or tutorialIndex = 27 Then
                    Dim spellTutorial As Integer
                    Select Case Player(MyIndex).GetClass()
                        Case 1
                            spellTutorial = IIf(tutorialIndex = 7, 13, 9)
                        Case 3
                            spellTutorial = IIf(tutorialIndex = 7, 46, 35)
                        Case 4
                            spellTutorial = IIf(tutorialIndex = 7, 17, 18)
                        Case 2
                            spellTutorial = IIf(tutorialIndex = 7, 25, 22)
                    End Select

                    DrawSpellIcon(spellTutorial, New Vector2(X + 258, Y + 77 + 17 * i), getColor.Original, False, 1, Nothing)
                    DrawSpellIcon(spellTutorial, New Vector2(X + 312, Y + 103 + 17 * i), getColor.Original, False, 1, Nothing)

                ElseIf tutorialIndex = 3 Then
                    If Player(MyIndex).GetClass() = 3 Then
                        sprite = 198
                    ElseIf Player(MyIndex).GetClass() = 4 Then
                        sprite = 200
                    ElseIf Player(MyIndex).GetClass() = 2 Then
                        sprite = 224
                    End If
                End If

                If Not NotValid(sprite, GraphicFiles(MyTexture.UI).Max) Then
                    RenderTexture(Tex_UI(sprite).graphic.texture, X + 88, Y + 70 + 17 * i, 0, 0, 270, 66, 270, 66, getColor.Original, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If

            End If

            RenderTexture(Tex_Buttons(44), X + GUIWindow(33).CloseX - 22, GUIWindow(33).CloseY + 10, 0, 0, 32, 26, 32, 26, getColor.Original, GameWindow, 0, True, False, 0, False, Flip.Horizontal)
            RenderTexture(Tex_Buttons(49), X + GUIWindow(33).CloseX, GUIWindow(33).CloseY, 0, 0, 17, 17, 17, 17, getColor.Original, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' Height is 17*i + 2, so i = 4 gives a 70-pixel box starting at Y+50.
            Call DrawBox(438, 17 * i + 2, X, Y + 50, getColor.Original, 0)
            ' The portrait's Y moves down 8.5 pixels per line to stay centred against the box.
            RenderTexture(Tex_UI(122).graphic.texture, X + 5, CLng(Y - 3 + (17 * i) / 2 + Tex_UI(122).graphic.texture.Size.Y / 2), 0, 0, 53, 53, 53, 53, getColor.Original, GameWindow, 0, False, False, 0, False, Flip.Horizontal)

            DrawFonte(sText, getColor.Original, X + 68, Y + 55, 0, GameWindow, False, 5, 15, 325, 1.0F)

        Catch ex As Exception

        End Try


        SetGameView(False, GetScreenView(UIEnum.TUTORIAL))

    End Sub

    ''' <summary>
    ''' Draws a nine-slice frame from Tex_UI(20): 5-pixel corners drawn at source size, edges and
    ''' centre stretched from 5x5 tiles. imageBox picks a 32-pixel-wide variant column at source x =
    ''' 32*imageBox.
    ''' </summary>
    Sub DrawBox(ByVal width As Integer, ByVal height As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Color As SFML.Graphics.Color, Optional ByVal imageBox As Byte = 0)
        ' With the 5-pixel edges, the drawn size equals the width and height passed in. For
        ' example, 438x70 gives a 428-wide centre, rows at Y, Y+5 and Y+65, and a bottom edge at
        ' Y+70.
        width = width - 10
        height = height - 15

        Dim Sy As Integer = 32 * imageBox
        'gauche
        RenderTexture(Tex_UI(20).graphic.texture, X, Y, Sy, 0, 5, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X + 5, Y, Sy + 5, 0, width, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        ' The right and bottom slices are read at offset 27 (32 - 5) within the variant column.
        RenderTexture(Tex_UI(20).graphic.texture, X + 5 + width, Y, Sy + 32 - 5, 0, 5, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X, Y + 5, Sy, 5, 5, 5 + height, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X + 5, Y + 5, Sy + 5, 5, width, 5 + height, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X + 5 + width, Y + 5, Sy + 32 - 5, 5, 5, 5 + height, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X, Y + 10 + height, Sy, 27, 5, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X + 5, Y + 10 + height, Sy + 5, 27, width, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_UI(20).graphic.texture, X + 5 + width, Y + 10 + height, Sy + 32 - 5, 27, 5, 5, 5, 5, Color, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub


    Public Enum TrackType
        None = 0
        Position
        Npc
        Direction
    End Enum

    Public TopItemsScroll As Integer
    Public TopItemsSelected As Byte
    Public DisableMonsterCatchTutorial As Boolean

    ''' <summary>
    ''' For entry 3, classes 3, 4 and 2 get images 198, 200 and 224, and other classes keep the Help
    ''' image. tutorialIndex is set only after that texture is flagged and loaded.
    ''' </summary>
    Public Sub CreateTutorial(ByVal tutorialId As UInt16)

        Dim Image As UInt16 = Help(tutorialId).Image

        Select Case tutorialId
            Case 3 'bag
                Select Case Player(MyIndex).GetClass()
                    Case 3 'nero
                        Image = 198
                    Case 4 'gunner
                        Image = 200
                    Case 2 'paladin
                        Image = 224
                End Select
        End Select
        Tex_UI(Image).Default = True
        loadUITexture(Image)

        tutorialIndex = tutorialId
    End Sub


End Module

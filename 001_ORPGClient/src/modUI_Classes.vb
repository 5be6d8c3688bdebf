' Draws the local player's class-specific ability panel and handles clicks on it.
' drawClassHabilities switches the game view on and picks one of four layouts from the player's
' class: the bandit cloak animation, the knight's twin bars, the mage element diamond or the
' archer arrow slots. It then calls drawHabTips when characterHabTip is set and switches the view
' back off. Input_ClassHab writes the shared Selected value that the knight, mage and archer
' layouts compare against when choosing highlight and label colors, so a click shows on the next
' draw. Tutorial step 3 is cleared from both the drawing and the input paths.
#Region "Option Explicit"
Option Explicit On
Option Strict Off
#End Region

Imports dso_client_lib
Imports SFML.Graphics

Module modUI_Classes

    ''' <summary>
    ''' The view reset at the end sits outside the Try, so it runs even when drawing throws. The
    ''' demo exit returns before the view is ever switched on.
    ''' </summary>
    Public Sub drawClassHabilities()
        If ServerOption.Demo Then Exit Sub

        Try
            ' set the view
            SetGameView(True, ScreenZoom)

            Dim x As Integer
            Dim y As Integer
            Dim i As Integer
            Dim j As Integer
            Dim ClassNum As Integer = Player(MyIndex).GetClass
            Dim text As String
            Dim drawColor As Color
            Select Case ClassNum
                Case ClassType.Bandit
                    x = GetUIPos(UIEnum.STALKER, False).X
                    y = GetUIPos(UIEnum.STALKER, False).Y
                    ' npcNum first holds the NPC whose portrait fills the small frame, read
                    ' through the selected master item's Int(6) field and that NPC's Int(1) field.
                    ' Zero means no portrait, which tints the frame light grey instead of
                    ' darkening it.
                    Dim npcNum As Integer = Npc(Item(PlayerMaster(banditSelect)).Int(6)).Int(1)
                    'draw npc image
                    RenderTexture(Tex_UI(115).graphic.texture, x + 10, y + 6, 0, 0, 42, 43, 42, 43, CType(IIf(npcNum = 0, ColorRGBA(200, 200, 200, 255), ColorRGBA(0, 0, 0, 185)), Color), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    If npcNum > 0 Then
                        RenderTexture(Tex_Npc(npcNum), x, y + 2, 0, 0, 64, 46, 64, 46, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                    'change model visible
                    If Timer(5) < 100 Then
                        ' From here npcNum is reused as the cloak animation frame, chosen by
                        ' 50-tick bands of Timer(5): 0 below 100, then 1 to 6 up to 399, then back
                        ' down to 3 and 2. For example, Timer(5) = 420 falls in the 400 to 449
                        ' band and gives frame 3.
                        npcNum = 0
                    End If
                    If Timer(5) < 150 And Timer(5) >= 100 Then
                        npcNum = 1
                    End If
                    If Timer(5) < 200 And Timer(5) >= 150 Then
                        npcNum = 2
                    End If
                    If Timer(5) < 250 And Timer(5) >= 200 Then
                        npcNum = 3
                    End If
                    If Timer(5) < 300 And Timer(5) >= 250 Then
                        npcNum = 4
                    End If
                    If Timer(5) < 350 And Timer(5) >= 300 Then
                        npcNum = 5
                    End If
                    If Timer(5) < 400 And Timer(5) >= 350 Then
                        npcNum = 6
                    End If
                    If Timer(5) < 450 And Timer(5) >= 400 Then
                        npcNum = 3
                    End If
                    If Timer(5) < 500 And Timer(5) >= 450 Then
                        npcNum = 2
                    End If

                    'render bandit cloack
                    If Timer(5) >= 500 Then
                        ' At 500 the cycle ends: frame 0 is drawn, cadenaBoolean is cleared and
                        ' Timer(5) restarts, so the sequence loops for as long as Timer(5) keeps
                        ' advancing.
                        RenderTexture(Tex_UI(GUIWindow(UIEnum.STALKER).pic).graphic.texture, 0, 0, 0 * 87, 0, 87, 80, 87, 80, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        cadenaBoolean = False
                        Timer(5) = 0
                    Else
                        ' Frames sit side by side, 87 pixels wide, in the STALKER texture, so
                        ' frame 3 is read from source x 261.
                        RenderTexture(Tex_UI(GUIWindow(UIEnum.STALKER).pic).graphic.texture, 0, 0, npcNum * 87, 0, 87, 80, 87, 80, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                Case ClassType.KnightFree
                    With GUIWindow(UIEnum.KNIGHT)


                        ' When the KNIGHT window is flagged Zoom, its stored position is divided
                        ' by ScreenZoom before drawing; otherwise the position is used as is.
                        If .Zoom Then
                            x = CInt(GetUIPos(UIEnum.KNIGHT, False).X / ScreenZoom)
                            y = CInt(GetUIPos(UIEnum.KNIGHT, False).Y / ScreenZoom)
                        Else
                            x = GetUIPos(UIEnum.KNIGHT, False).X
                            y = GetUIPos(UIEnum.KNIGHT, False).Y
                        End If
                    End With

                    ' Any failure in the knight bars is swallowed here, so the tip drawing after
                    ' the Select still runs.
                    Try
                        RenderTexture(Tex_UI(36).graphic.texture, x, y, 0, 0, GUIWindow(UIEnum.KNIGHT).Width, GUIWindow(UIEnum.KNIGHT).Height, GUIWindow(UIEnum.KNIGHT).Width, GUIWindow(UIEnum.KNIGHT).Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        ' Draw the bars
                        Dim barMax As Long = 138
                        ' Bar capacity grows with level and strength: level 5 with strength 20
                        ' gives (50 + 20) * 4 = 280. A zero or negative total skips both bars and
                        ' their labels, which also avoids dividing by zero below.
                        Dim prjLifeTotal As Integer = (Player(MyIndex).GetLevel * 10 + GetPlayerStat(MyIndex, Stats.strength, 0, False)) * 4
                        If prjLifeTotal > 0 Then
                            ' The barMax factors cancel, so the target width is PlayerSolar(0) /
                            ' prjLifeTotal * 138; with 140 of 280 that is 69 pixels. Only this
                            ' target is stored here, while the bar is drawn with the separate
                            ' BarWidth_GuiSolar0 value.
                            BarWidth_GuiSolar0_Max = CLng((((CDbl(PlayerSolar(0)) / CDbl(barMax)) / (CDbl(prjLifeTotal) / CDbl(barMax)))) * barMax)
                            ' A full bar, whose target is exactly 138, switches its blue channel
                            ' between 255 and 0 as chatShowLine changes, so it blinks; otherwise
                            ' it is drawn untinted.
                            If barMax = BarWidth_GuiSolar0_Max Then drawColor = ColorRGBA(255, 255, CInt(IIf(chatShowLine = "", 255, 0)), 255) Else drawColor = dfColor
                            RenderTexture(Tex_Bars(11), x + 70, y + 26, 0, 0, BarWidth_GuiSolar0, Tex_Bars(11).Size.Y, BarWidth_GuiSolar0, Tex_Bars(11).Size.Y, drawColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            BarWidth_GuiSolar1_Max = CLng((((CDbl(PlayerSolar(1)) / CDbl(barMax)) / (CDbl(prjLifeTotal) / CDbl(barMax)))) * barMax)
                            ' The second bar blinks the same way at full, but through its green
                            ' channel.
                            If barMax = BarWidth_GuiSolar1_Max Then drawColor = ColorRGBA(255, CInt(IIf(chatShowLine = "", 255, 0)), 255, 255) Else drawColor = dfColor
                            RenderTexture(Tex_Bars(12), x + 70, y + 41, 0, 0, BarWidth_GuiSolar1, Tex_Bars(12).Size.Y, BarWidth_GuiSolar1, Tex_Bars(12).Size.Y, drawColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                            For i1 As Integer = 0 To 1
                                ' The label is the fill as a percent: 140 / 280 formats to "0.50",
                                ' which times 100 gives "50". Only a completely filled bar yields
                                ' the text "100", and that is what ends tutorial step 3.
                                text = CStr(Format(PlayerSolar(i1) / prjLifeTotal, "0.00") * 100)
                                ' The bar whose index matches Selected keeps the default color;
                                ' the other label is black.
                                If Selected = i1 Then
                                    drawColor = dfColor
                                Else
                                    drawColor = getColor.Black
                                End If

                                DrawFonte(text, drawColor, x + 75, y + 26 + (i1 * 13), 0, GameWindow, False, 5, 0, 0, 1)
                                If text = "100" And tutorialIndex = 3 Then
                                    'create tutorial
                                    ClearTutorial()
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        'do nothing only use until find alternative
                    End Try
                Case ClassType.Mage
                    x = GetUIPos(UIEnum.MAGE, False).X
                    y = GetUIPos(UIEnum.MAGE, False).Y
                    RenderTexture(Tex_UI(GUIWindow(UIEnum.MAGE).pic).graphic.texture, x, y, 0, 0, GUIWindow(UIEnum.MAGE).Width, GUIWindow(UIEnum.MAGE).Height, GUIWindow(UIEnum.MAGE).Width, GUIWindow(UIEnum.MAGE).Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    ' Four element slots form a diamond relative to the window: top (50,14), left
                    ' (11,55), right (89,55) and bottom (50,96). Slots without an icon are
                    ' skipped.
                    For i1 As Integer = 1 To 4
                        If PlayerElement(i1).Icon > 0 Then

                            Select Case i1
                                Case 1
                                    i = 50
                                    j = 14
                                Case 2
                                    i = 11
                                    j = 55
                                Case 3
                                    i = 89
                                    j = 55
                                Case 4
                                    i = 50
                                    j = 96
                                Case Else
                                    'do nothing here, doesnt exist other class graph
                            End Select
                            Dim icon As Integer = PlayerElement(i1).Icon
                            If icon > 0 Then
                                ' Element icons are 30-pixel columns in one strip, so icon 2 is
                                ' read from source x 30. The sprite is placed 2 pixels left of and
                                ' 7 pixels above the slot offset.
                                RenderTexture(Tex_Misc(46), x + i - 2, y + j - 7, (icon - 1) * 30, 0, 30, 41, 30, 41, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                ' Selected holds the element Num rather than the slot index, which
                                ' matches what Input_ClassHab stores on a mage click.
                                If Selected = PlayerElement(i1).Num Then
                                    RenderTexture(Tex_Misc(11), x + i - 1, y + j - 6, 0, 0, 28, 39, 28, 39, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If
                                DrawFonte(PlayerElement(i1).Value.ToString, dfColor, AlignCenter(PlayerElement(i1).Value.ToString, x + i + 16, 8), y + j + 16, 0, GameWindow, False, 8, 0, 0, 1)
                            End If
                        End If
                    Next

                Case ClassType.Archer
                    x = GetUIPos(UIEnum.HUNTER, False).X
                    y = GetUIPos(UIEnum.HUNTER, False).Y
                    Dim w As Integer = GUIWindow(UIEnum.HUNTER).Width
                    Dim h As Integer = GUIWindow(UIEnum.HUNTER).Height
                    RenderTexture(Tex_UI(GUIWindow(UIEnum.HUNTER).pic).graphic.texture, x, y, 0, 0, w, h, w, h, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                    Dim qtd As Long
                    Dim draw As Boolean
                    ' Four arrow slots start 11 pixels in and step 34 pixels. Each one shows its
                    ' arrow item icon and the count, and the count turns red at 1000 or below.
                    For i1 As Integer = 0 To 3
                        With PlayerClasses.Hunter.Arrow(i1)
                            draw = False
                            If .Num > 0 Then
                                qtd = .Value
                                ' The icon is drawn only when the item's picture index lies within
                                ' the loaded item textures; draw records this for the highlight
                                ' below.
                                If Item(.Num).Pic > 0 And Item(.Num).Pic <= GraphicFiles(MyTexture.item).Max Then
                                    DrawItemIcon(CUShort(.Num), New Vector2(x + 11 + (i1 * 34), y + 2), dfColor, 0, Nothing, 0, Flip.Normal, False)
                                    draw = True
                                End If
                                DrawFonte(CStr(qtd), CType(IIf((qtd > 1000), dfColor, getColor.Red), Color), AlignCenter(CStr(qtd), x + 29 + (i1 * 34), 8), y + 28, 0, GameWindow, False, 8, 0, 0, 1)

                            End If
                            If i1 = Selected Then
                                ' The highlight reads source x 32 over a drawn icon and 0 over an
                                ' empty slot. Its source square switches between 32 and 30 pixels
                                ' and its position shifts by 1 as chatShowLine changes, so it
                                ' pulses.
                                RenderTexture(Tex_UI(174).graphic.texture, x + 11 + (i1 * 34) + CInt(IIf((chatShowLine = "|"), 0, 1)), y + 2 + CInt(IIf((chatShowLine = "|"), 0, 1)), CInt(IIf(draw, 32, 0)), 0, CInt(IIf((chatShowLine = "|"), 32, 30)), CInt(IIf((chatShowLine = "|"), 32, 30)), 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                        End With
                    Next
            End Select

            ' Tips are drawn inside the same view, before the view is reset.
            If characterHabTip > 0 Then
                drawHabTips()
            End If
        Catch ex As Exception
        End Try
        'clear view
        SetGameView(False, ScreenZoom)
    End Sub
    ''' <summary>
    ''' Places a tooltip above the window that matches characterHabTip (1 knight, 2 stalker, 3 mage,
    ''' 4 hunter), with its text taken from GetText. Any other value draws a fixed placeholder at
    ''' position 0,0.
    ''' </summary>
    Public Sub drawHabTips()
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim text As String
        Select Case characterHabTip
            Case 1
                x = GUIWindow(UIEnum.KNIGHT).X + 120
                y = GUIWindow(UIEnum.KNIGHT).Y - 30
                text = GetText(360, Nothing)
            Case 4
                x = GUIWindow(UIEnum.HUNTER).X + 95
                y = GUIWindow(UIEnum.HUNTER).Y - 20
                text = GetText(362, Nothing)
                w = 105
            Case 3
                x = GUIWindow(UIEnum.MAGE).X + 72
                y = GUIWindow(UIEnum.MAGE).Y - 50
                text = GetText(361, Nothing)
                w = 127
            Case 2
                x = GUIWindow(UIEnum.STALKER).X + 64
                y = GUIWindow(UIEnum.STALKER).Y - 25
                text = GetText(364, Nothing)
            Case Else
                text = "Nada"
        End Select
        Dim Count As Integer
        ' WrapText is given a 260-pixel width and reports a line Count. One is added so the box
        ' covers every line at 15 pixels each plus 4; for example, Count 2 becomes 3, which gives
        ' a 49-pixel box.
        WrapText(text, 5, 260, Count)
        If Count >= 0 Then
            Count += 1
        End If
        DrawBox(260, (15 * Count) + 4, x - 9, y - 2, getColor.Original, 0)
        DrawFonte(text, dfColor, x, y - 0, 0, GameWindow, False, 5, 13, 220, 1)
    End Sub

#Region "Input"
    ''' <summary>
    ''' Handles mouse input for the panel window returned by getClassHabUI(0). With Handle 3, a left
    ''' press not taken by HandleMouseDownByWindow opens tutorial step 3. With Handle 1, a left
    ''' press selects a mage element or archer slot, and a right press on an archer slot sends a
    ''' HUNTER button message for it. Handle 2 does nothing.
    ''' </summary>
    Public Sub Input_ClassHab(ByVal myButton As Byte, Handle As Byte)
        Dim resistPos As Vector2 = New Vector2(0, 0)

        Dim winID As UIEnum = getClassHabUI(0)
        Select Case Handle
            Case 3
                If Not HandleMouseDownByWindow(winID, 50, 0) And myButton = 1 Then CreateTutorial(3)
            Case 1
                If Not HandleMouseDownByWindow(winID, 50, 0) Then
                    If myButton = 1 Then
                        Select Case winID
                            Case UIEnum.KNIGHT

                            Case UIEnum.STALKER

                            Case UIEnum.MAGE
                                Dim MaxresistENum As Integer = PlayerClasses.Mage.ElementCount

                                ' These hit boxes match the mage highlight positions (the slot
                                ' offset minus 1 across and 6 down), scaled by ScreenZoom. The
                                ' loop count comes from ElementCount.
                                For i As Integer = 1 To ((MaxresistENum))   'equivale ao 4

                                    Select Case i
                                        Case 1
                                            resistPos = New Vector2(CInt(49 * ScreenZoom), CInt(8 * ScreenZoom))
                                        Case 2
                                            resistPos = New Vector2(CInt(10 * ScreenZoom), CInt(49 * ScreenZoom))
                                        Case 3
                                            resistPos = New Vector2(CInt(88 * ScreenZoom), CInt(49 * ScreenZoom))
                                        Case 4
                                            resistPos = New Vector2(CInt(49 * ScreenZoom), CInt(90 * ScreenZoom))
                                    End Select

                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(CInt(GetUIPos(UIEnum.MAGE, False).X + resistPos.X), CInt(GetUIPos(UIEnum.MAGE, False).Y + resistPos.Y)), New Vector2(CInt(28 * ScreenZoom), CInt(39 * ScreenZoom)), False) Then
                                        ' Clicking the element that is already selected changes
                                        ' nothing. A new element stores its Num in Selected,
                                        ' raises SaveSelected and ends tutorial step 3, and the
                                        ' first hit ends the loop.
                                        If Selected <> PlayerElement(i).Num Then
                                            If Selected > 0 Then
                                                Selected = 0
                                            End If
                                            Selected = CByte(PlayerElement(i).Num)
                                            SaveSelected = True
                                            If tutorialIndex = 3 Then
                                                'create tutorial
                                                ClearTutorial()
                                            End If
                                        End If

                                        Exit For
                                    End If
                                Next

                            Case UIEnum.HUNTER
                                ' A left click tests slots 0 to 2 with zoom-scaled boxes and
                                ' stores the slot index in Selected, which the archer drawing
                                ' compares against.
                                For i As Integer = 0 To 2
                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(CInt(GetUIPos(UIEnum.HUNTER, False).X + 11 * ScreenZoom + i * (34 * ScreenZoom)), CInt(GetUIPos(UIEnum.HUNTER, False).Y + 2 * ScreenZoom)), New Vector2(CInt(32 * ScreenZoom), CInt(32 * ScreenZoom)), False) Then
                                        Selected = CByte(i)
                                        Exit For
                                    End If
                                Next
                        End Select
                    ElseIf myButton = 2 Then

                        If winID = UIEnum.KNIGHT Then

                        ElseIf winID = UIEnum.HUNTER Then
                            ' A right click uses unscaled offsets from getScreenPositionX/Y. The
                            ' request is sent only when FindOpenInvSlot finds room for that slot's
                            ' arrow item; otherwise text 23 is logged in red and the whole handler
                            ' returns.
                            For i As Integer = 0 To 2
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(getScreenPositionX(UIEnum.HUNTER, 0, False) + 11 + (i * 34), getScreenPositionY(UIEnum.HUNTER, 0, False) + 2), New Vector2(32, 32), False) Then
                                    'does the player have an open inventory slot?
                                    If FindOpenInvSlot(CUShort(PlayerClasses.Hunter.Arrow(i).Num), 0) = 0 Then
                                        CreateLogMsg(GetText(23, Nothing), getColor.Red)
                                        Exit Sub
                                    End If

                                    Send_Button(UIEnum.HUNTER, 0, i, Nothing, 0)
                                End If
                            Next
                        End If
                    End If
                End If
            Case 2

        End Select
    End Sub

#End Region
End Module

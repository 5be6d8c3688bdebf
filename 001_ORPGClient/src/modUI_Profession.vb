''' <summary>
''' Draws the professions window (GUIWindow 65) and handles its clicks. Six professions are laid out
''' in two columns, each with its level, unspent points and XP bar. Below them come the five
''' upgrades of SelectedProfession, a per-profession counter, and a tooltip for the hovered upgrade.
''' SelectedProfession is the shared state: Input_Profession changes it, and every drawing routine
''' and GetProfessionUpgradeValue read it to index Profession and PlayerProfession. Upgrade slots
''' are passed 1-based and turned into 0-based indexes by subtracting one.
''' </summary>
Module modUI_Profession

    Public FishShoal As Integer
    ''' <summary>
    ''' Input_Profession only ever assigns values up to 5, matching the six profession indexes.
    ''' </summary>
    Public SelectedProfession As Byte


    Public Sub DrawUI_Profession(X As Integer, Y As Integer, Size As Vector2)
        Dim sText As String, tX As String, nX As Integer, nY As Integer

        With GUIWindow(65)

            RenderTexture(Tex_UI(.pic).Graphic.texture, X, Y, 0, 0, Size.x, Size.y, Size.x, Size.y, dfcolor, GameWindow)
        End With


        DrawUITitle(UIEnum.PROFESSION, New Vector2(X, Y), lang.Custom)

        ' Text ids for the six profession names; position i matches profession index i.
        Dim Title As Integer() = {528, 529, 530, 531, 707, 708}

        ' Indexes 0..3 fill the left column at X+75 and 4..5 the right column at X+304, with rows
        ' 44 pixels apart restarting at the top. For example, i=5 gives nX=X+304 and nY=Y+84.
        For i As Integer = 0 To 5 '2 column
            sText = GetText(Title(i))
            nX = X + IIf(i > 3, 304, 75)
            nY = Y + 40 + (44 * IIf(i > 3, i - 4, i)) '2 column
            DrawFonte(sText, ColorRGBA(105, 12, 77, 255), nX, nY, 0, GameWindow)

            DrawSpellIcon(Profession(i).Icon, New Vector2(nX - IIf(i > 3, 49, 50), nY + 4), dfcolor)

            If PlayerProfession(i).points > 0 Then

                ' The points label only appears when points are above zero, and GetText gets the
                ' suffix "s" only when there is more than one point.
                tX = PlayerProfession(i).points & " " & GetText(441, IIf(PlayerProfession(i).points > 1, "s", ""))
                DrawFonte(tX, dfcolor, AlignCenter(tX, nX, 8) - 31, nY + 20, 0, GameWindow, False, 8)

            End If

            tX = GetText(503, PlayerProfession(i).level)
            DrawFonte(tX, ColorRGBA(105, 12, 77, 255), rightAlign(tX, nX + 159), nY, 0, GameWindow)

            ' The bar's maximum is 150 × level, so level 3 fills at 450 XP; the label below shows
            ' the same pair.
            DrawUI_Bar(15, CInt(PlayerProfession(i).exp), 150 * CInt(PlayerProfession(i).level), New Vector2(X + IIf(i > 3, 307, 77), nY + 20), dfcolor, 150, BarWidth_Profession(i), BarWidth_Profession_Max(i))
            tX = PlayerProfession(i).exp & "/" & 150 * CInt(PlayerProfession(i).level)
            DrawFonte(tX, dfcolor, nX + AlignCenter(tX, 79, 8), nY + 13, 0, GameWindow, False, 8)

        Next

        ' Row i shows upgrade i−1 with its top at Y+188+44i, so the first row starts at Y+232. The
        ' tooltip test below uses the same boxes.
        For i As Integer = 1 To 5

            DrawSpellIcon(Profession(SelectedProfession).Upgrade(i - 1).Icon, New Vector2(X + 25, Y + 188 + (i * 44)), dfcolor)
            DrawFonte(String.Format("{0}", Profession(SelectedProfession).Upgrade(i - 1).name(GetClientLanguage)), ColorRGBA(105, 12, 77, 255), X + 64, Y + 185 + (i * 44), 0, GameWindow)
            DrawFonte(String.Format("{0}", Profession(SelectedProfession).Upgrade(i - 1).desc(GetClientLanguage)), ColorRGBA(0, 0, 0, 255), X + 64, Y + 197 + (i * 44), 0, GameWindow, False, 3, 11, 120)

            tX = String.Format("{0}/{1}", PlayerProfession(SelectedProfession).upgrade(i - 1), Profession(SelectedProfession).Upgrade(i - 1).MaxLevel)
            DrawFonte(tX, dfcolor, AlignCenter(tX, X + 44, 8), Y + 206 + (i * 44), 0, GameWindow, False, 8)

        Next

        Dim Time As Long = PlayerProfession(SelectedProfession).times
        ' Profession 5 labels its counter with text 719, all others with text 534.
        tX = IIf(SelectedProfession = 5, GetText(719), GetText(534)) + ":"
        DrawFonte(tX, ColorRGBA(105, 12, 77, 255), X + 26, Y + 448, 0, GameWindow)
        DrawFonte(Time.ToString, ColorRGBA(105, 12, 77, 255), rightAlign(Time.ToString, X + 469), Y + 448, 0, GameWindow)

        For i As Integer = 1 To 5

            ' Hovering the 32×32 icon of a row draws a 195-wide tooltip to the left of the cursor,
            ' using the second 97-pixel strip of UI texture 146.
            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X + 25, Y + 188 + (i * 44)), New Vector2(32, 32)) Then

                RenderTexture(Tex_UI(146).Graphic.texture, GlobalX - 195, GlobalY, 0, 1 * 97, 195, 97, 195, 97, dfcolor, GameWindow)

                DrawSpellIcon(Profession(SelectedProfession).Upgrade(i - 1).Icon, New Vector2(GlobalX - 188, GlobalY + 26), dfcolor, False, 2)

                DrawFonte(Profession(SelectedProfession).Upgrade(i - 1).name(GetClientLanguage), dfcolor, GlobalX - 195 + 8, GlobalY + 3, 0, GameWindow)

                DrawUpgradeDesc(CByte(i))

            End If
        Next

    End Sub

    ''' <summary>
    ''' Takes a 1-based slot and draws two labelled lines filled by GetProfessionUpgradeValue,
    ''' placed from curCursor. Profession 1 slot 5 also lists rewards set 35 above the cursor.
    ''' </summary>
    Public Sub DrawUpgradeDesc(upgSlot As Byte)
        Dim tempstring As String = ""
        Dim ProfessionValue As String = ""
        Dim Amount As UInt16 = PlayerProfession(SelectedProfession).upgrade(upgSlot - 1)

        GetProfessionUpgradeValue(upgSlot, ProfessionValue, tempstring)

        DrawText(1, GetText(717).ToUpper & ":", New Vector2(curCursor.x - 118, curCursor.y + 23), dfcolor, GameWindow, 3, 0, 9)
        DrawFonte(ProfessionValue, dfcolor, curCursor.x - 110, curCursor.y + 33, 0, GameWindow)

        DrawText(1, GetText(716).ToUpper & ":", New Vector2(curCursor.x - 118, curCursor.y + 48), dfcolor, GameWindow, 3, 0, 9)
        DrawFonte(tempstring, dfcolor, curCursor.x - 110, curCursor.y + 58, 0, GameWindow)

        If SelectedProfession = 1 And upgSlot = 5 Then 'Treasure
            Call DrawRandomRewardsDesc(35, New Vector2(curCursor.x - 195, curCursor.y - 361))
        End If

    End Sub

    ''' <summary>
    ''' Returns the per-level increase in upgModificator and the current total in upgValue. Both
    ''' come from indexing five-element arrays with upgSlot−1, so upgSlot must be 1..5. Every
    ''' element is formatted before indexing, and a SelectedProfession above 5 leaves both strings
    ''' unchanged.
    ''' </summary>
    Sub GetProfessionUpgradeValue(upgSlot As Byte, ByRef upgModificator As String, ByRef upgValue As String)
        Dim Amount As UInt16 = PlayerProfession(SelectedProfession).upgrade(upgSlot - 1)

        With PlayerProfession(SelectedProfession).upgrade(upgSlot - 1)

            Select Case SelectedProfession

                Case 0

                    upgModificator = New String() {"+3% Chance", "+1% Chance", "+8.6% Chance", "+2.5 HP", "+1 XP"}(upgSlot - 1)

                    ' For Amount 3, slot 4 gives 100 + CInt(7.5) = 108 HP, since CInt rounds
                    ' halves to even.
                    upgValue = New String() {$"{Math.Abs(Amount * 3)}% Chance", $"{Amount + 10}% Chance", $"{8.6 * Amount}% Chance", $"{100 + CInt(2.5 * Amount)} HP", $"{Amount * 3}% Chance"}(upgSlot - 1)


                Case 1

                    upgModificator = New String() {"+1 Skull", "+1.5% Chance", "+2.5% Chance", "+0.5 Skulls", "+1% Chance"}(upgSlot - 1)
                    ' Convert.ToByte(True) is 1, so slot 3's upper XP bound is 2 once trained and
                    ' 1 at Amount 0. Slot 1 reads "0 Skulls" when untrained.
                    upgValue = New String() {$"{IIf(Amount > 0, "1 to " & Amount.ToString, "0")} Skulls", $"{1.5 * Amount}% Chance", $"{2.5 * Amount}% - 1 to {1 + Convert.ToByte(Amount > 0)} XP", $"{CInt(0.5 * Amount)} Skulls", $"{1 * Amount}% Chance"}(upgSlot - 1)


                Case 2

                    upgModificator = New String() {"-0.25 Seconds", "+1.5% Chance", "+1.4% Chance", "+0.5 Skulls", "0.75% Chance"}(upgSlot - 1)
                    ' Slot 1 with Amount 3 gives 750/1000 = 0.75 Seconds; Int truncates slot 3, so
                    ' 1.4×3 = 4.2 shows 4.
                    upgValue = New String() {$"{Amount * 250 / 1000} Seconds", $"{Amount * 1.5}% Chance", $"{Int(1.4 * Amount)}% Chance", $"{CInt(0.5 * Amount)} Skulls", $"{Amount * 0.75}% Chance"}(upgSlot - 1)


                Case 3

                    upgModificator = New String() {"+1.5% Chance", "+1 Fish Hook HP", "+1 Skull", "+0.5 Skulls", "+1.75% Chance"}(upgSlot - 1)
                    upgValue = New String() {$"{CInt(Amount * 1.5)}% Chance", $"{Amount} Fish Hook HP", $"{IIf(Amount > 0, "1 to " & Amount.ToString, "0")} Skulls", $"{CInt(0.5 * Amount)} Skulls", $"{Math.Abs(Amount * 1.75)}% Chance"}(upgSlot - 1)

                Case 4

                    upgModificator = New String() {"+10 Seconds", "+1% Chance", "+0.6 Seconds", "+0.5 Skulls", "-0.5% Chance"}(upgSlot - 1)
                    ' Slot 1 starts at 120 seconds and adds 10 per level: Amount 2 shows "1 to 140
                    ' Seconds".
                    upgValue = New String() {$"1 to {120 + (Amount * 10)} Seconds", $"{Amount}% Chance", $"{0.6 * Amount} Seconds", $"{CInt(0.5 * Amount)} Skulls", $"{0.5 * Amount}% Chance"}(upgSlot - 1)

                Case 5

                    upgModificator = New String() {"-2% Tax", $"+6 {GetText(719)}", "+1 XP", "+1 Char", "+50 Max Stack"}(upgSlot - 1)
                    ' Tax is 50 + 2×Amount through CByte, which throws above 255. The time text
                    ' passes (28800 + 360×Amount)/60 minutes, so 480 at Amount 0, to
                    ' formatMinutes.
                    upgValue = New String() {$"-{CByte(50 + Amount * 2)}% Tax", $"{formatMinutes((28800 + (Amount * 360)) / 60)} {GetText(720)}", $"{2 * Amount}% - 1 to {IIf(Amount > 0, 4, 1)} XP", $"{15US + Amount} Chars", $"{500 + (Amount * 50)} Max Stack"}(upgSlot - 1)


            End Select

        End With

    End Sub

    Sub Input_Profession(myButton As Byte, Handle As Byte)

        Dim Break As Boolean

        Select Case Handle

            Case 1

                If Not HandleMouseDownByWindow(65, 50) Then
                    Select Case myButton

                        Case 1

                        Case 2

                    End Select
                End If

            Case 2

                ' A hit on the close button ends handling before any other button is checked.
                If Input_CloseButton(UIEnum.PROFESSION, True) Then Exit Sub
                If myButton = 1 Then
                    Dim tempVal As Integer
                    For i As Integer = 1 To 50
                        tempVal = HandleMouseUpByWindow(65, i, Break)
                        Select Case tempVal
                            ' To ranges compare ids by value, so they rely on ids ascending across
                            ' these slots. Id 234 trains upgrade 0 of the selected profession; other
                            ' ids map to id - 320, so 322 trains upgrade 2.
                            Case GUIWindow(65).button(1), GUIWindow(65).button(10) To GUIWindow(65).button(13)
                                Send_TrainStat(IIf(tempVal = 234, 0, tempVal - 320), 1, False)
                            ' Buttons 2..9 select a profession by id − 313, so id 315 selects 2.
                            ' Results above 5 are ignored, and the first Case wins where ranges
                            ' overlap.
                            Case GUIWindow(65).button(2) To GUIWindow(65).button(9)
                                If tempVal - 313 <= 5 Then SelectedProfession = CByte(tempVal - 313)
                        End Select

                        If Break Then Exit For

                    Next
                ElseIf myButton = 2 Then


                End If


        End Select

    End Sub


End Module

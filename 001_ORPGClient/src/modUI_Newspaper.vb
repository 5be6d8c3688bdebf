' Draws the in-game newspaper window and handles its hover tooltips, mouse clicks and cover-image
' download, all through the shared Newspaper record. DrawUI_Newspaper renders the page each frame:
' the date line, a Monday-to-Sunday event strip, rank portraits, the message, a cover or
' placeholder, the daily-check rewards and a four-option poll. CheckNewspaperEventDesc hit-tests
' the same layout and calls DrawNewspaperEventDesc, which reads names and texts from
' GetNewspaperEventDesc. Input_Newspaper turns button releases into navigation, external links or
' poll choices, and the selPoll it sets is what the poll drawing marks.
Imports ORPGClient.modGraphics
Imports ORPGClient.modTypes
Imports SFML.Graphics
Imports SFML.Window
Imports ORPGClient.modTexture
Imports ORPGClient.modCharacter
Imports System.Net
Imports System.IO
Imports ORPGClient.modInput

Module modUI_Newspaper
    ''' <summary>
    ''' Cover image for the newspaper; Texture stays Nothing until Download_FanArt succeeds, and the
    ''' drawing code uses that to choose between the cover and a placeholder.
    ''' </summary>
    Public Structure NewspaperCoverRec
        Dim Url As String
        Dim Texture As Texture
    End Structure
    ''' <summary>
    ''' Newspaper content plus the current UI selections; one shared instance is read by the drawing
    ''' code and written by the input handler.
    ''' </summary>
    Public Structure NewspaperRec
        Dim Title As String
        Dim Url As String
        Dim EventUrl As String
        Dim playersOnline As Integer
        Dim Message As String
        Dim WorldBoss() As Date

        Dim Cover As NewspaperCoverRec
        ''' <summary>
        ''' ServerDay and ServerMonth feed the date line; ServerMonth is 1-based, so month 1 picks
        ''' text 746 and month 12 picks text 757.
        ''' </summary>
        Dim ServerDay As Byte
        Dim ServerMonth As Byte
        ''' <summary>
        ''' selRank and selPlayer pick the rank entry that is shown as a portrait and used by event
        ''' 11's tooltip text.
        ''' </summary>
        Dim selRank As Byte
        Dim selPlayer As Byte
        ''' <summary>
        ''' Chosen poll option, 1 to 4; 0 means none is chosen, and then the vote button sends
        ''' nothing.
        ''' </summary>
        Dim selPoll As Byte
        Dim PollName As String

        ''' <summary>
        ''' The poll drawing reads Poll(0) to Poll(3), so this array needs at least four entries.
        ''' </summary>
        Dim Poll() As String
    End Structure
    Public Newspaper As NewspaperRec

    Public Const UpdateUrl As String = "https://news.example/blog-article.php?id=#"

    Public Const MAX_POLL As Byte = 3
    ''' <summary>
    ''' Upper bound of a 0-based loop, so a value of 1 gives two world-boss hover panels.
    ''' </summary>
    Public Const MAX_WORLDBOSSES As Byte = 1


    ''' <summary>
    ''' Besides naming event days, each value picks a 50-pixel-wide column of the day icon sheet,
    ''' for example Dig = 2 gives source x 100.
    ''' </summary>
    Enum NewspaperDay
        Festival
        OX
        Dig
        Lucas
        bronze
        oggradf
    End Enum
    ''' <summary>
    ''' Shows event tooltips while the newspaper is visible and the cursor is over a weekday cell or
    ''' a world-boss panel. Hit boxes use the same grid as DrawUI_Newspaper, scaled by ScreenZoom.
    ''' </summary>
    Public Sub CheckNewspaperEventDesc()
        Dim startPos = New Vector2(modGraphics.getScreenPositionX(UIEnum.NEWSPAPER, 0, False), modGraphics.getScreenPositionY(UIEnum.NEWSPAPER, 0, False))
        Dim Width As Integer
        Dim Height As Integer

        ' Holds one or two event numbers for the hovered day; -1 in slot 0 means the day has no
        ' event.
        Dim typesDay(2) As Integer

        If GUIWindow(UIEnum.NEWSPAPER).Visible Then

            For i = 0 To 6
                ' Maps the loop index to DayOfWeek so that i runs Monday to Sunday: i = 0 gives 2
                ' - 1 = 1 (Monday), i = 5 gives 6 (Saturday), and i = 6 gives 1 - 1 = 0 (Sunday),
                ' matching the strip order.
                Select Case IIf((i < 6), i + 2, 1) - 1
                    Case DayOfWeek.Tuesday
                        ReDim typesDay(0)
                        typesDay(0) = 2
                    Case DayOfWeek.Wednesday
                        ReDim typesDay(0)
                        typesDay(0) = 3
                    Case DayOfWeek.Thursday
                        ReDim typesDay(0)
                        typesDay(0) = 4
                    ' Weekend days carry two events, so the array is resized to two slots and each
                    ' slot gets its own tooltip.
                    Case DayOfWeek.Saturday
                        ReDim typesDay(1)
                        typesDay(0) = 3
                        typesDay(1) = 0
                    Case DayOfWeek.Friday
                        ReDim typesDay(0)
                        typesDay(0) = 0
                    Case DayOfWeek.Sunday
                        ReDim typesDay(1)
                        typesDay(0) = 5
                        typesDay(1) = 0
                    Case Else
                        ReDim typesDay(0)
                        typesDay(0) = -1
                End Select

                ' Cells 0 to 4 sit in one row 57 units apart; cells 5 and 6 stay in the fifth
                ' column and drop 55 and 110 units, so Saturday and Sunday stack below Friday.
                If typesDay(0) > -1 Then
                    Width = CInt(startPos.x + (23 * ScreenZoom) + (IIf((i < 5), (i * (57 * ScreenZoom)), (228 * ScreenZoom))))
                    Height = CInt(startPos.y + (98 * ScreenZoom) + (IIf((i > 4), ((i - 4) * (55 * ScreenZoom)), 0)))
                    ' The hover area is 50 by 48 units, the same size as the icon drawn in the
                    ' strip.
                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(Width, Height), New Vector2(50 * ScreenZoom, 48 * ScreenZoom), False) Then
                        Dim old As Integer

                        ' Each event is drawn with its slot index as Count, so the second tooltip
                        ' is pushed below the first one.
                        For j = 0 To UBound(typesDay)
                            ' old only ever becomes 0 here, so each tooltip gets typesDay(0) as
                            ' its previous event; its wrapped text height sets the offset of the
                            ' second tooltip.
                            If j - 1 >= 0 Then old = j - 1
                            If typesDay(j) > -1 Then DrawNewspaperEventDesc(typesDay(j), j, typesDay(old))
                        Next j
                    End If
                End If
            Next

            ' Boss panels are 109 by 105 units and 114 units apart. The event number is bronze (4)
            ' + i + 7, giving 11 for the first panel and 12 for the second, which are the two boss
            ' cases in GetNewspaperEventDesc.
            For i = 0 To MAX_WORLDBOSSES
                Width = CInt(startPos.x + ((22) * ScreenZoom) + (((114) * ScreenZoom * i)))
                Height = CInt(startPos.y + (152 * ScreenZoom))
                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(Width, Height), New Vector2(109 * ScreenZoom, 105 * ScreenZoom), False) Then
                    ' Draw Event desc
                    DrawNewspaperEventDesc(NewspaperDay.bronze + i + 7, 0, -1)
                End If
            Next


        End If
    End Sub

    ''' <summary>
    ''' Gives the event icon for a weekday. Monday, and anything else, returns 255, which the strip
    ''' treats as no icon.
    ''' </summary>
    Function GetNewspaperDay(nDate As Date) As Byte
        Try
            Select Case nDate.DayOfWeek
                Case DayOfWeek.Tuesday
                    Return NewspaperDay.Dig

                Case DayOfWeek.Wednesday, DayOfWeek.Saturday
                    Return NewspaperDay.Lucas

                Case DayOfWeek.Thursday
                    Return NewspaperDay.bronze

                Case DayOfWeek.Friday
                    Return NewspaperDay.Festival

                Case DayOfWeek.Sunday
                    Return NewspaperDay.oggradf

                Case Else
                    Return 255
            End Select

        Catch ex As Exception
            Return 255
        End Try
    End Function
    ''' <summary>
    ''' Replaces the cover texture with an image downloaded from source. Any failure is caught
    ''' silently and leaves the previous texture in place.
    ''' </summary>
    Public Sub Download_FanArt(source As String)
        Dim WebClient As WebClient = New WebClient()
        Try
            ' DownloadData blocks the calling thread until the whole body has arrived.
            Dim imageBytes As Byte() = WebClient.DownloadData(source)
            Dim ms As MemoryStream = New MemoryStream(imageBytes)
            ' SFML decodes the image from the in-memory bytes; the texture is assigned only when
            ' decoding succeeds.
            Newspaper.Cover.Texture = New Texture(ms)
        Catch ex As Exception

        Finally
            ' The client is disposed on both success and failure.
            WebClient.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Renders the whole page at X, Y; Size is the background size. The outer Catch stops drawing
    ''' at the first error, so a failure part-way leaves the later sections undrawn for that frame.
    ''' </summary>
    Public Sub DrawUI_Newspaper(X As Integer, Y As Integer, Size As Vector2)
        Try
            With GUIWindow(UIEnum.NEWSPAPER)

                Dim Width As Integer = Size.x
                Dim Height As Integer = Size.y
                Dim startPos = New Vector2(X, Y)
                Dim typesDay As Integer
                Dim Name As String

                ' Time of day with an AM/PM marker from ServerTimezone; the strip below uses the
                ' local Now for its dates but ServerTimezone for the highlight.
                Dim servertime As String = $"{ServerTimezone.TimeOfDay} {Format(ServerTimezone, "tt")}"
                ' creates background
                RenderTexture(Tex_UI(.pic).graphic.texture, startPos.x, startPos.y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                DrawText(2, GetText(447, Nothing), New Vector2(FontAlignCenter(GetText(447, Nothing), startPos.x + 345, 45, 1), startPos.y - 2), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 45)

                ' Month name text is picked by offset from 746 using the 1-based ServerMonth.
                DrawText(2, String.Format("{0},  {1}", GetText(746 + (Newspaper.ServerMonth - 1), Nothing), Newspaper.ServerDay), New Vector2(startPos.x + 22, startPos.y + 35), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 20)

                DrawText(2, servertime, New Vector2(FontRightAlign(servertime, startPos.x + Size.x + 20, 20, 1), startPos.y + 35), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 20)

                DrawText(2, GetText(453, Nothing), New Vector2(startPos.x + 21, startPos.y + 66), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 23)
                Try
                    Dim week As Date
                    ' Walks back from today at most six days to find Monday, so week ends up as
                    ' this week's Monday; on a Monday it stops at i = 0.
                    For i = 0 To 6
                        week = (New Date(Now.Year, Now.Month, Now.Day)).AddDays(-i)
                        If week.DayOfWeek = DayOfWeek.Monday Then Exit For
                    Next
                    ' Draws the seven days from that Monday, each cell at the same grid offsets
                    ' that CheckNewspaperEventDesc hit-tests.
                    For i = 0 To 6
                        Dim curDay As Date = week.AddDays(i)
                        typesDay = GetNewspaperDay(curDay)
                        ' The source x is 50 times the event number, so Friday (Festival = 0) uses
                        ' the first icon; days returning 255 get no icon.
                        If typesDay <> 255 Then RenderTexture(Tex_UI(26).graphic.texture, startPos.x + 23 + (IIf((i < 5), (i * 57), 228)), startPos.y + 98 + (IIf((i > 4), ((i - 4) * 55), 0)), 50 * typesDay, 0&, 50, 48, 50, 48, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                        Name = GetText(395 + i, Nothing)

                        ' Day names are cut to their first three characters, which requires names
                        ' of at least three characters; a shorter one throws and the inner Catch
                        ' ends the strip. The day matching the server's weekday is drawn in
                        ' yellow.
                        DrawFonte(Name.Remove(3, (Name.Length - 3)), IIf((ServerTimezone.DayOfWeek = curDay.DayOfWeek), getColor.Yellow, dfColor), startPos.x + 28 + (IIf((i < 5), (i * 57), 228)), startPos.y + 131 + (IIf((i > 4), ((i - 4) * 55), 0)), 0, GameWindow, False, 1, 0, 0, 1.0F)
                        DrawFonte(curDay.Day.ToString(), IIf((ServerTimezone.DayOfWeek = curDay.DayOfWeek), getColor.Yellow, dfColor), rightAlign(curDay.Day.ToString(), startPos.x + 74 + (IIf((i < 5), (i * 57), 228)), 8), startPos.y + 127 + (IIf((i > 4), ((i - 4) * 55), 0)), 0, GameWindow, False, 8, 0, 0, 1.0F)
                    Next
                Catch ex As Exception

                End Try


                ' show past user rank events
                Dim my_rank As Byte
                ' Picks the icon column for the selected rank type, 17 pixels per column; gold
                ' gives 9, so source x 153. Rank types not listed keep 0 and use the first column.
                Select Case Newspaper.selRank
                    Case MyRankType.Level
                        my_rank = 4
                    Case MyRankType.gold
                        my_rank = 9
                    Case MyRankType.lastOnline : my_rank = 15
                    Case MyRankType.guildsLastOnline : my_rank = 17
                    Case MyRankType.guildsLevel : my_rank = 16
                    Case MyRankType.challenger : my_rank = 8
                    Case MyRankType.kills : my_rank = 7
                End Select
                ' The portrait and name appear only when the selected entry has a sprite; the rank
                ' number shown is selPlayer itself.
                With PlayerRank.Rank(Newspaper.selRank).Players(Newspaper.selPlayer)
                    RenderTexture(Tex_Misc(19), startPos.x + 25, startPos.y + 154, 17 * my_rank, 0, 17, 17, 17, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    If .Sprite > 0 Then
                        DrawCharacterPaperdoll(.Sprite, .Hair, ConvStringToRGBA(.HairTint), .paperdoll, New Vector2(startPos.x + 43, startPos.y + 160), Tool.none, False, 1, .Classes)
                        DrawFonte(.Name, dfColor, startPos.x + 29, startPos.y + 240, 0, GameWindow, False, 1, 0, 0, 1.0F)
                        DrawText(2, Newspaper.selPlayer.ToString, New Vector2(FontAlignCenter(Newspaper.selPlayer.ToString, startPos.x + 75, 22, 2), startPos.y + 218), getColor.Black, GameWindow, 0, 0, 22)

                    End If
                End With
                ' show past user rank events

                RenderTexture(Tex_Misc(19), startPos.x + 138, startPos.y + 154, 51, 0, 17, 17, 17, 17, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                With PlayerRank.newspaper
                    If .Sprite > 0 Then
                        DrawCharacterPaperdoll(.Sprite, .Hair, ConvStringToRGBA(.hairColor), .paperdoll, New Vector2(startPos.x + 159, startPos.y + 160), Tool.none, False, 1, .Classes)
                        DrawFonte(.name, dfColor, startPos.x + 143, startPos.y + 240, 0, GameWindow, False, 1, 0, 0, 1.0F)
                    End If
                End With

                DrawText(2, GetText(452, Nothing), New Vector2(startPos.x + 334, startPos.y + 66), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 23)

                DrawFonte(Newspaper.Message, dfColor, startPos.x + 343, startPos.y + 100, 0, GameWindow, False, 10, 0, 0, 1.0F)

                ' With a cover, the whole downloaded image is scaled into a 248 by 129 box, with a
                ' title bar below it.
                If Not IsNothing(Newspaper.Cover.Texture) Then
                    RenderTexture(Newspaper.Cover.Texture, startPos.x + 336, startPos.y + 150 - 23, 0, 0, 248, 129, Newspaper.Cover.Texture.Size.X, Newspaper.Cover.Texture.Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                    RenderTexture(Tex_UI(52).graphic.texture, startPos.x + 336, startPos.y + 268 - 23 - 12, 300, 0, 244, 20, 244, 20, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte(GetTranslatedText(Newspaper.Title), dfColor, startPos.x + 342, startPos.y + 269 - 23 - 12, 0, GameWindow, False, 5, 0, 0, 1.0F)


                Else
                    ' Without a cover, a placeholder frame is drawn, chosen by pointCount's length
                    ' minus one: a length of 1 picks frame 0, and a length of 2 picks frame 1 at x
                    ' 64.
                    RenderTexture(Tex_Npc(31), startPos.x + 426, startPos.y + 148, 64 * (pointCount.Length - 1), 0, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte(GetText(178, {pointCount}), dfColor, startPos.x + 425, startPos.y + 208, 0, GameWindow, False, 5, 0, 0, 1.0F)

                End If


                DrawText(2, String.Format("{0} {1}", GetText(448, Nothing), GetText(449, Nothing)), New Vector2(startPos.x + 20, startPos.y + 253), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 23)

                DrawUI_NewspaperDailyCheck(startPos.x, startPos.y)
                RenderTexture(Tex_Misc(41), startPos.x + 336, startPos.y + 262, 0, 0, 48, 48, 48, 48, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawFonte(Newspaper.PollName, dfColor, startPos.x + 394, startPos.y + 262, 0, GameWindow, False, 10, 14, 160, 1.0F)
                ' Four poll options in a 2 by 2 grid; X and Y are reused as scratch cell offsets
                ' here, which is why everything after this point positions from startPos.
                Dim rowCount As Integer = 4
                For i = 1 To rowCount
                    ' Cell offsets: i = 1 gives (0,0), 2 gives (86,0), 3 gives (0,20) and 4 gives
                    ' (86,20).
                    X = startPos.x + 1 + (86 * ((i - 1) Mod 2))
                    Y = startPos.y + 1 + (20 * ((i - 1) \ 2))
                    ' Reads Poll(0) to Poll(3), so Poll must hold at least four items; an unset
                    ' array throws and the outer Catch skips the rest.
                    DrawFonte($"{Newspaper.Poll(i - 1)}", ColorRGBA(0, 0, 0, 255), X + 352, Y + 312, 0, GameWindow, False, 3, 14, 160, 1.0F)
                    If Newspaper.selPoll = i Then
                        RenderTexture(Tex_Buttons_C(101), X + 334, Y + 315, 0, 0, 12, 12, 12, 12, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                Next

                DrawText(2, GetText(444, Nothing), New Vector2(FontAlignCenter(GetText(444, Nothing), startPos.x + 70, 25, 1), startPos.y + 333), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 23)

                RenderTexture(Tex_Item(531), startPos.x + 93, startPos.y + 329 - 10, 0, 0, 64, 64, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                RenderTexture(Tex_Item(264), startPos.x + 237, startPos.y + 331 - 10, 0, 0, 64, 64, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                DrawText(2, GetText(445, Nothing), New Vector2(FontAlignCenter(GetText(445, Nothing), startPos.x + 220, 25, 1), startPos.y + 333), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 25)
                RenderTexture(Tex_Item(232), startPos.x + 383, startPos.y + 329 - 10, 0, 0, 64, 64, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                Name = GetText(492, Nothing)
                DrawText(2, GetText(448, Nothing), New Vector2(FontAlignCenter(GetText(448, Nothing), startPos.x + 354, 25, 1), startPos.y + 326), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 25)
                DrawText(2, GetText(449, Nothing), New Vector2(FontAlignCenter(GetText(449, Nothing), startPos.x + 354, 25, 1), startPos.y + 346), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 25)
                Name = GetText(493, Nothing)
                ' Text 493 must contain a line feed; its two lines are centred one under the
                ' other, and without a second line the index throws.
                DrawText(2, Name.Split(vbLf)(0), New Vector2(FontAlignCenter(Name.Split(vbLf)(0), startPos.x + 496, 25, 1), startPos.y + 326), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 25)
                DrawText(2, Name.Split(vbLf)(1), New Vector2(FontAlignCenter(Name.Split(vbLf)(1), startPos.x + 494, 25, 1), startPos.y + 346), ColorRGBA(0, 0, 0, 255), GameWindow, 0, 0, 25)

            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows a three-day window of daily-check rewards around the current count, with the end date
    ''' of the cycle above it.
    ''' </summary>
    Public Sub DrawUI_NewspaperDailyCheck(X As Integer, Y As Integer)
        Dim Width As Integer
        Dim Height As Integer
        Dim value As Long
        Dim mValue As String
        Dim mTime As Date

        ' Count 0 is shown as if it were day 1, so the first window is days 1 to 3.
        Dim startIndex As Byte = dailyCheckCount
        If startIndex = 0 Then startIndex = 1

        ' The window is clamped to day 28: a count of 27 gives 27 to 29, which becomes 26 to 28.
        Dim endIndex As Byte = startIndex + 2
        If endIndex > 28 Then
            endIndex = 28
            startIndex = endIndex - 2
        End If
        ' The date 27 days after dailyCheckDate, which is the 28th day if dailyCheckDate counts as
        ' day 1, printed as day/month/year.
        mTime = dailyCheckDate.AddDays(27)

        DrawFonte(GetText(451, Nothing), dfColor,
                  AlignCenter(GetText(451, Nothing), X + 272, 5),
                  Y + 282, 0, GameWindow, False, 5, 0, 0, 1.0F)
        mValue = $"{mTime.Day}/{mTime.Month}/{mTime.Year}"
        DrawFonte(mValue, dfColor,
                  AlignCenter(mValue, X + 272, 5),
                  Y + 296, 0, GameWindow, False, 5, 0, 0, 1.0F)

        ' Slots are 68 pixels apart; with only three slots the Mod 14 never wraps.
        For i As Byte = startIndex To endIndex
            ' Days with no reward item (Num 0) are skipped entirely, including their day number.
            Width = X + (23) + 68 * ((i - (startIndex)) Mod 14)
            Height = CInt(Y + (249) + (34))
            If DailyCheck(i).Num > 0 Then
                DrawItemIcon(DailyCheck(i).Num,
                             New Vector2(Width, Height), dfColor, 0,
                             New Vector2(64, 64), 0, Flip.Normal, False)
                ' Days up to dailyCheckCount get the collected overlay.
                If i <= dailyCheckCount Then
                    RenderTexture(Tex_UI(174).graphic.texture,
                                  Width + 8, Height + 10, 4, 5, 48, 42, 24, 21, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
                ' The quantity is printed only when it is above 1.
                value = DailyCheck(i).Value
                If value > 1 Then
                    DrawFonte(value.ToString, dfColor, Width + 5, Height + 48, 0, GameWindow, False, 5, 0, 0, 1.0F)
                End If
                DrawFonte(i.ToString, dfColor, rightAlign(i.ToString, Width + 65, 1), Height - 3, 0, GameWindow, False, 1, 0, 0, 1.0F)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns a name and a description for an event number. Numbers 0 to 5 are weekday events and
    ''' 11 and 12 are world-boss panels; any other number returns two empty strings.
    ''' </summary>
    Public Function GetNewspaperEventDesc(eventNum As Integer) As Tuple(Of String, String)
        Dim Name, Desc As String
        Select Case eventNum
            Case NewspaperDay.Dig
                Name = IIf(GetClientLanguage() = MyLanguage.ES, "Día de Excavación", "Digging Day")
                Desc = GetText(566, Nothing)
            Case NewspaperDay.Festival
                Name = IIf(GetClientLanguage() = MyLanguage.ES, "Festival", "Festival Day")
                Desc = GetText(565, Nothing)
            ' Cases 3 and 5 share one name text and differ only in the name passed into the
            ' description text.
            Case 3 ' warp magic
                Name = GetText(645, Nothing)
                Desc = GetText(12, {"Lucas"})
            Case 4 ' bronze skull
                Name = "Bronze Skulls Day"
                Desc = GetText(6, Nothing)
            Case 5 ' warp magic
                Name = GetText(645, Nothing)
                Desc = GetText(12, {"Oggradf"})

            ' The description is built from the currently selected rank entry's name, its position
            ' selPlayer and the rank type's enum name.
            Case 11
                Name = GetText(567, Nothing)
                With PlayerRank.Rank(Newspaper.selRank).Players(Newspaper.selPlayer)
                    Desc = GetText(568, {.Name, Newspaper.selPlayer, GetEnumName(Newspaper.selRank, GetType(MyRankType))})
                End With

            Case 12
                Name = GetText(569, Nothing)
                Desc = GetText(570, Nothing)
            ' An empty description here makes DrawNewspaperEventDesc skip the offset computation
            ' when this is used as the previous event.
            Case Else
                Name = "" : Desc = ""
        End Select
        Return New Tuple(Of String, String)(Name, Desc)
    End Function
    Public Sub DrawNewspaperEventDesc(eventType As Integer, Count As Byte,
                                      Optional bEventType As Integer = -1)
        ' Tooltips appear only while the newspaper is the GUI under the mouse.
        If ClickOnGUI <> UIEnum.NEWSPAPER Then Exit Sub

        ' The lookup runs twice, once for each tuple item; both calls return the same pair.
        Dim Name As String = GetNewspaperEventDesc(eventType).Item1
        Dim Desc As String = GetNewspaperEventDesc(eventType).Item2
        Dim DescBoss As String
        If bEventType > -1 Then DescBoss = GetNewspaperEventDesc(bEventType).Item2
        Dim texNum As Integer = 146
        Dim texSize As Integer = CInt(Tex_UI(texNum).graphic.texture.Size.X)
        ' The tooltip header band is taken from a row of texture 146 derived from its height:
        ' source y is twice (height - 291).
        Dim texY As Integer = CInt(Tex_UI(texNum).graphic.texture.Size.Y - 291)
        Dim nameLines As Integer
        Dim Width As Integer = GlobalX + 15
        Dim Height As Integer = GlobalY + 15
        ' nameLines is read as WrapText leaves it after wrapping the previous event's text at
        ' width 160, then increased by one.
        If Not String.IsNullOrEmpty(DescBoss) Then
            WrapText(DescBoss, 3, 160, nameLines)
            If nameLines >= 0 Then nameLines += 1
        End If

        ' The first tooltip sits 15 pixels right and below the cursor. Later ones drop 31 plus 12
        ' per line, so a previous text that counts as two lines pushes the next tooltip down 55
        ' pixels.
        Height += CInt(IIf((Count > 0), (31 + (nameLines * 12)), 0))

        RenderTexture(Tex_UI(texNum).graphic.texture, Width, Height, 0, texY * 2, texSize, 23, texSize, 23, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        DrawFonte(Name, getColor.Original, Width + 7, Height + 3, 0, GameWindow, False, 3, 0, 0, 1.0F)
        Call DrawDesc(Desc, New Vector2(Width, Height + 22), 100)

    End Sub

    ''' <summary>
    ''' Handle 1 or 3 is a mouse press and Handle 2 a release; only a left-button release triggers
    ''' actions.
    ''' </summary>
    Sub Input_Newspaper(myButton As Byte, Handle As Byte)
        Dim onButton As Boolean
        Dim i As Integer

        Select Case Handle

            ' Presses are passed to the window's generic handler for up to 50 buttons; neither
            ' button adds anything here.
            Case 1, 3
                If Not HandleMouseDownByWindow(UIEnum.NEWSPAPER, 50, 0) Then
                    Select Case myButton

                        Case 1 ' Left click

                        Case 2 ' Right click

                    End Select

                End If

            Case 2
                Select Case myButton
                    Case 1 ' Left click
                        ' Each button index is given to HandleMouseUpByWindow, and its return
                        ' value is matched against the window's button ids; the loop stops once
                        ' onButton is set.
                        For b As Integer = 1 To 50

                            i = HandleMouseUpByWindow(UIEnum.NEWSPAPER, b, onButton)

                            Select Case i
                                Case GUIWindow(UIEnum.NEWSPAPER).button(1)
                                    GUIAction(UIEnum.NEWSPAPER, True, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(2)
                                    ' An "open:" prefix is removed before matching, so
                                    ' "open:cashshop" opens the cash shop (only if it is not
                                    ' already visible).
                                    Select Case Newspaper.Url.Replace("open:", "")
                                        Case "cashshop"
                                            If Not GUIWindow(UIEnum.CASHSHOP).Visible Then
                                                SendCashShopUI(True)
                                                ResetPlayerWear()
                                            End If

                                        ' Any other value is handed to the URL window as-is,
                                        ' prefix included.
                                        Case Else
                                            PromotionURL = Newspaper.Url
                                            GUIAction(UIEnum.URL, False, False)
                                    End Select

                                Case GUIWindow(UIEnum.NEWSPAPER).button(3)
                                    Call CloseUI(UIEnum.NEWSPAPER)
                                    Call GUIAction(UIEnum.RANK, False, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(4)
                                    If Not String.IsNullOrEmpty(Newspaper.EventUrl) Then
                                        PromotionURL = Newspaper.EventUrl
                                        GUIAction(UIEnum.URL, False, False)
                                    End If
                                Case GUIWindow(UIEnum.NEWSPAPER).button(5)
                                    Call CloseUI(UIEnum.NEWSPAPER)
                                    Call GUIAction(UIEnum.DAILYCHECK, False, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(6)
                                    TryDailyCheck()
                                Case GUIWindow(UIEnum.NEWSPAPER).button(7)
                                    PromotionURL = "https://discordapp.com/invite/examplegame"
                                    GUIAction(UIEnum.URL, False, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(8)
                                    PromotionURL = "https://www.facebook.com/examplegame/"
                                    GUIAction(UIEnum.URL, False, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(9)
                                    PromotionURL = "https://twitter.com/examplegame"
                                    GUIAction(UIEnum.URL, False, False)
                                Case GUIWindow(UIEnum.NEWSPAPER).button(10)
                                    PromotionURL = "https://www.youtube.com/channel/examplegame"
                                    GUIAction(UIEnum.URL, False, False)
                                ' When the ids are consecutive, button(12) to button(15) give
                                ' selPoll 1 to 4, matching the poll rows drawn. This range is
                                ' tested before button(11) because Select Case takes the first
                                ' match.
                                Case GUIWindow(UIEnum.NEWSPAPER).button(12) To GUIWindow(UIEnum.NEWSPAPER).button(15)
                                    Newspaper.selPoll = i - GUIWindow(UIEnum.NEWSPAPER).button(11)
                                ' The vote is sent only after an option has been chosen.
                                Case GUIWindow(UIEnum.NEWSPAPER).button(11)
                                    If Newspaper.selPoll > 0 Then
                                        Send_Button(UIEnum.NEWSPAPER, 2, Newspaper.selPoll, Nothing, 0)
                                    End If
                            End Select

                            ' Stops after the first button reported under the cursor, so one click
                            ' never triggers two actions.
                            If onButton = True Then Exit For
                        Next

                    Case 2 ' Right click

                End Select

        End Select

    End Sub
End Module

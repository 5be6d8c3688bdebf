''' <summary>
''' Draws the paged emoji picker, draws a player's current emoji or pin above the character, and
''' turns picker clicks into emoji commands. Each page holds 100 emojis in a 10-column grid;
''' EmojiPage sets the first index, (EmojiPage - 1) * 100 + 1, and the last is capped at MAX_EMOJIS.
''' GetEmoticonPosition and GetEmojiButtons each give two forms of a position: unscaled for drawing,
''' and multiplied by ScreenZoom for the hit tests in Input_Emojis. Emoji art comes from one sheet
''' of 32-pixel cells, 15 per row, and ShowEmoji stores the chosen emoji and an expiry time on the
''' player.
''' </summary>
Module modUI_Emojis

    ''' <summary>
    ''' Picker grid: 10 emojis per row, 26 pixels apart; Input_Emojis uses a 24-pixel hit box, so
    ''' neighbouring cells do not overlap.
    ''' </summary>
    Public Const EmoticonColumns As Byte = 10
    Public Const EmoticonOffset As Byte = 26
    Public Const MAX_EMOJISPERPAGE As Byte = 100

    ''' <summary>
    ''' Picker panel size, used to place the page buttons near its bottom corners.
    ''' </summary>
    Public Const Width As Integer = 271
    Public Const Height As Integer = 298

    ''' <summary>
    ''' Input_Emojis does nothing while this is False; choosing an emoji sets it back to False.
    ''' </summary>
    Public ShowEmojis As Boolean
    ''' <summary>
    ''' 1-based page number; page n shows emojis (n - 1) * 100 + 1 to n * 100.
    ''' </summary>
    Public EmojiPage As Byte = 1

    Public Sub DrawUI_Emoticons()
        If Not InGame Then Exit Sub

        SetGameView(True, GetScreenView(UIEnum.Emojis))

        Dim pos As New Vector2(getScreenPositionX(79), getScreenPositionY(79))
        Dim size As New Vector2(GUIWindow(79).Width, GUIWindow(79).Height)
        If GUIWindow(79).Zoom Then
            pos.X = pos.X / ScreenZoom
            pos.Y = pos.Y / ScreenZoom
        End If

        ' A translucent backdrop covers the whole panel, then a strip along the bottom sits behind
        ' the page buttons and number.
        RenderTexture(Tex_White, pos.X, pos.Y, 0, 0, size.X, size.Y, size.X, size.Y, ColorRGBA(255, 255, 255, 145), GameWindow)
        RenderTexture(Tex_White, pos.X + 24, pos.Y + Height - 28, 0, 0, size.X - 38, 19, size.X - 38, 19, ColorRGBA(255, 255, 255, 145), GameWindow)

        RenderTexture(Tex_Buttons(73), GetEmojiButtons(False, False).X, GetEmojiButtons(False, False).Y, 0, 0, 17, 19, 17, 19, ColorRGBA(255, 255, 255, 210), GameWindow)
        RenderTexture(Tex_Buttons(74), GetEmojiButtons(False, True).X, GetEmojiButtons(False, True).Y, 0, 0, 17, 19, 17, 19, ColorRGBA(255, 255, 255, 210), GameWindow)

        DrawFonte(EmojiPage.ToString, ColorRGBA(105, 12, 77, 255), pos.X + (size.X / 2), pos.Y + 271, , GameWindow, , 3)

        Dim i As Integer
        If EmojiPage > 1 Then i = ((EmojiPage - 1) * 100) + 1 Else i = 1

        ' CInt keeps the product out of Byte arithmetic, where page 3 would give 300 and overflow.
        For ii As Integer = i To Math.Min(CInt(EmojiPage) * MAX_EMOJISPERPAGE, MAX_EMOJIS)
            DrawEmojiIcon(ii, GetEmoticonPosition(ii, False).X, GetEmoticonPosition(ii, False).Y)
        Next

        SetGameView(False, GetScreenView(UIEnum.Emojis))
    End Sub
    Public Sub DrawEmojiIcon(emojiNum As Integer, X As Integer, Y As Integer, Optional ByVal zoomIcon As Byte = 1, Optional ByVal showPremium As Boolean = True)
        With Emoticons(emojiNum)
            ' Animated emojis add the current emoticonAnim frame to their base image to pick the
            ' sheet cell.
            Dim emoImg As Integer = IIf(.Animated, .Image + emoticonAnim, .Image)
            ' Cells are 1-based, 15 per row: image 17 gives row 1, column 1, so the source
            ' rectangle starts at (32, 32).
            Dim tempY As Integer = (emoImg - 1) \ 15
            Dim tempX As Integer = (emoImg - 1) Mod 15

            Dim m_Col As SFML.Graphics.Color
            ' Default or unlocked emojis, and every emoji when showPremium is False, use the
            ' normal colour; the others are drawn at alpha 100.
            If .IsDefault Or .Unlocked Or Not showPremium Then
                m_Col = dfColor
            Else
                m_Col = ColorRGBA(255, 255, 255, 100)
            End If

            RenderTexture(Tex_Misc(MiscCache.Emoji), X, Y, 32 * tempX, 32 * tempY, 32 * zoomIcon, 32 * zoomIcon, 32, 32, m_Col, GameWindow)

            If .Unlocked And showPremium Then
                DrawFonte("P", getColor.SkyBlue, X + 6, Y + 10, , GameWindow, , TextAlignment.Center)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws the emoji stored on a playing player above pos; a number outside 1 to MAX_EMOJIS draws
    ''' nothing.
    ''' </summary>
    Public Sub DrawEmoticon(index As UShort, pos As Vector2)
        If Not IsPlaying(index) Then Exit Sub

        With Player(index).Emoticon
            If Not .Num > 0 Or Not .Num <= MAX_EMOJIS Then Exit Sub

            Dim emoImg As Integer = Emoticons(.Num).Image
            If Emoticons(.Num).Animated Then emoImg += emoticonAnim

            Dim tempY As Integer = (emoImg - 1) \ 15
            Dim tempX As Integer = (emoImg - 1) Mod 15

            ' A pin draws the sheet's first cell doubled with the item icon of Pins(.Num - 1) on
            ' it, so Pins is indexed from 0 while emoji numbers start at 1.
            If .isPin Then
                RenderTexture(Tex_Misc(MiscCache.Emoji), pos.X - 32 \ 2, pos.Y - 82, 0, 0, 64, 64, 32, 32, dfColor, GameWindow)
                DrawItemIcon(Pins(.Num - 1).Item, New Vector2(pos.X - 1, pos.Y - 67))
            ElseIf Options.UI.BigEmoticon Then
                RenderTexture(Tex_Misc(MiscCache.Emoji), pos.X - 32 \ 2, pos.Y - 82, 32 * tempX, 32 * tempY, 32 * 2, 32 * 2, 32, 32, dfColor, GameWindow)
            Else
                RenderTexture(Tex_Misc(MiscCache.Emoji), pos.X, pos.Y - (32 \ 1 + 20), 32 * tempX, 32 * tempY, 32, 32, 32, 32, dfColor, GameWindow)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Gives the previous (direction False) or next (direction True) page button: 7 or Width - 24 =
    ''' 247 pixels from the panel's left edge and Height - 28 = 270 pixels down. isLogic True scales
    ''' this by ScreenZoom for hit tests; False gives the drawing position, divided by ScreenZoom
    ''' when the window is zoomed.
    ''' </summary>
    Public Function GetEmojiButtons(ByVal isLogic As Boolean, direction As Boolean) As Vector2
        If isLogic Then
            GetEmojiButtons = GetUIPos(UIEnum.Emojis, True)
            If Not direction Then
                GetEmojiButtons.X += (7 * ScreenZoom)
            Else
                GetEmojiButtons.X += (Width * ScreenZoom) - (24 * ScreenZoom)
            End If
            GetEmojiButtons.Y += ((Height - 28) * ScreenZoom)
        Else
            GetEmojiButtons = GetScreenPosition(UIEnum.Emojis)

            If GUIWindow(UIEnum.Emojis).Zoom Then
                GetEmojiButtons.X = GetEmojiButtons.X / ScreenZoom
                GetEmojiButtons.Y = GetEmojiButtons.Y / ScreenZoom
            End If

            If Not direction Then
                GetEmojiButtons.X += 7
            Else
                GetEmojiButtons.X += Width - 24
            End If
            GetEmojiButtons.Y += Height - 28
        End If

        Return New Vector2(GetEmojiButtons.X, GetEmojiButtons.Y)
    End Function
    ''' <summary>
    ''' Returns a zero vector when the local player has no position. Num becomes its place on the
    ''' current page: Num 215 on page 3 is slot 15, row 1, column 4, which is (107, 29) unscaled
    ''' from the panel corner.
    ''' </summary>
    Public Function GetEmoticonPosition(ByVal Num As Integer, ByVal isLogic As Boolean) As Vector2
        If IsNothing(GetPlayer(MyIndex).Pos) Then Exit Function

        Dim uiPosX As Integer
        Dim uiPosY As Integer
        Dim PosX As Integer
        Dim PosY As Integer

        Dim i As Integer
        If EmojiPage > 1 Then i = ((EmojiPage - 1) * 100) + 1 Else i = 1

        If isLogic Then
            uiPosX = GetUIPos(UIEnum.Emojis, True).X
            uiPosY = GetUIPos(UIEnum.Emojis, True).Y

            PosY = uiPosY + ((3 * ScreenZoom) + ((EmoticonOffset * ScreenZoom) * (((Num - (i - 1)) - 1) \ EmoticonColumns)))
            PosX = uiPosX + ((3 * ScreenZoom) + ((EmoticonOffset * ScreenZoom) * (((Num - (i - 1)) - 1) Mod EmoticonColumns)))
        Else
            uiPosX = getScreenPositionX(79)
            uiPosY = getScreenPositionY(79)

            If GUIWindow(79).Zoom Then
                uiPosX = uiPosX / ScreenZoom
                uiPosY = uiPosY / ScreenZoom
            End If

            PosY = (uiPosY + (3 + (EmoticonOffset * (((Num - (i - 1)) - 1) \ EmoticonColumns))))
            PosX = (uiPosX + (3 + (EmoticonOffset * (((Num - (i - 1)) - 1) Mod EmoticonColumns))))
        End If

        Return New Vector2(PosX, PosY)
    End Function
    Public Sub ShowEmoji(Index As Integer, Num As Integer, Optional isPin As Boolean = False)
        With Player(Index).Emoticon
            .Num = Num
            ' The emoji's Timer is set 10000 GetTickCount units ahead.
            .Timer = modGameLogic.GetTickCount + 10000
            .isPin = isPin
        End With
    End Sub

    Public Class Properties
        Private m_width As Integer
        Private m_height As Integer

        Public Sub New(_width As Integer, _height As Integer)
            width = _width
            height = _height
        End Sub

        Public Property width As Integer
            Get
                Return m_width
            End Get
            Set(value As Integer)
                m_width = value
            End Set
        End Property
        Public Property height As Integer
            Get
                Return m_height
            End Get
            Set(value As Integer)
                m_height = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Returns True only when an emoji cell is clicked, even if the emoji is not owned and nothing
    ''' is sent; page-button clicks and errors return False.
    ''' </summary>
    Public Function Input_Emojis() As Boolean
        Try

            If Not ShowEmojis Then Exit Function

            Dim i As Integer
            If EmojiPage > 1 Then i = ((EmojiPage - 1) * 100) + 1 Else i = 1

            For ii As Integer = i To Math.Min(CInt(EmojiPage) * MAX_EMOJISPERPAGE, MAX_EMOJIS)
                ' The scan stops at the first emoji with no command, so emojis after such a gap on
                ' a page are never hit-tested.
                If String.IsNullOrEmpty(Emoticons(ii).Command) Then Exit For

                If IsTriggerBox(New Vector2(GlobalX, GlobalY), GetEmoticonPosition(ii, True), New Vector2(24 * ScreenZoom, 24 * ScreenZoom)) Then
                    If Not Emoticons(ii).IsDefault Then
                        ' A non-default emoji must appear in PlayerEmoji, read from index 0 until
                        ' a 0 entry; the matching index is sent along with the command.
                        For iii As Integer = 0 To 75
                            If PlayerEmoji(iii) = 0 Then Exit For
                            If PlayerEmoji(iii) = ii Then
                                ShowEmoji(MyIndex, ii)
                                Send_PlayerCommand(Emoticons(ii).Command, iii)
                                ShowEmojis = False
                                Exit For
                            End If
                        Next
                    Else
                        ShowEmoji(MyIndex, ii)
                        Send_PlayerCommand(Emoticons(ii).Command)
                        ShowEmojis = False
                    End If
                    Return True
                End If
            Next

            ' Page buttons are tested against curCursor rather than GlobalX and GlobalY.
            If IsTriggerBox(New Vector2(curCursor.X, curCursor.Y), GetEmojiButtons(True, False), New Vector2(17 * ScreenZoom, 19 * ScreenZoom)) Then
                If EmojiPage > 1 Then EmojiPage = EmojiPage - 1
            ElseIf IsTriggerBox(New Vector2(curCursor.X, curCursor.Y), GetEmojiButtons(True, True), New Vector2(17 * ScreenZoom, 19 * ScreenZoom)) Then
                ' The next page opens only if its first emoji index is within MAX_EMOJIS and has
                ' an image.
                If (CInt(EmojiPage) * MAX_EMOJISPERPAGE) + 1 <= MAX_EMOJIS Then
                    If Emoticons((CInt(EmojiPage) * MAX_EMOJISPERPAGE) + 1).Image > 0 Then
                        EmojiPage = EmojiPage + 1
                    End If
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Function

End Module

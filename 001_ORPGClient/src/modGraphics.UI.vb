' Draws the client's interface windows, decides which other players are shown, and provides
' helpers for colours, class icons and paperdoll alignment. DrawUI turns a window's stored
' position and size into screen coordinates and hands them to the module that draws that window.
' CanDrawPlayer and IsPlayerHidden use the shared player table, MyIndex, the current map and the
' party to judge visibility from the local player's point of view. SetPaperdollOffset scans a
' sprite sheet's alpha once per race and stores per-frame offsets in the shared PaperdollSprite
' array. Callers read their results from that array, because the function itself returns Nothing
' on every path.
Imports System.Threading
Imports ORPGCore.InterfaceElements
Imports ORPGClient.modUserInterface
Imports System.Drawing.Imaging
Imports SFML.Graphics
Imports SFML.System

Partial Module modGraphics

    ''' <summary>
    ''' Offsets for one row of a sprite sheet, one Vector2 per 64-pixel frame column, filled by
    ''' SetPaperdollOffset from the first opaque pixels it finds.
    ''' </summary>
    Public Structure PaperdollOffsetRec
        Dim Offset() As Vector2
    End Structure

    ''' <summary>
    ''' Per-race paperdoll data; SetPaperdollOffset sizes Paperdoll to four rows, indexes 0 to 3,
    ''' one for each 64-pixel band of the sheet.
    ''' </summary>
    Public Structure PaperdollSpriteRec
        Dim Paperdoll() As PaperdollOffsetRec
    End Structure


    Public Structure TileToLoadRec
        Dim TextureNum As UShort
        Dim Layer As Byte
        Dim Waiting As Boolean
        Dim IsSuperior As Boolean
    End Structure

    Public Enum _ExceptionType As Integer
        none = 0
        memory = 1
    End Enum

    Public Sub DrawUI(uiIndex As UIEnum)
        Dim X As Integer
        Dim Y As Integer
        Dim width As Integer
        Dim height As Integer

        ' Width and height come straight from GUIWindow and are never scaled below; only the
        ' position is adjusted for zoom.
        X = getScreenPositionX(uiIndex, 0, False)
        Y = getScreenPositionY(uiIndex, 0, False)
        width = GUIWindow(uiIndex).Width
        height = GUIWindow(uiIndex).Height

        ' For zoomed windows, a resolution above zoomResolution leaves the position unchanged
        ' (ratio 1); otherwise the position is halved. Storing the Double quotient in an Integer
        ' rounds halves to even, so X = 101 becomes 50 and X = 103 becomes 52.
        If GUIWindow(uiIndex).Zoom Then
            If Options.Resolution > GUIWindow(uiIndex).zoomResolution Then
                Dim Ratio As Double = 1
                X = X / Ratio
                Y = Y / Ratio
            Else
                Dim Ratio As Double = 2
                X = X / Ratio
                Y = Y / Ratio
            End If
        End If


        ' Each window index goes to its own draw routine with the same position and size; an index
        ' with no matching Case draws nothing.
        Select Case uiIndex
            Case UIEnum.KEYSETTING
                modUI_KeySetting.DrawUI_KeySetting(X, Y, New Vector2(width, height))
            Case UIEnum.PROFESSION
                modUI_Profession.DrawUI_Profession(X, Y, New Vector2(width, height))
            Case UIEnum.MEGAPHONE
                modUI_Megaphone.DrawUI_Megaphone(X, Y, New Vector2(width, height))
            Case UIEnum.NEWSPAPER
                modUI_Newspaper.DrawUI_Newspaper(X, Y, New Vector2(width, height))
            Case UIEnum.JOYSTICK
                modUI_Joystick.DrawUI_Joystick(X, Y, New Vector2(width, height))
            Case UIEnum.MASTERSKILL
                modUI_MasterSkill.DrawUI_Masters(X, Y, New Vector2(width, height))
            Case UIEnum.DAILYCHECK
                modUI_DailyCheck.DrawUI_DailyCheck(X, Y, New Vector2(width, height))
            Case UIEnum.FORGE
                modUI_Forge.DrawUI_Forge(X, Y, New Vector2(width, height))
            Case UIEnum.CASHINVENTORY
                modUI_CashInventory.DrawUI_CashInventory(X, Y, New Vector2(width, height))
            Case UIEnum.KEYBOARD
                modUI_Keyboard.DrawUI_Keyboard(X, Y, New Vector2(width, height))
            Case UIEnum.CUSTOMDIALOGUE
                modUI_CustomDialogue.DrawUI_CustomDialogue(X, Y, New Vector2(width, height))
            Case UIEnum.HOLYRAINOWNER
                modUI_HolyRain.DrawUI_HolyRainOwner(X, Y, New Vector2(width, height))
            Case UIEnum.ARROWS
                modUI_Hunter.DrawUI_Arrows(X, Y, New Vector2(width, height))
            Case UIEnum.CRAFT
                modUI_Crafting.DrawUI_Crafting(X, Y, New Vector2(width, height))
            Case UIEnum.CHARACTER
                modUI_Character.DrawUI_Character(X, Y, New Vector2(width, height))
            Case UIEnum.INVENTORY : modUI_Inventory.DrawUI_Inventory(X, Y, New Vector2(width, height))
            Case UIEnum.SPELLS : modUI_Spell.DrawUI_Spells(X, Y, New Vector2(width, height))
            Case UIEnum.PARTY : modUI_Party.DrawUI_Party(X, Y, New Vector2(width, height))
            Case UIEnum.QUESTBOOK : modUI_Quest.DrawUI_QuestBook(X, Y, New Vector2(width, height))
            Case UIEnum.MASTER : modUI_MasterCards.DrawUI_MasterCards(X, Y, New Vector2(width, height))
            Case UIEnum.BESTIARY : modUI_Card.DrawUI_Bestiary(X, Y, New Vector2(width, height))
            Case UIEnum.COMBO : modUI_Combos.DrawUI_Combos(X, Y, New Vector2(width, height))
            Case UIEnum.ELEMENTS : modUI_Elements.DrawUI_Elements(X, Y, New Vector2(width, height))
            Case UIEnum.BUDDIES : modUI_Buddies.DrawUI_Buddies(X, Y, New Vector2(width, height))
            Case UIEnum.HELP : modUI_Help.DrawUI_Help(X, Y, New Vector2(width, height))
            Case UIEnum.OPTIONS : modUI_Options.DrawUI_Options(X, Y, New Vector2(width, height))
            Case UIEnum.WORLDMAP : modUI_WorldMap.DrawUI_Worldmap(X, Y, New Vector2(width, height))
            Case UIEnum.ACHIEVEMENTS : modUI_Achievements.DrawUI_Achievements(X, Y, New Vector2(width, height))
            Case UIEnum.CURRENCY : modUI_Currency.DrawUI_Currency(X, Y, New Vector2(width, height))
            Case UIEnum.MINIGAMES : modUI_MiniGames.DrawUI_Minigames(X, Y, New Vector2(width, height))
            Case UIEnum.URL : modUI_Url.DrawUI_Url(X, Y, New Vector2(width, height))
            Case UIEnum.SHOP : modUI_Shop.DrawUI_Shop(X, Y, New Vector2(width, height))
            Case UIEnum.RANK : modUI_Rank.DrawUI_Rank(X, Y, New Vector2(width, height))
            Case UIEnum.PLAYERINFO
                modUI_PlayerInfo.DrawUI_PlayerInfo(X, Y, New Vector2(width, height))
            Case UIEnum.EVENTS
                modUI_EventRanking.DrawUI_Events(X, Y, New Vector2(width, height))
            Case UIEnum.RIGHTPLAYER : modUI_Game.DrawRightPlayer(X, Y, New Vector2(width, height))
            Case UIEnum.DIALOG : modUI_Choices.DrawUI_Choices(X, Y, New Vector2(width, height))
            Case UIEnum.BACKGROUND : modUI_Background.DrawUI_Background(X, Y, New Vector2(width, height))
            Case UIEnum.TRADE : modUI_Trade.DrawUI_Trade(X, Y, New Vector2(width, height))
            Case UIEnum.CASHSHOP : modUI_CashShop.DrawUI_CashShop(X, Y, New Vector2(width, height))
            Case UIEnum.PINS : UI_Pins.Draw(X, Y, New Vector2(width, height))
            Case UIEnum.CONTENTGUIDE
                modUI_ContentGuide.DrawUI_ContentGuide(X, Y, New Vector2(width, height))
            Case UIEnum.PLAYERSTORE
                modUI_PlayerStore.DrawUI_PlayerStore(X, Y, New Vector2(width, height))
            Case UIEnum.DUNGEON
                modUI_Dungeon.DrawUI_Dungeon(X, Y, New Vector2(width, height))
            Case UIEnum.FRIENDSELECTIONPROMPT
                interfaceFriendSelectionPromptInstance.Draw(X, Y, New Vector2(width, height))
            Case UIEnum.STRENGTHGAME
                interfaceStrengthGameInstance.Draw(X, Y, New Vector2(width, height))
            Case UIEnum.SPINNERWHEEL
                interfaceSpinnerWheelInstance.Draw(X, Y, New Vector2(width, height))
        End Select
    End Sub

    ''' <summary>
    ''' Returns False when no player textures are loaded, or when the target has no name, has no
    ''' position, or is on a different map from the local player. Because these checks use Or, every
    ''' one of them is evaluated rather than short-circuited.
    ''' </summary>
    Public Function CanDrawPlayer(playerIndex As UShort)
        If GraphicFiles(MyTexture.Player).Max = 0 Then Return False
        If String.IsNullOrEmpty(Player(playerIndex).GetName) Or IsNothing(Player(playerIndex).Pos) Or Player(playerIndex).map <> Player(MyIndex).map Then Return False

        ' The local player skips the hiding rules in this block and is drawn whenever the checks
        ' above pass.
        If Not MyIndex = playerIndex Then
            ' An invisible player is still drawn when the viewer's IsDeveloper is true.
            If Player(playerIndex).Temp.Invisible And Not Player(MyIndex).IsDeveloper() Then Return False
            ' In the mentor house, a mentor target is drawn only while not mounted (Mount = 0).
            ' The exception is a viewer who is a developer but not a mentor: the inner condition
            ' then fails, and the function falls through to True.
            If Map.Region = WayPointType.MentorHouse Then
                If Player(playerIndex).IsMentor() And (Not Player(MyIndex).IsDeveloper() OrElse Player(MyIndex).IsMentor()) Then
                    Return Player(playerIndex).Temp.Mount = 0
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the map's moral allows blocking, the target's hide timer is above
    ''' zero, the target is not the local player, the local player's access is 0, and the target is
    ''' not in the local player's party.
    ''' </summary>
    Public Function IsPlayerHidden(playerIndex As UShort) As Boolean
        If Moral(Map.Moral).Bool(_MapMoralBool.canPlayerBlock) And Player(playerIndex).timer.hide > 0 Then
            If Not playerIndex = MyIndex And GetPlayerAccess(MyIndex) = 0 Then
                ' A Leader above 0 means the local player is in a party. The loop returns True
                ' only on reaching the last member without a match. With MemberCount 3 and the
                ' target at slot 2, Exit For falls through to False, and a MemberCount of 0 also
                ' gives False.
                If Party.Leader > 0 Then
                    For i = 1 To Party.MemberCount
                        If Party.Member(i).index = playerIndex Then Exit For
                        If i = Party.MemberCount Then Return True
                    Next
                Else
                    Return True
                End If
            End If
        End If
        Return False
    End Function

#Region "WindowGraph"

    ''' <summary>
    ''' An alpha outside 0 to 255 becomes 0, fully transparent, rather than being clamped. R, G and
    ''' B pass through CByte with no range check, so a value such as 300 throws an
    ''' OverflowException.
    ''' </summary>
    Public Function ColorRGBA(ByVal R As Long, ByVal G As Long, ByVal B As Long, Optional ByVal A As Long = 255) As Color
        If A < 0 Or A > 255 Then A = 0
        ColorRGBA = New Color(CByte(R), CByte(G), CByte(B), CByte(A))
    End Function

    ''' <summary>
    ''' Reorders SFML's red, green, blue, alpha fields into the alpha-first argument order of
    ''' System.Drawing.Color.FromArgb.
    ''' </summary>
    Public Function SFMLToBitmap(SFMLColor As Color) As System.Drawing.Color
        If SFMLColor.A < 0 Or SFMLColor.A > 255 Then SFMLColor.A = 0
        Return System.Drawing.Color.FromArgb(SFMLColor.A, SFMLColor.R, SFMLColor.G, SFMLColor.B)
    End Function

    Public Sub DrawClassIcon(classIcon As Byte, pos As Vector2)
        ' The Tex_Misc index is the class icon plus 2, so icon 0 uses texture 2 and icon 1 uses
        ' texture 3; the icon is drawn onto GameWindow without flipping.
        RenderTexture(Tex_Misc(classIcon + 2), pos.X, pos.Y, 0, 0, 15, 15, 15, 15, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    Public Function SetPaperdollOffset(Tex As Texture, Race As PlayerRace) As System.Drawing.Bitmap
        ' The texture is copied into a CPU-side Image so that its pixels can be read with
        ' GetPixel; the copy is disposed after the Try block.
        Dim CurrentImage As Image = Tex.CopyToImage
        Dim curX As Short
        Dim curY As Short

        Try
            If IsNothing(CurrentImage) Then Return Nothing

            ' ReDim Preserve grows the shared array so that Race is a valid index while keeping
            ' entries for other races; a Race smaller than the current upper bound would shrink
            ' the array and drop the higher entries.
            ReDim Preserve PaperdollSprite(Race)

            ReDim Preserve PaperdollSprite(Race).Paperdoll(3)

            For i = 0 To 3
                With PaperdollSprite(Race).Paperdoll(i)
                    ' Allocates one slot per 64 pixels plus one, so a 256-pixel-wide sheet gives
                    ' Offset(0 to 4) while the frame loop below fills only 0 to 3. Slots that are
                    ' never written keep the default Vector2 of (0, 0).
                    ReDim .Offset(CInt(CurrentImage.Size.X / 64))

                    For x = 0 To (CInt(CurrentImage.Size.X) - 1) \ 64

                        ' Rows 0 and 3 get only a vertical offset; rows 1 and 2 get both a
                        ' horizontal and a vertical offset.
                        Select Case i
                            Case 0, 3
                                ' Scans the frame's centre column downward through pixel rows 14
                                ' to 63 of its band. The first opaque pixel at loop value y gives
                                ' Y = y - 17, so a hit at y = 20 yields (0, 3). A column with no
                                ' opaque pixel leaves the slot unchanged.
                                For y As Integer = 15 To 64
                                    If Not CurrentImage.GetPixel(((x * 64) + 32), y + (i * 64) - 1).A = 0 Then
                                        curX = 0
                                        curY = y - 17
                                        .Offset(x) = New Vector2(curX, curY)
                                        Exit For
                                    End If
                                Next
                            Case 1, 2
                                ' curX and curY are reset per frame, so when only one of the
                                ' two scans finds a pixel, the other coordinate is 0.
                                Dim hasOffset As Boolean = False
                                curX = 0
                                curY = 0

                                ' Scans pixel row 24 of the band from column 16 to 32 of the
                                ' frame, so X ranges from -8 to 8; for example, a first opaque
                                ' pixel at column 20 gives X = -4.
                                For _x As Integer = 16 To 32
                                    If Not CurrentImage.GetPixel(_x + (x * 64), 24 + (i * 64)).A = 0 Then
                                        curX = _x - 24
                                        hasOffset = True
                                        Exit For
                                    End If
                                Next

                                ' Unlike rows 0 and 3, this scan has no -1 and reads pixel rows 15
                                ' to 32 of the band, so Y ranges from -2 to 15. A hit at row 19
                                ' gives Y = 2, and combined with X = -4 above, the slot becomes
                                ' (-4, 2).
                                For _y As Integer = 15 To 32
                                    If Not CurrentImage.GetPixel(((x * 64) + 32), _y + (i * 64)).A = 0 Then
                                        curY = _y - 17
                                        hasOffset = True
                                        Exit For
                                    End If
                                Next

                                ' When neither scan finds an opaque pixel, the slot keeps whatever
                                ' value it already held.
                                If hasOffset Then
                                    .Offset(x) = New Vector2(curX, curY)
                                End If

                        End Select
                    Next
                End With
            Next


            ' For Fox sheets, the scanned values for rows 1 and 2 are overridden below.
            Select Case Race
                Case PlayerRace.Fox


                    With PaperdollSprite(Race)
                        ' This loop runs to width / 64 inclusive, so for a 256-pixel sheet it
                        ' covers x = 0 to 4, including the extra slot.
                        For x = 0 To CurrentImage.Size.X / 64
                            For i = 1 To 2
                                ' Up and down has no offset
                                If x <= 3 Then
                                    ' Frames 0 to 3 get (0, 2) on even columns and (0, 3) on odd
                                    ' ones, discarding both scanned values.
                                    .Paperdoll(i).Offset(x) = New Vector2(0, IIf(x Mod 2 > 0, 3, 2))
                                Else
                                    If Not IsNothing(.Paperdoll(i).Offset(x)) Then
                                        ' Later frames keep their scanned X, and only Y is forced
                                        ' to 3.
                                        .Paperdoll(i).Offset(x).Y = 3
                                    End If
                                End If
                            Next

                        Next
                    End With

            End Select

        Catch ex As Exception
            ' Any error is shown in a message box and the remaining rows are skipped, which can
            ' leave PaperdollSprite partly filled for this race.
            MsgBox(ex.ToString)
        End Try
        CurrentImage.Dispose()

        Return Nothing
    End Function

#End Region
End Module

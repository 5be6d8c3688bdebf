' Draws the minigame selection window and turns clicks in it into server requests. The window
' shows a grid of up to eight content banners taken from `MinigameList` for the type in
' `selectedMinigameType`. Three of the window's buttons change that type, and the draw routine
' then shows the other list. Each slot refers to a `ContentGuide` entry by category and
' subcategory, which supplies the banner image, the translated name and the level range.
' `getMinigame` is separate from the grid: it fills in a name, level label and sprite through its
' ByRef arguments, using a fixed table.
Imports SFML.System
Imports SFML.Graphics
Imports ORPGCore
Imports ORPGCore.Enumerations

Module modUI_MiniGames

#Region "MiniGames"
    ''' <summary>
    ''' Upper bound for the minigame number used by this module.
    ''' </summary>
    Public Const MAX_MINIGAME As Byte = 4
    ''' <summary>
    ''' Highest index of `MinigameList`, so the array holds three lists (0 to 2), one for each
    ''' `_MinigameType` value.
    ''' </summary>
    Public Const MAX_MINIGAME_TYPE As Byte = 2
    Public Enum _MinigameType
        coop = 0
        dungeon
        versus
    End Enum

    ''' <summary>
    ''' Holds the banner slots for one minigame type. `DrawUI_Minigames` resizes `slot` to 0..8 and
    ''' reads slots 0..7.
    ''' </summary>
    Public Structure MinigameListRec
        Dim slot() As MinigameSlotRec
    End Structure

    ''' <summary>
    ''' Refers to a `ContentGuide(category).Category(subcategory)` entry. A slot with both values at
    ''' 0 counts as empty and is not drawn.
    ''' </summary>
    Public Structure MinigameSlotRec
        Dim category As Byte
        Dim subcategory As Byte
    End Structure

    Public MinigameList(MAX_MINIGAME_TYPE) As MinigameListRec
    ''' <summary>
    ''' Index into `MinigameList`. It is changed only by buttons 8 to 10 in `Input_MiniGames`, which
    ''' give values 0 to 2.
    ''' </summary>
    Public selectedMinigameType As Byte

    Public Sub DrawUI_Minigames(x As Integer, y As Integer, Size As Vector2)
        Dim xy As New Vector2(x, y)
        Dim Align As Integer = 1
        Dim Color As Color

        'Draw window
        Color = ColorRGBA(90, 20, 77, 255)
        RenderTexture(Tex_UI(GUIWindow(UIEnum.MINIGAMES).pic).graphic.texture,
                xy.x,
                      xy.y,
                      0,
                      0,
                      Size.x,
                      Size.y,
                      Size.x,
                      Size.y,
                      dfColor,
                      GameWindow,
                      EAlignment.TopLeft, False, False)
        DrawUITitle(UIEnum.MINIGAMES, xy, Lang.Custom)

        ' Resizes the selected type's slot array to indices 0..8 and keeps its contents, so that
        ' slot indexes 0..7 are valid below even before the list has been filled.
        For i As Integer = 0 To MAX_MINIGAME_TYPE
            ReDim Preserve MinigameList(selectedMinigameType).slot(0 To 8)
        Next

        For i As Integer = 1 To 8
            Dim Text As String = ""
            Dim Req As String = ""
            Dim Image As UShort = 0
            ' With Align = 1 this simplifies to row = (i-1)\3 and column = (i-1) Mod 3. `PosX` is
            ' the vertical position and `PosY` the horizontal one. For i=5: row 1, column 1, so
            ' `PosX` = y+196 and `PosY` = x+146.
            Dim PosX As Integer = xy.y + 73 + 123 * ((i - (Align - 1) - 1) \ 3)
            Dim PosY As Integer = xy.x + 12 + 134 * ((i - (Align - 1) - 1) Mod 3)

            With MinigameList(selectedMinigameType).slot(i - 1)
                ' Both indices at 0 means an unused slot, so nothing is drawn for it.
                If .category = 0 And .subcategory = 0 Then
                Else
                    Text = GetTranslatedText(ContentGuide(.category).Category(.subcategory).Name)

                    If ContentGuide(.category).Category(.subcategory).level > 0 Then
                        ' Builds the requirement as the minimum level, adding "-max" when a
                        ' maximum is set. For example, level 30 with maxlevel 45 yields the text
                        ' for 30 followed by "-45".
                        Req = GetText(503, ContentGuide(.category).Category(.subcategory).level)

                        If ContentGuide(.category).Category(.subcategory).maxlevel > 0 Then
                            Req &= String.Format("-{0}", ContentGuide(.category).Category(.subcategory).maxlevel)
                        End If
                    Else
                        Req = "No Req."
                    End If
                    Image = ContentGuide(.category).Category(.subcategory).image

                    ' Only entries with an image get a banner and requirement text. An entry with
                    ' image 0 leaves its cell blank.
                    If Image > 0 Then
                        draw_ContentBanner(Image, Text, New Vector2(PosY, PosX))

                        ' Moves to the caption position under the banner: 98 px right of the
                        ' banner origin and 98 px below it. Then centres the requirement text
                        ' there.
                        PosY = xy.x + 110 + 134 * ((i - 1) Mod 3)
                        PosX = xy.y + 171 + 123 * ((i - 1) \ 3)
                        DrawFonte(Req, dfColor, AlignCenter(Req, PosY), PosX, 0, GameWindow)
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Sets `name`, `level` and `sprite` through ByRef for a given type and number, and always
    ''' returns an empty string. Combinations that are not listed leave the arguments as they were
    ''' passed.
    ''' </summary>
    Public Function getMinigame(type As Byte, minigame As Byte, ByRef name As String, ByRef level As String, ByRef sprite As UShort)

        Select Case type
            Case _MinigameType.coop
                Select Case minigame
                    Case 1
                        name = GetTranslatedText(ContentGuide(1).Category(3).Name)
                        level = String.Format("Lv.{0}+", ContentGuide(1).Category(3).level)
                        sprite = 1
                    Case 2
                        name = GetText(238)
                        level = "Lv.25+"
                        sprite = 2
                    Case 3
                        name = GetText(645)
                        level = "Lv.30+"
                        sprite = 3

                    Case 4
                        name = GetText(645)
                        level = "Lv.60+"
                        sprite = 32
                End Select
            Case _MinigameType.dungeon
                Select Case minigame
                    Case 1
                        name = GetQuestName(201)
                        level = "Lv.36-56"
                        sprite = 31
                    Case 2
                        name = "Nef Khara"
                        level = "Lv.56-66"
                        sprite = 30
                End Select
            Case _MinigameType.versus
                Select Case minigame
                    Case 1
                        name = GetText(593)
                        level = "-"
                        sprite = 5
                    Case 2
                        name = GetText(239)
                        level = "-"
                        sprite = 4

                    Case 3, 4
                        name = ""
                        level = ""
                        sprite = 0
                End Select
        End Select

        ' `story` and `tutorial` are never assigned, so both stay 0. The fallback therefore reads
        ' the name of `ContentGuide(0).Category(0)`.
        Dim story As Byte, tutorial As Byte
        ' This applies only when no case matched and the caller passed `level` as Nothing.
        If level Is Nothing Then level = GetTranslatedText(ContentGuide(story).Category(tutorial).Name)

        Return ""
    End Function

    Public Sub Input_MiniGames(myButton As Byte, Handle As Byte)
        Dim lastbutton As UShort
        Dim Dragbox As Boolean = False

        ' Handle 1 is a mouse move and Handle 2 a mouse press. Only a left press (`myButton` 1)
        ' does anything.
        Select Case Handle
            Case 1 'Mouse Move

            Case 2 ' Mouse Down
                If myButton = 1 Then
                    ' A click on the close button ends handling, so no minigame buttons are
                    ' checked.
                    If Input_CloseButton(UIEnum.MINIGAMES, True) Then Return

                    ' Checks the window's button slots in order. The first `Select` case that
                    ' matches the returned button id wins.
                    For i As Integer = 1 To 50
                        lastbutton = HandleMouseUpByWindow(UIEnum.MINIGAMES, i, Dragbox)

                        Select Case lastbutton
                            Case GUIWindow(UIEnum.MINIGAMES).button(1)
                                Send_SelectMinigames(1, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(2)
                                Send_SelectMinigames(2, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(3)
                                Send_SelectMinigames(3, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(4)
                                Send_SelectMinigames(4, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(5)
                                Send_SelectMinigames(5, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(6)
                                Send_SelectMinigames(6, selectedMinigameType)
                            Case GUIWindow(UIEnum.MINIGAMES).button(7)
                                ' Button 7 sends request number 10, not 7.
                                Send_SelectMinigames(10, selectedMinigameType)

                            Case GUIWindow(UIEnum.MINIGAMES).button(8) To GUIWindow(UIEnum.MINIGAMES).button(10)
                                ' Buttons 8, 9 and 10 set the type to 0, 1 or 2 by their offset
                                ' from button 8. The next draw then shows that type's list.
                                selectedMinigameType = (lastbutton - GUIWindow(UIEnum.MINIGAMES).button(8))

                        End Select

                        ' Stops scanning once the handler reports that a drag box is active.
                        If Dragbox Then Exit For
                    Next
                ElseIf myButton = 2 Then
                End If

        End Select

    End Sub

#End Region

End Module
